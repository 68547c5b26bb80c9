// The number box that the forms of 068 LogoInfomation (and 015) place from the designer, written from their calls:
// a text box that takes only a number within Minimum..Maximum (whole unless AllowDecimal, not negative unless
// AllowNegativeValue, not empty unless AllowEmpty).
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace RaldaZa.NetExtension.ControlEx
{
    /// <summary>数字编辑框控件。</summary>
    public class TextBoxNum : TextBox
    {
        private string _lastGood = "";

        [DefaultValue(true)] public bool AllowDecimal { get; set; } = true;
        [DefaultValue(true)] public bool AllowEmpty { get; set; } = true;
        [DefaultValue(true)] public bool AllowNegativeValue { get; set; } = true;
        public long Maximum { get; set; } = long.MaxValue;
        public long Minimum { get; set; } = long.MinValue;

        /// <summary>Whether the text is a number that the settings allow.</summary>
        public bool IsValid(string text)
        {
            if (string.IsNullOrEmpty(text)) return AllowEmpty;
            if (!double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out double v)) return false;
            if (!AllowDecimal && Math.Floor(v) != v) return false;
            if (!AllowNegativeValue && v < 0) return false;
            return v >= Minimum && v <= Maximum;
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            char c = e.KeyChar;
            if (!char.IsControl(c) && !char.IsDigit(c)
                && !(c == '.' && AllowDecimal) && !(c == '-' && AllowNegativeValue)) e.Handled = true;
            base.OnKeyPress(e);
        }

        protected override void OnTextChanged(EventArgs e)
        {
            if (IsValid(Text) || Text == "-" && AllowNegativeValue || Text == "" ) _lastGood = IsValid(Text) ? Text : _lastGood;
            base.OnTextChanged(e);
        }

        protected override void OnValidating(CancelEventArgs e)
        {
            if (!IsValid(Text)) Text = _lastGood;
            base.OnValidating(e);
        }
    }
}
