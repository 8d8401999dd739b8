// Stand-in for RenleTro.Windows.Forms.FormValidator (the maker's form validation helper), which no
// registry serves. Each Add* fills the control with its value, validates it on every change and
// raises ControlValidated; AllControlsAreValid moves focus to the first invalid control.
using System;
using System.Collections.Generic;
using System.Net;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace RenleTro.Windows.Forms
{
    public delegate bool CustomValidation(Control ctrl);
    public delegate void ControlValidatedEventHandler(Control ctrl, bool isValid);
    public delegate void MovingFocusToControlEventHandler(Control ctrl);

    public class FormValidator
    {
        private readonly List<KeyValuePair<Control, Func<Control, bool>>> mRules = new List<KeyValuePair<Control, Func<Control, bool>>>();

        public event ControlValidatedEventHandler ControlValidated;
        public event MovingFocusToControlEventHandler MovingFocusToControl;

        public void AddNotBlank(Control ctrl, string value)
        {
            Add(ctrl, value, c => c.Text.Trim().Length > 0);
        }

        /// <summary>A dotted IPv4 address, e.g. 127.0.0.1.</summary>
        public void AddIPAddress(Control ctrl, string value)
        {
            Add(ctrl, value, c =>
            {
                IPAddress ip;
                string t = c.Text.Trim();
                return t.Split('.').Length == 4 && IPAddress.TryParse(t, out ip);
            });
        }

        /// <summary>The text must match pattern; when required is False a blank text also passes.</summary>
        public void AddCustomRegEx(Control ctrl, string value, string pattern, bool required)
        {
            Add(ctrl, value, c => (!required && c.Text.Length == 0) || Regex.IsMatch(c.Text, pattern));
        }

        /// <summary>The caller's function decides; when required is False a blank text also passes.</summary>
        public void AddCustom(Control ctrl, string value, CustomValidation validate, bool required)
        {
            Add(ctrl, value, c => (!required && c.Text.Length == 0) || validate(c));
        }

        public bool IsControlValid(Control ctrl)
        {
            foreach (var rule in mRules)
                if (rule.Key == ctrl) return rule.Value(ctrl);
            return true;
        }

        public bool AllControlsAreValid()
        {
            foreach (var rule in mRules)
            {
                if (!rule.Value(rule.Key))
                {
                    MovingFocusToControl?.Invoke(rule.Key);
                    rule.Key.Focus();
                    return false;
                }
            }
            return true;
        }

        private void Add(Control ctrl, string value, Func<Control, bool> rule)
        {
            mRules.Add(new KeyValuePair<Control, Func<Control, bool>>(ctrl, rule));
            ctrl.Text = value ?? "";
            ctrl.TextChanged += (s, e) => Validate(ctrl, rule);
            Validate(ctrl, rule);
        }

        private void Validate(Control ctrl, Func<Control, bool> rule)
        {
            ControlValidated?.Invoke(ctrl, rule(ctrl));
        }
    }

    /// <summary>Stand-in for the maker's large-font message box: shows the standard one.</summary>
    public static class BigMessageBox
    {
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon,
                                        MessageBoxDefaultButton defaultButton, MessageBoxOptions options)
        {
            return MessageBox.Show(text, caption, buttons, icon, defaultButton, options);
        }
    }
}
