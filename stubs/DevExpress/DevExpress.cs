// Stand-in for DevExpress WinForms controls (XtraTab.XtraTabControl/XtraTabPage,
// XtraEditors.GroupControl/CheckEdit): thin subclasses of the WinForms TabControl, TabPage,
// GroupBox and CheckBox with only the members the 005 designers set.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    /// <summary>
    /// Imitates the DevExpress tab, group and check editors on top of the WinForms TabControl,
    /// GroupBox and CheckBox: it maps header settings onto tab alignment and sizing, and applies a
    /// stored caption font in EndInit.
    /// </summary>
    public enum DefaultBoolean { True, False, Default }
    public enum GroupElementLocation { Default, BeforeText, AfterText }

    public class AppearanceOptions
    {
        public bool UseFont { get; set; }
    }

    public class AppearanceObject
    {
        public Font Font { get; set; }
        public AppearanceOptions Options { get; } = new AppearanceOptions();

        // Applies the font to a control when UseFont is set.
        internal void ApplyTo(Control ctrl)
        {
            if (Options.UseFont && Font != null) ctrl.Font = Font;
        }
    }
}

namespace DevExpress.LookAndFeel
{
    public class UserLookAndFeel
    {
        public string SkinName { get; set; }
        public bool UseDefaultLookAndFeel { get; set; } = true;
    }
}

namespace DevExpress.XtraTab
{
    using DevExpress.Utils;
    using DevExpress.LookAndFeel;

    public enum TabHeaderLocation { Top, Bottom, Left, Right }
    public enum TabOrientation { Default, Horizontal, Vertical }

    public class PageAppearance
    {
        public AppearanceObject Header { get; } = new AppearanceObject();
        public AppearanceObject HeaderActive { get; } = new AppearanceObject();
    }

    public class XtraTabPage : TabPage
    {
    }

    public class XtraTabControl : TabControl, ISupportInitialize
    {
        private TabHeaderLocation mHeaderLocation = TabHeaderLocation.Top;
        private DefaultBoolean mShowTabHeader = DefaultBoolean.Default;

        public PageAppearance AppearancePage { get; } = new PageAppearance();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        public TabOrientation HeaderOrientation { get; set; }
        public DefaultBoolean ShowHeaderFocus { get; set; }

        public TabHeaderLocation HeaderLocation
        {
            get { return mHeaderLocation; }
            set
            {
                mHeaderLocation = value;
                switch (value)
                {
                    case TabHeaderLocation.Bottom: Alignment = TabAlignment.Bottom; break;
                    case TabHeaderLocation.Left: Alignment = TabAlignment.Left; break;
                    case TabHeaderLocation.Right: Alignment = TabAlignment.Right; break;
                    default: Alignment = TabAlignment.Top; break;
                }
            }
        }

        public DefaultBoolean ShowTabHeader
        {
            get { return mShowTabHeader; }
            set
            {
                mShowTabHeader = value;
                // Hidden headers: tabs shrink to nothing, only the selected page shows.
                if (value == DefaultBoolean.False)
                {
                    Appearance = TabAppearance.FlatButtons;
                    ItemSize = new Size(0, 1);
                    SizeMode = TabSizeMode.Fixed;
                }
            }
        }

        /// <summary>
        /// This stub stores the value and ignores it, while DevExpress uses it as the width of tab
        /// headers.
        /// </summary>
        public int TabPageWidth { get; set; }

        public XtraTabPage SelectedTabPage
        {
            get { return SelectedTab as XtraTabPage; }
            set { SelectedTab = value; }
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace DevExpress.XtraEditors.Repository
{
    using DevExpress.Utils;

    public class RepositoryItemCheckEdit : ISupportInitialize
    {
        private readonly CheckBox mOwner;
        internal RepositoryItemCheckEdit(CheckBox owner) { mOwner = owner; }

        public AppearanceObject Appearance { get; } = new AppearanceObject();

        public string Caption
        {
            get { return mOwner.Text; }
            set { mOwner.Text = value; }
        }

        public void BeginInit() { }
        public void EndInit() { Appearance.ApplyTo(mOwner); }
    }
}

namespace DevExpress.XtraEditors
{
    using DevExpress.Utils;
    using DevExpress.LookAndFeel;
    using DevExpress.XtraEditors.Repository;

    public class GroupControl : GroupBox, ISupportInitialize
    {
        public AppearanceObject AppearanceCaption { get; } = new AppearanceObject();
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
        /// <summary>
        /// This stub keeps the image but never draws it, unlike DevExpress, which shows it in the
        /// group caption.
        /// </summary>
        public Image CaptionImage { get; set; }
        public GroupElementLocation CaptionImageLocation { get; set; }

        public void BeginInit() { }
        public void EndInit() { AppearanceCaption.ApplyTo(this); }
    }

    public class CheckEdit : CheckBox
    {
        public CheckEdit() { Properties = new RepositoryItemCheckEdit(this); }
        public RepositoryItemCheckEdit Properties { get; }
    }
}
