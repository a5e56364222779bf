using System;
using System.Drawing;
using System.Windows.Forms;
using PriviZo.Windows.Controls;
using selmevio.ndWin32;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 备份与还原：选择备份到本地、从本地还原、备份到网络或从网络还原。选中后以 DialogResult.OK
    /// 关闭，FormName 是所选的一项（backuptolocal、restorefromlocal、backuptonet、restorefromnet），
    /// 主窗体据此打开 OneClickBackup、RestoreForm 或 WebBackupForm。
    /// </summary>
    public class BackupAndRestoreForm : GuiBaseForm
    {
        private Label lblInfo;
        private ndButton btnBackupToLocal;
        private ndButton btnRestoreFromLocal;
        private ndButton btnBackupToNet;
        private ndButton btnRestoreFromNet;

        private string formName = string.Empty;

        public BackupAndRestoreForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 所选的一项
        /// </summary>
        public string FormName
        {
            get { return formName; }
        }

        #region 界面

        private void InitializeComponent()
        {
            this.lblInfo = new Label();
            this.btnBackupToLocal = new ndButton();
            this.btnRestoreFromLocal = new ndButton();
            this.btnBackupToNet = new ndButton();
            this.btnRestoreFromNet = new ndButton();
            this.SuspendLayout();

            this.lblInfo.BackColor = Color.Transparent;
            this.lblInfo.Location = new Point(30, 50);
            this.lblInfo.Size = new Size(300, 24);
            this.lblInfo.TextAlign = ContentAlignment.MiddleLeft;

            ndButton[] buttons = { btnBackupToLocal, btnRestoreFromLocal, btnBackupToNet, btnRestoreFromNet };
            string[] names = { "backuptolocal", "restorefromlocal", "backuptonet", "restorefromnet" };
            for (int i = 0; i < buttons.Length; i++)
            {
                buttons[i].BackColor = Color.Transparent;
                buttons[i].Location = new Point(60, 84 + i * 36);
                buttons[i].Size = new Size(240, 28);
                buttons[i].ndAutoSize = false;
                buttons[i].ndSplit = "3,3,3,3";
                buttons[i].ndTextAlign = ContentAlignment.MiddleCenter;
                buttons[i].ndTextColor = Color.White;
                buttons[i].TabStop = false;
                buttons[i].Tag = names[i];
                buttons[i].Click += new EventHandler(this.btnItem_Click);
            }

            this.ClientSize = new Size(360, 250);
            this.Controls.AddRange(new Control[] { lblInfo, btnBackupToLocal, btnRestoreFromLocal, btnBackupToNet, btnRestoreFromNet });
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "BackupAndRestoreForm";
            this.ndGuiPositionData = "180,60,20,55";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Resize += new EventHandler(this.BackupAndRestoreForm_Resize);
            this.ResumeLayout(false);
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            Resource res = Resource.GetInstance();
            this.Text = res.GetString("Main.Button.BackupRestore");
            this.lblInfo.Text = res.GetString("Main.Button.BackupRestoreInfo");
            this.btnBackupToLocal.ndText = res.GetString("Backup.ToLocal");
            this.btnRestoreFromLocal.ndText = res.GetString("Backup.FromLocal");
            this.btnBackupToNet.ndText = res.GetString("WebBackup.FormText.Backup");
            this.btnRestoreFromNet.ndText = res.GetString("WebBackup.FormText.Restore");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            this.ndGuiBackground = MyResourceDLL.GetImage("background_white_small");
            foreach (ndButton button in new ndButton[] { btnBackupToLocal, btnRestoreFromLocal, btnBackupToNet, btnRestoreFromNet })
            {
                button.ndImageMouseDown = MyResourceDLL.GetImage("button_d");
                button.ndImageMouseHover = MyResourceDLL.GetImage("button_h");
                button.ndImageMouseLeave = MyResourceDLL.GetImage("button");
            }
            this.btn_close.MouseDownImage = MyResourceDLL.GetImage("close_d");
            this.btn_close.MouseHoverImage = MyResourceDLL.GetImage("close_h");
            this.btn_close.MouseLeaveImage = MyResourceDLL.GetImage("close");
            BackupAndRestoreForm_Resize(null, null);
        }

        private void BackupAndRestoreForm_Resize(object sender, EventArgs e)
        {
            BitmapRegion.CreateControlRegion(this, ndGuiBackground);
        }

        #endregion

        private void btnItem_Click(object sender, EventArgs e)
        {
            formName = (string)((Control)sender).Tag;
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
