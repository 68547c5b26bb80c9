using System;
using System.Drawing;
using System.Windows.Forms;

namespace RaldaZa.NetExtension.SpecialForm
{
    /// <summary>
    /// 计算式(文本)输入对话框。
    /// (written from the callers in 007; the first commit lacks it)
    /// </summary>
    public class FormulaInputForm : Form
    {
        private readonly TextBox txtInput = new TextBox();

        private FormulaInputForm(string caption)
        {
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
            Controls.AddRange(new Control[] { txtInput, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        /// <summary>
        /// 显示输入对话框。确定时返回输入的文本(去除首尾空白，可为空字符串)，取消时返回 null。
        /// </summary>
        public static string ShowDialog(IWin32Window owner, string caption)
        {
            using (var form = new FormulaInputForm(caption))
            {
                if (form.ShowDialog(owner) != DialogResult.OK) return null;
                return form.txtInput.Text.Trim();
            }
        }
    }
}
