using System;
using System.Drawing;
using System.Windows.Forms;

namespace FENLALIO
{
    /// <summary>
    /// 登录窗口: asks for the account and password and signs in through the UcSysAPI it is given.
    /// A refused sign-in shows the server's reason and the window stays open for another try;
    /// closing it leaves IsResult False. With IsShowUnnecessary the "下次免登录" box is offered, and
    /// when it is ticked a successful sign-in gives UnnecessaryMsg as "account Σ password" for the
    /// caller to keep.
    /// </summary>
    public class LoginForm : Form
    {
        private readonly UcSysAPI _sysAPI;
        private readonly TextBox txtUser = new TextBox();
        private readonly TextBox txtPwd = new TextBox();
        private readonly CheckBox chkUnnecessary = new CheckBox();
        private readonly Button btnLogin = new Button();
        private readonly Button btnCancel = new Button();

        /// <summary>sysAPIObj: the lock's UcSysAPI (passed as Object by its callers)</summary>
        public LoginForm(object sysAPIObj)
        {
            _sysAPI = sysAPIObj as UcSysAPI;

            Text = "用户登录";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            MaximizeBox = false;
            MinimizeBox = false;
            ClientSize = new Size(300, 160);

            Controls.Add(new Label { Text = "账号", Location = new Point(20, 23), AutoSize = true });
            Controls.Add(new Label { Text = "密码", Location = new Point(20, 53), AutoSize = true });
            txtUser.SetBounds(70, 20, 200, 21);
            txtPwd.SetBounds(70, 50, 200, 21);
            txtPwd.UseSystemPasswordChar = true;
            chkUnnecessary.Text = "下次免登录";
            chkUnnecessary.SetBounds(70, 80, 200, 21);
            chkUnnecessary.Visible = false;
            btnLogin.Text = "登录";
            btnLogin.SetBounds(70, 115, 90, 27);
            btnCancel.Text = "取消";
            btnCancel.SetBounds(180, 115, 90, 27);
            btnCancel.DialogResult = DialogResult.Cancel;
            btnLogin.Click += btnLogin_Click;
            Controls.AddRange(new Control[] { txtUser, txtPwd, chkUnnecessary, btnLogin, btnCancel });
            AcceptButton = btnLogin;
            CancelButton = btnCancel;
        }

        /// <summary>True once the sign-in succeeded</summary>
        public bool IsResult { get; private set; }

        /// <summary>Offers the "下次免登录" box</summary>
        public bool IsShowUnnecessary
        {
            get { return chkUnnecessary.Visible; }
            set { chkUnnecessary.Visible = value; }
        }

        /// <summary>"account Σ password" when the box was ticked at a successful sign-in, else empty</summary>
        public string UnnecessaryMsg { get; private set; } = string.Empty;

        private void btnLogin_Click(object sender, EventArgs e)
        {
            var msg = "登录失败";
            if (_sysAPI == null || !_sysAPI.IsLoginResult(txtUser.Text.Trim(), txtPwd.Text, ref msg))
            {
                MessageBox.Show(this, string.IsNullOrEmpty(msg) ? "登录失败" : msg, "提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            IsResult = true;
            if (chkUnnecessary.Visible && chkUnnecessary.Checked)
                UnnecessaryMsg = string.Format("{0}Σ{1}", txtUser.Text.Trim(), txtPwd.Text);
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
