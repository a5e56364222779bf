/*
 * Backs up a phone to a web service and restores it, in one form whose mode is fixed at
 * construction. Backup asks the service whether a backup is allowed and takes a password. It then
 * exports the checked items and chosen files through a SyncManager into a fresh temporary folder,
 * zips it with the password, uploads it under the phone's IMEI and asks the service to confirm.
 * Restore checks that a backup exists, then downloads and unzips it into a temporary folder and
 * opens WebRestoreForm on it. Both run inside Run from the base form, which supplies the
 * connection check, progress and cancel handling.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Net;
using System.Windows.Forms;
using ICSharpCode.SharpZipLib.Zip;
using MobileSyncGuide;
using PriviZo.Windows.Controls;
using selmevio.ndWin32;
using WebBackup.MobileWebReference;
using WindowsMobile;

namespace WebBackup
{
    /// <summary>
    /// 网络备份与还原。备份：把选中的项目（联系人、短信、通话记录、电子书、任务和用户选的手机文件）
    /// 导出到临时文件夹的 Item* 子文件夹，用密码压缩后上传到备份服务；还原：下载这部手机的备份，
    /// 用密码解压后交给 WebRestoreForm。手机以 IMEI（DeviceInformation.Serial）区分，
    /// 服务地址取自 Settings 的 WebBackup_WebReference_ResBackupService。
    /// </summary>
    public class WebBackupForm : SyncProgressForm
    {
        /// <summary>
        /// 服务上每部手机的备份文件名
        /// </summary>
        private const string BackupFileName = "backup.zip";

        private IContainer components = null;
        private Label lblInfo;
        private CheckBox chkContact;
        private CheckBox chkSMS;
        private CheckBox chkCallHistory;
        private CheckBox chkBook;
        private CheckBox chkNote;
        private ListBox lstFiles;
        private ndButton btnAddFile;

        /// <summary>
        /// Set by the constructor, it picks the captions, the start button text and whether
        /// btnStart restores or backs up.
        /// </summary>
        private readonly bool isRestore;

        public WebBackupForm(bool restore)
        {
            InitializeComponent();
            this.isRestore = restore;
            foreach (Control c in new Control[] { chkContact, chkSMS, chkCallHistory, chkBook, chkNote, lstFiles, btnAddFile })
            {
                // In restore mode the item choices and file list are hidden, because only Backup
                // reads them.
                c.Visible = !restore;
            }
        }

        #region 界面

        /// <summary>
        /// Builds the controls. The five item boxes start checked and stack 26 pixels apart from
        /// 80, and the progress area starts at 222, below the file list and its add button.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblInfo = new Label();
            this.chkContact = new CheckBox();
            this.chkSMS = new CheckBox();
            this.chkCallHistory = new CheckBox();
            this.chkBook = new CheckBox();
            this.chkNote = new CheckBox();
            this.lstFiles = new ListBox();
            this.btnAddFile = new ndButton();
            this.SuspendLayout();

            this.lblInfo.BackColor = Color.Transparent;
            this.lblInfo.Location = new Point(30, 50);
            this.lblInfo.Size = new Size(500, 24);
            this.lblInfo.TextAlign = ContentAlignment.MiddleLeft;

            CheckBox[] items = { chkContact, chkSMS, chkCallHistory, chkBook, chkNote };
            for (int i = 0; i < items.Length; i++)
            {
                items[i].BackColor = Color.Transparent;
                items[i].Checked = true;
                items[i].Location = new Point(40, 80 + i * 26);
                items[i].Size = new Size(160, 22);
            }

            this.lstFiles.HorizontalScrollbar = true;
            this.lstFiles.Location = new Point(220, 80);
            this.lstFiles.Size = new Size(310, 100);
            this.InitButton(this.btnAddFile, "btnAddFile", new Point(430, 188), new Size(100, 23));
            this.btnAddFile.Click += new EventHandler(this.btnAddFile_Click);

            this.InitProgress(222);
            this.btnStart.Click += new EventHandler(this.btnStart_Click);

            this.ClientSize = new Size(560, 370);
            this.Controls.AddRange(new Control[] { lblInfo, chkContact, chkSMS, chkCallHistory, chkBook, chkNote, lstFiles, btnAddFile, lblSub, pgbSub, lblMain, pgbMain, btnStart, btnCancel });
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "WebBackupForm";
            this.ndGuiPositionData = "180,60,20,55";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            Resource res = Resource.GetInstance();
            // Every caption comes from the language pack, with the mode-dependent keys chosen by
            // isRestore.
            this.Text = res.GetString(isRestore ? "WebBackup.FormText.Restore" : "WebBackup.FormText.Backup");
            this.lblInfo.Text = res.GetString(isRestore ? "WebBackup.Info.Restore" : "WebBackup.Info.Backup");
            this.chkContact.Text = res.GetString("WebBackup.Item.Contact");
            this.chkSMS.Text = res.GetString("WebBackup.Item.SMS");
            this.chkCallHistory.Text = res.GetString("WebBackup.Item.CallHistory");
            this.chkBook.Text = res.GetString("WebBackup.Item.Book");
            this.chkNote.Text = res.GetString("WebBackup.Item.Note");
            this.btnAddFile.ndText = res.GetString("WebBackup.AddFile");
            this.btnStart.ndText = res.GetString(isRestore ? "Common.Button.Restore" : "WebBackup.Button.Backup");
            this.btnCancel.ndText = res.GetString("Common.Button.Cancel");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin(btnAddFile, btnStart, btnCancel);
        }

        #endregion

        /// <summary>
        /// 手机连上时由主窗体调用：服务说这部手机需要备份时显示备份窗体。不等待服务的回答。
        /// </summary>
        public void CheckBackupData()
        {
            if (!Device.Instance.IsConnected)
            {
                return;
            }
            // The service call is asynchronous, so this returns at once and the handler runs when
            // the answer arrives.
            ResBackupService service = new ResBackupService();
            service.ExistNeedBackupCompleted += delegate(object sender, ExistNeedBackupCompletedEventArgs e)
            {
                // The form is shown only for a successful, uncancelled reply with a positive
                // count, and only if it has not been disposed in the meantime; an error reply
                // shows nothing.
                if (e.Error == null && !e.Cancelled && e.Result > 0 && !this.IsDisposed)
                {
                    this.lblInfo.Text = Resource.GetInstance().GetString("WebBackup.NeedBackup");
                    this.Show();
                }
            };
            service.ExistNeedBackupAsync(DeviceInformation.Serial);
        }

        #region 按钮

        private void btnAddFile_Click(object sender, EventArgs e)
        {
            using (SelectFileForm form = new SelectFileForm())
            {
                // Empty selections and paths already in the list are dropped, so each file or
                // folder is added once.
                if (form.ShowDialog(this) == DialogResult.OK && !string.IsNullOrEmpty(form.SelectedPath) && !lstFiles.Items.Contains(form.SelectedPath))
                {
                    lstFiles.Items.Add(form.SelectedPath);
                }
            }
        }

        private void btnStart_Click(object sender, EventArgs e)
        {
            Run(delegate
            {
                // Only WebException is turned into the no-service message; other exceptions leave
                // the delegate, and Run still restores the buttons.
                try
                {
                    if (isRestore)
                    {
                        Restore();
                    }
                    else
                    {
                        Backup();
                    }
                }
                catch (WebException)
                {
                    ShowMessage("WebBackup.NoService");
                }
            });
        }

        #endregion

        #region 备份与还原

        /// <summary>
        /// 服务允许时导出选中的项目，用密码压缩后上传，并向服务确认备份已保存
        /// </summary>
        private void Backup()
        {
            string imei = DeviceInformation.Serial;
            ResBackupService service = new ResBackupService();
            // The service decides per IMEI whether a backup is allowed; when it refuses, nothing
            // is exported and no password is asked for.
            if (!service.ExistCanBackup(imei))
            {
                ShowMessage("WebBackup.CannotBackup");
                return;
            }
            string password = string.Empty;
            bool isChecked = false;
            if (PwdInputForm.ShowInputDialog(Resource.GetInstance().GetString("WebBackup.InputPassword"), string.Empty, ref password, '*', false, ref isChecked, string.Empty, true) != DialogResult.OK)
            {
                return;
            }

            // The folder is recreated empty so leftovers from an earlier run are not uploaded; the
            // finally below removes it on every path.
            string folder = NewTempFolder("WebBackup", imei);
            try
            {
                Device mobile = Device.Instance;
                SyncManager manager = NewSyncManager(folder);
                AddItems(manager, folder, chkContact.Checked, chkSMS.Checked, chkCallHistory.Checked, chkBook.Checked, chkNote.Checked);
                for (int i = 0; i < lstFiles.Items.Count; i++)
                {
                    string path = (string)lstFiles.Items[i];
                    // Files get their own numbered folders starting at ItemCustom1, and CustomSync
                    // receives whether the phone path exists as a directory.
                    manager.SyncList.Add(new CustomSync(mobile, Path.Combine(folder, "ItemCustom" + (i + 1)), path, DirectoryDevice.Exists(path)));
                }
                if (!manager.Export())
                {
                    // A false Export is reported as cancelled, and nothing is zipped or uploaded.
                    ShowMessage("InterOp.CancelImport");
                    return;
                }

                lblMain.Text = Resource.GetInstance().GetString("WebBackup.Upload");
                Application.DoEvents();
                // The zip sits next to the folder, not inside it, so it is not packed into itself;
                // for Temp\WebBackup\X the file is Temp\WebBackup\X.zip.
                string zipFile = folder.TrimEnd('\\', '/') + ".zip";
                FastZip zip = new FastZip();
                // An empty password becomes null, so the archive is written without a password.
                zip.Password = password.Length > 0 ? password : null;
                zip.CreateZip(zipFile, folder, true, null);
                string file = imei + "/" + BackupFileName;
                using (WebClient client = new WebClient())
                {
                    // The file name is escaped, so the slash between the IMEI and the name is sent
                    // as %2F inside the query.
                    client.UploadData(ServiceFolder(service) + "Upload.aspx?file=" + Uri.EscapeDataString(file), "POST", File.ReadAllBytes(zipFile));
                }
                File.Delete(zipFile);

                // A non-empty answer confirms the upload and is shown as {0} in the success
                // message.
                string saved = service.ExistSuccessBackup(file);
                if (string.IsNullOrEmpty(saved))
                {
                    ShowMessage("WebBackup.BackupFailed");
                    return;
                }
                ShowMessage("WebBackup.BackupSuccess", saved);
                DialogResult = DialogResult.OK;
                Close();
            }
            finally
            {
                DeleteFolder(folder);
            }
        }

        /// <summary>
        /// 下载这部手机在服务上的备份，用密码解压后由 WebRestoreForm 写回手机
        /// </summary>
        private void Restore()
        {
            string imei = DeviceInformation.Serial;
            ResBackupService service = new ResBackupService();
            string file = imei + "/" + BackupFileName;
            // The same confirmation call tells whether a backup exists for this IMEI.
            if (string.IsNullOrEmpty(service.ExistSuccessBackup(file)))
            {
                ShowMessage("WebBackup.NoBackup");
                return;
            }
            lblMain.Text = Resource.GetInstance().GetString("WebBackup.Download");
            Application.DoEvents();
            string folder = NewTempFolder("WebRestore", imei);
            string zipFile = folder.TrimEnd('\\', '/') + ".zip";
            try
            {
                using (WebClient client = new WebClient())
                {
                    // The download URL puts the backup folder under the service folder, followed
                    // by the IMEI and the file name.
                    client.DownloadFile(ServiceFolder(service) + "backup/" + file, zipFile);
                }
                string password = string.Empty;
                bool isChecked = false;
                if (PwdInputForm.ShowInputDialog(Resource.GetInstance().GetString("WebBackup.InputPassword"), string.Empty, ref password, '*', false, ref isChecked, string.Empty, false) != DialogResult.OK)
                {
                    // Cancelling the password ends the restore; the finally still deletes the
                    // downloaded zip.
                    DeleteFolder(folder);
                    return;
                }
                try
                {
                    FastZip zip = new FastZip();
                    zip.Password = password.Length > 0 ? password : null;
                    zip.ExtractZip(zipFile, folder, null);
                }
                catch (ZipException)
                {
                    // A failed extraction is reported as a wrong password, and its partial output
                    // is removed.
                    DeleteFolder(folder);
                    ShowMessage("WebBackup.WrongPassword");
                    return;
                }
            }
            finally
            {
                // The zip is deleted on every path, including a failed download, before the
                // extracted folder is restored.
                File.Delete(zipFile);
            }
            lblMain.Text = string.Empty;
            // WebRestoreForm 还原后删除这个文件夹
            using (WebRestoreForm form = new WebRestoreForm(folder))
            {
                if (form.ShowDialog(this) == DialogResult.OK)
                {
                    DialogResult = DialogResult.OK;
                    Close();
                }
            }
        }

        /// <summary>
        /// 把选中的项目按备份的目录布局（ItemContact、ItemSMS、ItemCallHistory、ItemBook、ItemNote）加入 manager；
        /// 本机备份 OneClickBackup 也用它
        /// </summary>
        public static void AddItems(SyncManager manager, string folder, bool contact, bool sms, bool callHistory, bool book, bool note)
        {
            Device mobile = Device.Instance;
            if (contact)
            {
                manager.SyncList.Add(new ContactSync(mobile, Path.Combine(folder, "ItemContact")));
            }
            if (sms)
            {
                // SMSSync and NoteSync get a folder that is created here first; NoteSync turns it
                // into the note.dat path and writes there without creating the folder.
                manager.SyncList.Add(new SMSSync(mobile, Directory.CreateDirectory(Path.Combine(folder, "ItemSMS")).FullName));
            }
            if (callHistory)
            {
                // CallHistorySync creates its own folder in Export, so the path is passed without
                // creating it.
                manager.SyncList.Add(new CallHistorySync(mobile, Path.Combine(folder, "ItemCallHistory")));
            }
            if (book)
            {
                manager.SyncList.Add(new BookSync(mobile, Path.Combine(folder, "ItemBook")));
            }
            if (note)
            {
                manager.SyncList.Add(new NoteSync(mobile, Directory.CreateDirectory(Path.Combine(folder, "ItemNote")).FullName));
            }
        }

        /// <summary>
        /// 服务所在的文件夹（服务地址去掉最后一段），如 http://host/service/
        /// </summary>
        private static string ServiceFolder(ResBackupService service)
        {
            // Keeps everything up to and including the last slash, so a/b/Svc.asmx gives a/b/;
            // with no slash the result is empty.
            return service.Url.Substring(0, service.Url.LastIndexOf('/') + 1);
        }

        private static string NewTempFolder(string name, string imei)
        {
            // An empty IMEI falls back to the name phone, and the name goes through
            // GetLegalWinName before it is used as a folder name.
            string folder = Path.Combine(Path.Combine(Path.GetTempPath(), name), PriviZo.SDK.Utility.Common.GetLegalWinName(imei.Length > 0 ? imei : "phone"));
            DeleteFolder(folder);
            Directory.CreateDirectory(folder);
            return folder;
        }

        private static void DeleteFolder(string folder)
        {
            try
            {
                // Only IOException is swallowed, so a file in use leaves the folder behind; other
                // exceptions still propagate.
                if (Directory.Exists(folder))
                {
                    Directory.Delete(folder, true);
                }
            }
            catch (IOException)
            {
            }
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                // Releases the designer container, when one exists, before the base form disposes.
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
