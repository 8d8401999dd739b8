// Stand-in for RenleTro.OnScreenKeyboardButton, the maker's button that opens the host's on-screen
// keyboard, which no registry serves. The keyboard itself is not rebuilt: the control is a plain
// button (it has Click and Load); ShowKeyboard focuses FocusControl, HideKeyboard and
// PositionKeyboard only keep the state.
using System.Drawing;
using System.Windows.Forms;

namespace RenleTro
{
    public class OnScreenKeyboardButton : UserControl
    {
        public Control FocusControl { get; set; }
        public bool KeyboardVisible { get; private set; }
        public Point KeyboardLocation { get; private set; }

        public OnScreenKeyboardButton()
        {
            var but = new Button { Dock = DockStyle.Fill, Text = "\u2328", TabStop = false };
            but.Click += (s, e) => OnClick(e);
            Controls.Add(but);
        }

        public void ShowKeyboard()
        {
            KeyboardVisible = true;
            if (FocusControl != null) FocusControl.Focus();
        }

        public void HideKeyboard()
        {
            KeyboardVisible = false;
        }

        public void PositionKeyboard(int x, int y)
        {
            KeyboardLocation = new Point(x, y);
        }
    }
}
