/*
 * Modal chooser with four buttons, one for each backup or restore option; clicking one records
 * that option's key and closes the form with DialogResult.OK. Each button carries its key in Tag,
 * and btnItem_Click reads it back, so the key strings set in InitializeComponent are exactly what
 * FormName returns.
 */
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

        /// <summary>
        /// Stays empty if the form is closed without clicking one of the four buttons.
        /// </summary>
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

        /// <summary>
        /// The names array serves both as the control names and as the Tag keys; buttons are
        /// stacked 36 pixels apart from y=84, so the fourth sits at y=192.
        /// </summary>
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
                this.InitButton(buttons[i], names[i], new Point(60, 84 + i * 36), new Size(240, 28));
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
            SetDialogSkin(btnBackupToLocal, btnRestoreFromLocal, btnBackupToNet, btnRestoreFromNet);
        }

        #endregion

        private void btnItem_Click(object sender, EventArgs e)
        {
            // The cast expects the sender to be a control whose Tag holds a string, which holds
            // for the four buttons wired in InitializeComponent.
            formName = (string)((Control)sender).Tag;
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
