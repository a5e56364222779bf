/*
 * Backs up phone data into a new time-stamped subfolder of a fixed folder under My Documents. The
 * start button hands Backup to the base form's Run. Backup creates the folder, registers the items
 * on a SyncManager from NewSyncManager through WebBackupForm.AddItems, then exports, and removes
 * the folder again if the export reports failure.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using MobileSyncGuide;
using selmevio.ndWin32;
using WebBackup;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 一键备份：把手机的联系人、短信、通话记录、电子书和任务经 SyncManager 导出到本地备份文件夹
    /// （我的文档\Demo Mobile\WM\Backup\ 下以备份时间命名的子文件夹），各项在 Item* 子文件夹中，
    /// 与网络备份的内容相同，RestoreForm 经 WebRestoreForm 把它写回手机。
    /// </summary>
    public class OneClickBackup : SyncProgressForm
    {
        private Label lblInfo;
        private Label lblFolder;

        /// <summary>
        /// 存放本地备份的文件夹
        /// </summary>
        private string m_BackupFolder = BackupFolder;

        public OneClickBackup()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 本地备份所在的文件夹，每次备份是其中的一个子文件夹
        /// </summary>
        internal static string BackupFolder
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Demo Mobile", "WM", "Backup"); }
        }

        #region 界面

        private void InitializeComponent()
        {
            this.lblInfo = new Label();
            this.lblFolder = new Label();
            this.SuspendLayout();

            this.lblInfo.BackColor = Color.Transparent;
            this.lblInfo.Location = new Point(30, 50);
            this.lblInfo.Size = new Size(500, 60);
            this.lblInfo.TextAlign = ContentAlignment.MiddleLeft;
            this.lblFolder.BackColor = Color.Transparent;
            this.lblFolder.AutoEllipsis = true;
            this.lblFolder.Location = new Point(30, 112);
            this.lblFolder.Size = new Size(500, 24);
            this.lblFolder.TextAlign = ContentAlignment.MiddleLeft;

            this.InitProgress(152);
            this.btnStart.Click += new EventHandler(this.btnStart_Click);

            this.ClientSize = new Size(560, 300);
            this.Controls.AddRange(new Control[] { lblInfo, lblFolder, lblSub, pgbSub, lblMain, pgbMain, btnStart, btnCancel });
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "OneClickBackup";
            this.ndGuiPositionData = "180,60,20,55";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            Resource res = Resource.GetInstance();
            this.Text = res.GetString("Backup.ToLocal");
            // The info text is the localized intro, a line break, then five item names joined with
            // commas.
            this.lblInfo.Text = res.GetString("Backup.Info") + "\r\n" + string.Join(", ", new string[]
            {
                res.GetString("WebBackup.Item.Contact"), res.GetString("WebBackup.Item.SMS"), res.GetString("WebBackup.Item.CallHistory"),
                res.GetString("WebBackup.Item.Book"), res.GetString("WebBackup.Item.Note")
            });
            this.lblFolder.Text = m_BackupFolder;
            this.btnStart.ndText = res.GetString("WebBackup.Button.Backup");
            this.btnCancel.ndText = res.GetString("Common.Button.Cancel");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin(btnStart, btnCancel);
        }

        #endregion

        #region 按钮

        private void btnStart_Click(object sender, EventArgs e)
        {
            Run(Backup);
        }

        #endregion

        /// <summary>
        /// 把各项导出到备份文件夹下以当前时间命名的子文件夹；取消或手机断开时删除这个子文件夹
        /// </summary>
        private void Backup()
        {
            // Hyphens replace colons, which Windows file names do not allow. The year-first layout
            // makes the names sort by time as plain text, which RestoreForm relies on to list the
            // newest first.
            string folder = Path.Combine(m_BackupFolder, DateTime.Now.ToString("yyyy-MM-dd HH-mm-ss"));
            Directory.CreateDirectory(folder);
            SyncManager manager = NewSyncManager(folder);
            WebBackupForm.AddItems(manager, folder, true, true, true, true, true);
            // On a false result the partial folder is removed and no DialogResult is set, so the
            // form stays open.
            if (!manager.Export())
            {
                Directory.Delete(folder, true);
                ShowMessage("Backup.Cancelled");
                return;
            }
            ShowMessage("Backup.Success", folder);
            // Only a finished export closes the form with OK, so the caller can tell it from a
            // cancelled run.
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
