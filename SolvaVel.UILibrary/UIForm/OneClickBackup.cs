using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using MobileSyncGuide;
using PriviZo.Windows.Controls;
using selmevio.ndWin32;
using WebBackup;
using WindowsMobile;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 一键备份：把手机的联系人、短信、通话记录、电子书和任务经 SyncManager 导出到本地备份文件夹
    /// （我的文档\Demo Mobile\WM\Backup\ 下以备份时间命名的子文件夹），各项在 Item* 子文件夹中，
    /// 与网络备份的内容相同，RestoreForm 经 WebRestoreForm 把它写回手机。
    /// </summary>
    public class OneClickBackup : GuiBaseForm
    {
        private Label lblInfo;
        private Label lblFolder;
        private Label lblSub;
        private ndProgressBar pgbSub;
        private Label lblMain;
        private ndProgressBar pgbMain;
        private ndButton btnStart;
        private ndButton btnCancel;

        /// <summary>
        /// 存放本地备份的文件夹
        /// </summary>
        private string m_BackupFolder = BackupFolder;
        private bool isRunning;
        private bool isCancel;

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
            this.lblSub = new Label();
            this.pgbSub = new ndProgressBar();
            this.lblMain = new Label();
            this.pgbMain = new ndProgressBar();
            this.btnStart = new ndButton();
            this.btnCancel = new ndButton();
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

            this.lblSub.BackColor = Color.Transparent;
            this.lblSub.AutoEllipsis = true;
            this.lblSub.Location = new Point(30, 152);
            this.lblSub.Size = new Size(500, 20);
            this.pgbSub.BackColor = Color.Transparent;
            this.pgbSub.Location = new Point(30, 174);
            this.pgbSub.Size = new Size(500, 17);
            this.pgbSub.Maximum = 100L;
            this.lblMain.BackColor = Color.Transparent;
            this.lblMain.AutoEllipsis = true;
            this.lblMain.Location = new Point(30, 198);
            this.lblMain.Size = new Size(500, 20);
            this.pgbMain.BackColor = Color.Transparent;
            this.pgbMain.Location = new Point(30, 220);
            this.pgbMain.Size = new Size(500, 17);
            this.pgbMain.Maximum = 100L;

            this.InitButton(this.btnStart, new Point(374, 260));
            this.btnStart.Click += new EventHandler(this.btnStart_Click);
            this.InitButton(this.btnCancel, new Point(455, 260));
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);

            this.ClientSize = new Size(560, 300);
            this.Controls.AddRange(new Control[] { lblInfo, lblFolder, lblSub, pgbSub, lblMain, pgbMain, btnStart, btnCancel });
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "OneClickBackup";
            this.ndGuiPositionData = "180,60,20,55";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Resize += new EventHandler(this.OneClickBackup_Resize);
            this.ResumeLayout(false);
        }

        private void InitButton(ndButton button, Point location)
        {
            button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            button.BackColor = Color.Transparent;
            button.Location = location;
            button.Size = new Size(75, 23);
            button.ndAutoSize = false;
            button.ndSplit = "3,3,3,3";
            button.ndTextAlign = ContentAlignment.MiddleCenter;
            button.ndTextColor = Color.White;
            button.TabStop = false;
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            Resource res = Resource.GetInstance();
            this.Text = res.GetString("Backup.ToLocal");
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
            this.ndGuiBackground = MyResourceDLL.GetImage("background_white_small");
            foreach (ndButton button in new ndButton[] { btnStart, btnCancel })
            {
                button.ndImageMouseDown = MyResourceDLL.GetImage("button_d");
                button.ndImageMouseHover = MyResourceDLL.GetImage("button_h");
                button.ndImageMouseLeave = MyResourceDLL.GetImage("button");
            }
            SetTitleButtonImages(false);
            OneClickBackup_Resize(null, null);
        }

        private void OneClickBackup_Resize(object sender, EventArgs e)
        {
            BitmapRegion.CreateControlRegion(this, ndGuiBackground);
        }

        #endregion

        #region 按钮

        private void btnStart_Click(object sender, EventArgs e)
        {
            if (isRunning)
            {
                return;
            }
            if (!Device.Instance.IsConnected)
            {
                ShowMessage(Resource.GetInstance().GetString("InterOp.NoConnected"));
                return;
            }
            isRunning = true;
            isCancel = false;
            btnStart.Enabled = false;
            try
            {
                Backup();
            }
            finally
            {
                isRunning = false;
                if (!IsDisposed)
                {
                    btnStart.Enabled = true;
                    btnCancel.Enabled = true;
                }
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            if (isRunning)
            {
                btnCancel.Enabled = false;
                isCancel = true;
            }
            else
            {
                DialogResult = DialogResult.Cancel;
                Close();
            }
        }

        #endregion

        /// <summary>
        /// 把各项导出到备份文件夹下以当前时间命名的子文件夹；取消或手机断开时删除这个子文件夹
        /// </summary>
        private void Backup()
        {
            string folder = Path.Combine(m_BackupFolder, DateTime.Now.ToString("yyyy-MM-dd HH-mm-ss"));
            Directory.CreateDirectory(folder);
            SyncManager manager = new SyncManager(folder);
            WebBackupForm.AddItems(manager, folder, true, true, true, true, true);
            manager.SyncSubProgress += delegate(object sender, SyncProgressEventArgs args)
            {
                pgbSub.Value = 100 * args.Step / (args.Total == 0 ? 1 : args.Total);
                lblSub.Text = args.Text;
                Application.DoEvents();
            };
            manager.SyncMainProgress += delegate(object sender, SyncProgressEventArgs args)
            {
                pgbMain.Value = 100 * args.Step / (args.Total == 0 ? 1 : args.Total);
                lblMain.Text = args.Text;
                Application.DoEvents();
                if (isCancel || !Device.Instance.IsConnected)
                {
                    args.Cancel = true;
                }
            };
            if (!manager.Export())
            {
                Directory.Delete(folder, true);
                ShowMessage(Resource.GetInstance().GetString("Backup.Cancelled"));
                return;
            }
            ShowMessage(string.Format(Resource.GetInstance().GetString("Backup.Success"), folder));
            DialogResult = DialogResult.OK;
            Close();
        }

        private void ShowMessage(string text)
        {
            MessageBox.Show(text, Resource.GetInstance().GetString("InterOp.ContactSyncGuide.Alert"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
    }
}
