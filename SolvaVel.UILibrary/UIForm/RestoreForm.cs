/*
 * Lists the local backups and enables the restore button only while an entry is selected. On
 * restore it checks the phone connection, copies the chosen backup to a temporary LocalRestore
 * folder and opens WebRestoreForm on that copy. The form closes with OK only when WebRestoreForm
 * returns OK; otherwise it stays open for another choice.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using PriviZo.Windows.Controls;
using selmevio.ndWin32;
using WebBackup;
using WindowsMobile;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 从本地还原：列出 OneClickBackup 做的本地备份（最新的在前），把选中的一份复制到临时文件夹后
    /// 交给 WebRestoreForm 写回手机（WebRestoreForm 关闭时删除它拿到的文件夹，本地备份因此保留）。
    /// </summary>
    public class RestoreForm : GuiBaseForm
    {
        private Label lblInfo;
        private ListBox lstBackups;
        private ndButton btnRestore;
        private ndButton btnCancel;

        /// <summary>
        /// 存放本地备份的文件夹
        /// </summary>
        private string m_BackupFolder = OneClickBackup.BackupFolder;

        public RestoreForm()
        {
            InitializeComponent();
        }

        #region 界面

        private void InitializeComponent()
        {
            this.lblInfo = new Label();
            this.lstBackups = new ListBox();
            this.btnRestore = new ndButton();
            this.btnCancel = new ndButton();
            this.SuspendLayout();

            this.lblInfo.BackColor = Color.Transparent;
            this.lblInfo.Location = new Point(30, 50);
            this.lblInfo.Size = new Size(500, 24);
            this.lblInfo.TextAlign = ContentAlignment.MiddleLeft;
            this.lstBackups.Location = new Point(30, 80);
            this.lstBackups.Size = new Size(500, 160);
            this.lstBackups.SelectedIndexChanged += delegate { btnRestore.Enabled = lstBackups.SelectedIndex >= 0; };

            this.InitButton(this.btnRestore, "btnRestore", new Point(374, 260), new Size(75, 23));
            this.AddToControl(this.btnRestore);
            this.btnRestore.Enabled = false;
            this.btnRestore.Click += new EventHandler(this.btnRestore_Click);
            this.InitButton(this.btnCancel, "btnCancel", new Point(455, 260), new Size(75, 23));
            this.AddToControl(this.btnCancel);
            this.btnCancel.Click += delegate { DialogResult = DialogResult.Cancel; Close(); };

            this.ClientSize = new Size(560, 300);
            this.Controls.AddRange(new Control[] { lblInfo, lstBackups, btnRestore, btnCancel });
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "RestoreForm";
            this.ndGuiPositionData = "180,60,20,55";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        /// <summary>
        /// 列出本地备份：备份文件夹的子文件夹，按名字（备份时间）从新到旧
        /// </summary>
        protected override void InitControls()
        {
            base.InitControls();
            if (Directory.Exists(m_BackupFolder))
            {
                // Folder names are backup times written year first, so sorting them as text and
                // reversing gives newest first. A missing backup folder leaves the list empty and
                // the restore button disabled.
                string[] folders = Directory.GetDirectories(m_BackupFolder);
                Array.Sort(folders);
                Array.Reverse(folders);
                foreach (string folder in folders)
                {
                    lstBackups.Items.Add(Path.GetFileName(folder));
                }
            }
            if (lstBackups.Items.Count > 0)
            {
                // Selecting the first entry raises SelectedIndexChanged, which enables the restore
                // button.
                lstBackups.SelectedIndex = 0;
            }
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            Resource res = Resource.GetInstance();
            this.Text = res.GetString("Backup.FromLocal");
            // The text depends on the list contents, so it is only right if InitControls has
            // filled the list first.
            this.lblInfo.Text = res.GetString(lstBackups.Items.Count > 0 ? "Restore.Info" : "Restore.NoBackup");
            this.btnRestore.ndText = res.GetString("Common.Button.Restore");
            this.btnCancel.ndText = res.GetString("Common.Button.Cancel");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin(btnRestore, btnCancel);
        }

        #endregion

        /// <summary>
        /// 把选中的备份复制到临时文件夹，由 WebRestoreForm 写回手机
        /// </summary>
        private void btnRestore_Click(object sender, EventArgs e)
        {
            if (lstBackups.SelectedIndex < 0)
            {
                return;
            }
            if (!Device.Instance.IsConnected)
            {
                MessageBox.Show(Resource.GetInstance().GetString("InterOp.NoConnected"), Resource.GetInstance().GetString("InterOp.ContactSyncGuide.Alert"),
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            string name = (string)lstBackups.SelectedItem;
            // A backup named X is copied to X under LocalRestore in the user's temporary folder.
            string folder = Path.Combine(Path.Combine(Path.GetTempPath(), "LocalRestore"), name);
            if (Directory.Exists(folder))
            {
                // An older copy with the same name is removed first, because CopyDirectory without
                // its overwrite flag fails on files that already exist.
                Directory.Delete(folder, true);
            }
            Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory(Path.Combine(m_BackupFolder, name), folder);
            using (WebRestoreForm form = new WebRestoreForm(folder))
            {
                if (form.ShowDialog(this) == DialogResult.OK)
                {
                    DialogResult = DialogResult.OK;
                    Close();
                }
            }
        }
    }
}
