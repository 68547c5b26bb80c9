using System;
using System.Drawing;
using System.Windows.Forms;

namespace RaldaZa.NetExtension.SpecialForm
{
    /// <summary>
    /// 查找替换对话框：输入查找字符串、替换字符串及匹配选项，确定后由调用者执行替换。
    /// (written from the callers in 007; the first commit lacks it)
    /// </summary>
    public class ReplaceForm : Form
    {
        private readonly TextBox txtSearch = new TextBox();
        private readonly TextBox txtReplace = new TextBox();
        private readonly CheckBox chkCaseSensitive = new CheckBox { Text = "区分大小写", AutoSize = true };
        private readonly CheckBox chkMatchWholeWord = new CheckBox { Text = "全字匹配", AutoSize = true };
        private readonly CheckBox chkRegex = new CheckBox { Text = "替换表达式", AutoSize = true };
        private readonly Button btnOK = new Button { Text = "替换", DialogResult = DialogResult.OK };
        private readonly Button btnCancel = new Button { Text = "取消", DialogResult = DialogResult.Cancel };

        public ReplaceForm()
        {
            Text = "替换";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(360, 150);
            var lblSearch = new Label { Text = "查找内容：", AutoSize = true, Location = new Point(12, 15) };
            var lblReplace = new Label { Text = "替换为：", AutoSize = true, Location = new Point(12, 45) };
            txtSearch.SetBounds(90, 12, 258, 21);
            txtReplace.SetBounds(90, 42, 258, 21);
            chkCaseSensitive.Location = new Point(12, 75);
            chkMatchWholeWord.Location = new Point(120, 75);
            chkRegex.Location = new Point(228, 75);
            btnOK.SetBounds(192, 112, 75, 25);
            btnCancel.SetBounds(273, 112, 75, 25);
            btnOK.Click += (s, e) =>
            {
                if (txtSearch.Text.Length == 0)
                {
                    MessageBox.Show(this, "查找内容不能为空！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    DialogResult = DialogResult.None;
                }
            };
            Controls.AddRange(new Control[] { lblSearch, lblReplace, txtSearch, txtReplace, chkCaseSensitive, chkMatchWholeWord, chkRegex, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        /// <summary>查找字符串</summary>
        public string SearchString { get => txtSearch.Text; set => txtSearch.Text = value ?? ""; }

        /// <summary>替换字符串</summary>
        public string ReplaceString { get => txtReplace.Text; set => txtReplace.Text = value ?? ""; }

        /// <summary>是否区分大小写</summary>
        public bool CaseSensitive { get => chkCaseSensitive.Checked; set => chkCaseSensitive.Checked = value; }

        /// <summary>是否全字匹配</summary>
        public bool MatchWholeWord { get => chkMatchWholeWord.Checked; set => chkMatchWholeWord.Checked = value; }

        /// <summary>是否替换(正则)表达式一项</summary>
        public bool IsRegexCheck { get => chkRegex.Checked; set => chkRegex.Checked = value; }
    }
}
