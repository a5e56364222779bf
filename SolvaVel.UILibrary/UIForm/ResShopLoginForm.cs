/*
 * Collects a user name and password and passes them as one token to ServiceHelper.Login from the
 * OK handler. On success it records the login in Account and ends the dialog with OK. Cancel only
 * sets DialogResult, which ends a modal form.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using PriviZo.SDK.NetServices;
using PriviZo.Windows.Controls;
using ResourceDll;
using selmevio.ndWin32;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 资源商店登录：输入用户名和密码，向社区网站服务登录（ServiceHelper.Login，令牌是"用户名:密码"）。
    /// 登录成功时记入 Account（IsLogin、NickName）并以 DialogResult.OK 关闭；失败时提示，窗体留着。
    /// </summary>
    public class ResShopLoginForm : GuiBaseForm
    {
        private IContainer components = null;
        private Label lblUser;
        private TextBox txtUser;
        private Label lblPassword;
        private TextBox txtPassword;
        private ndButton btnOK;
        private ndButton btnCancel;

        /// <summary>
        /// One ServiceHelper serves every login attempt made while the form is open.
        /// </summary>
        private readonly ServiceHelper service = new ServiceHelper();

        public ResShopLoginForm()
        {
            InitializeComponent();
        }

        #region 界面

        private void InitializeComponent()
        {
            this.components = new Container();
            this.lblUser = new Label();
            this.txtUser = new TextBox();
            this.lblPassword = new Label();
            this.txtPassword = new TextBox();
            this.btnOK = new ndButton();
            this.btnCancel = new ndButton();
            this.SuspendLayout();

            this.lblUser.Location = new Point(30, 55);
            this.lblUser.Size = new Size(90, 20);
            this.lblUser.BackColor = Color.Transparent;
            this.txtUser.Name = "txtUser";
            this.txtUser.Location = new Point(120, 52);
            this.txtUser.Size = new Size(180, 21);
            this.lblPassword.Location = new Point(30, 90);
            this.lblPassword.Size = new Size(90, 20);
            this.lblPassword.BackColor = Color.Transparent;
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Location = new Point(120, 87);
            this.txtPassword.Size = new Size(180, 21);
            this.txtPassword.PasswordChar = '*';
            this.InitButton(this.btnOK, "btnOK", new Point(144, 135), new Size(75, 23));
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            this.InitButton(this.btnCancel, "btnCancel", new Point(225, 135), new Size(75, 23));
            this.btnCancel.Click += delegate { this.DialogResult = DialogResult.Cancel; };

            this.ClientSize = new Size(330, 180);
            this.Controls.AddRange(new Control[] { lblUser, txtUser, lblPassword, txtPassword, btnOK, btnCancel });
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ResShopLoginForm";
            this.ndGuiPositionData = "180,60,20,55";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Main.Message.Login");
            lblUser.Text = MyResource.GetString("Login.Label.User");
            lblPassword.Text = MyResource.GetString("Login.Label.Password");
            btnOK.ndText = MyResource.GetString("Common.Button.OK");
            btnCancel.ndText = MyResource.GetString("Common.Button.Cancel");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin(btnOK, btnCancel);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Only the user name is trimmed, while the password is used exactly as typed, so a
            // name typed as " abc " logs in and is stored as "abc". Both fields must be non-empty;
            // otherwise a notice is shown and nothing is sent.
            string user = txtUser.Text.Trim();
            if (user.Length == 0 || txtPassword.Text.Length == 0)
            {
                MessageBox.Show(this, MyResource.GetString("Login.Message.Empty"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            // Login is called on the UI thread, so the wait cursor is the only feedback until it
            // returns.
            this.Cursor = Cursors.WaitCursor;
            bool login = service.Login(user + ":" + txtPassword.Text);
            this.Cursor = Cursors.Default;
            if (!login)
            {
                MessageBox.Show(this, MyResource.GetString("Application.Message.LoginFail"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            // A failed login returns before these lines, so Account changes only after a
            // successful one.
            Account.IsLogin = true;
            Account.NickName = user;
            this.DialogResult = DialogResult.OK;
        }
    }
}
