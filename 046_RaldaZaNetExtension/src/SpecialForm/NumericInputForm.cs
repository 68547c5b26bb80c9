using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace RaldaZa.NetExtension.SpecialForm
{
    /// <summary>
    /// 数值输入对话框。
    /// (written from the callers in 007; the first commit lacks it)
    /// </summary>
    public class NumericInputForm : Form
    {
        private readonly TextBox txtInput = new TextBox();
        private readonly bool allowDecimal;
        private readonly bool allowNegative;
        private double value = double.NaN;

        private NumericInputForm(bool allowDecimal, bool allowNegative, string caption)
        {
            this.allowDecimal = allowDecimal;
            this.allowNegative = allowNegative;
            Text = caption;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(300, 75);
            txtInput.SetBounds(12, 12, 276, 21);
            var btnOK = new Button { Text = "确定", DialogResult = DialogResult.OK };
            var btnCancel = new Button { Text = "取消", DialogResult = DialogResult.Cancel };
            btnOK.SetBounds(132, 42, 75, 25);
            btnCancel.SetBounds(213, 42, 75, 25);
            btnOK.Click += (s, e) =>
            {
                if (!TryParse(txtInput.Text, out value))
                {
                    MessageBox.Show(this, "请输入有效的数值！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    DialogResult = DialogResult.None;
                }
            };
            Controls.AddRange(new Control[] { txtInput, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        private bool TryParse(string text, out double result)
        {
            if (!double.TryParse(text.Trim(), NumberStyles.Float, CultureInfo.CurrentCulture, out result)) return false;
            if (!allowNegative && result < 0) return false;
            if (!allowDecimal && result != Math.Truncate(result)) return false;
            return true;
        }

        /// <summary>
        /// 显示数值输入对话框。确定时返回输入的数值，取消时返回 double.NaN。
        /// </summary>
        /// <param name="owner">所有者窗口</param>
        /// <param name="allowDecimal">是否允许小数</param>
        /// <param name="allowNegative">是否允许负数</param>
        /// <param name="caption">标题</param>
        public static double ShowDialog(IWin32Window owner, bool allowDecimal, bool allowNegative, string caption)
        {
            using (var form = new NumericInputForm(allowDecimal, allowNegative, caption))
            {
                if (form.ShowDialog(owner) != DialogResult.OK) return double.NaN;
                return form.value;
            }
        }
    }
}
