/*
 * Moves contacts, exported as vCard files by a guide dialog, onto the connected phone. The start
 * handler runs the guide, copies the top-level .vcf files into a Contact folder inside a fresh
 * work folder, and runs ContactSync over it, with progress shown through sync_SyncProgress. It
 * then clears the contact cache, deletes the work folder and reports the outcome.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using selmevio.ndWin32;
using ContactSyncGuide;
using MobileSyncGuide;
using PriviZo.SDK.Utility;
using WindowsMobile;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 一键转移：iPhone 的联系人搬到连接的 Windows Mobile 手机。开始时由 002 的向导从 iPhone 导出
    /// 选中的联系人（vCard），再由 006 的 ContactSync 把这些 vCard 写入手机。
    /// </summary>
    public class OneKeyForm : GuiBaseForm
    {
        /// <summary>
        /// ContactSync 从这个目录下的 Contact 子目录读 vCard
        /// </summary>
        private readonly string workFolder = Folder.TempFolder + "OneKey\\";

        private Label lblInfo;
        private Label lblState;
        private ProgressBar pgbImport;
        private ndPictureButton btnStart;
        private ndPictureButton btn_exit;

        public OneKeyForm()
        {
            InitializeComponent();
            this.AddToControl(this.btn_exit);
        }

        private void InitializeComponent()
        {
            this.lblInfo = new Label();
            this.lblState = new Label();
            this.pgbImport = new ProgressBar();
            this.btnStart = new ndPictureButton();
            this.btn_exit = new ndPictureButton();
            this.SuspendLayout();
            // 
            // lblInfo
            // 
            this.lblInfo.BackColor = Color.Transparent;
            this.lblInfo.Location = new Point(17, 70);
            this.lblInfo.Name = "lblInfo";
            this.lblInfo.Size = new Size(426, 50);
            // 
            // lblState
            // 
            this.lblState.BackColor = Color.Transparent;
            this.lblState.Location = new Point(17, 130);
            this.lblState.Name = "lblState";
            this.lblState.Size = new Size(426, 20);
            // 
            // pgbImport
            // 
            this.pgbImport.Location = new Point(17, 155);
            this.pgbImport.Name = "pgbImport";
            this.pgbImport.Size = new Size(426, 18);
            // 
            // btnStart
            // 
            this.btnStart.Location = new Point(291, 210);
            this.btnStart.Name = "btnStart";
            this.btnStart.ndGuiPositionData = "20,9,20,9";
            this.btnStart.Size = new Size(73, 26);
            this.btnStart.Click += new EventHandler(this.btnStart_Click);
            // 
            // btn_exit
            // 
            this.btn_exit.Location = new Point(370, 210);
            this.btn_exit.Name = "btn_exit";
            this.btn_exit.ndGuiPositionData = "20,9,20,9";
            this.btn_exit.Size = new Size(73, 26);
            this.btn_exit.Click += delegate { this.Close(); };
            // 
            // OneKeyForm
            // 
            this.ClientSize = new Size(460, 250);
            this.Controls.Add(this.lblInfo);
            this.Controls.Add(this.lblState);
            this.Controls.Add(this.pgbImport);
            this.Controls.Add(this.btnStart);
            this.Controls.Add(this.btn_exit);
            this.MaximizeBox = false;
            this.Name = "OneKeyForm";
            this.ndGuiPositionData = "185,70,39,73";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Main.Button.OneKey");
            this.lblInfo.Text = MyResource.GetString("OneKey.Label.Info");
            this.btnStart.LabelText = MyResource.GetString("FileManager.Button.Start");
            this.btn_exit.LabelText = MyResource.GetString("Common.Button.Close");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            this.ndGuiBackground = MyResourceDLL.GetImage("bgr_white");
            this.btnStart.MouseDownImage = MyResourceDLL.GetImage("button_d");
            this.btnStart.MouseHoverImage = MyResourceDLL.GetImage("button_h");
            this.btnStart.MouseLeaveImage = MyResourceDLL.GetImage("button");
            this.btn_exit.MouseDownImage = MyResourceDLL.GetImage("button_d");
            this.btn_exit.MouseHoverImage = MyResourceDLL.GetImage("button_h");
            this.btn_exit.MouseLeaveImage = MyResourceDLL.GetImage("button");
            SetTitleButtonImages(false);
        }

        /// <summary>
        /// 向导导出 iPhone 的联系人（取消则什么也不做），再把导出的 vCard 写入手机并报告结果
        /// </summary>
        private void btnStart_Click(object sender, EventArgs e)
        {
            // The guide receives the path of the current language's .lang file in the language
            // folder.
            string langFile = Resource.LanguageFolder + Resource.GetInstance().CurrentLang + ".lang";
            string exportFolder;
            if (ContactSyncGuideForm.ShowDialog(this, langFile, out exportFolder) != DialogResult.OK)
            {
                return;
            }
            string contactFolder = workFolder + "Contact\\";
            // Any leftover work folder is deleted first, so only this run's files are imported and
            // File.Copy, which does not overwrite, finds no name clashes.
            if (Directory.Exists(workFolder))
            {
                Directory.Delete(workFolder, true);
            }
            Directory.CreateDirectory(contactFolder);
            // Only .vcf files at the top of the export folder are taken; subfolders are not
            // searched.
            string[] files = Directory.GetFiles(exportFolder, "*.vcf");
            foreach (string file in files)
            {
                File.Copy(file, contactFolder + Path.GetFileName(file));
            }

            // The start button stays off while Import runs and comes back on afterwards, whatever
            // the result.
            this.btnStart.Enabled = false;
            this.pgbImport.Value = 0;
            ContactSync sync = new ContactSync(Device.Instance, workFolder);
            sync.SyncProgress += new EventHandler<SyncProgressEventArgs>(sync_SyncProgress);
            bool success = sync.Import();
            // The cache is cleared after every import attempt, successful or not.
            WindowsComputer.ContactCache.Instance.Clear();
            this.btnStart.Enabled = true;
            Directory.Delete(workFolder, true);

            // The success count is the number of vCard files copied, not a figure returned by the
            // import: three copied files report 3.
            string text = success ? string.Format(MyResource.GetString("OneKey.Message.Success"), files.Length) : MyResource.GetString("OneKey.Message.Fail");
            MessageBox.Show(text, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, success ? MessageBoxIcon.Information : MessageBoxIcon.Warning);
        }

        private void sync_SyncProgress(object sender, SyncProgressEventArgs e)
        {
            // Maximum is set before Value so the clamp uses the new limit, since ProgressBar
            // rejects a Value above Maximum. A Total of 0 still gives a Maximum of 1, and Step 12
            // of Total 10 shows as 10.
            this.pgbImport.Maximum = Math.Max(e.Total, 1);
            this.pgbImport.Value = Math.Min(e.Step, this.pgbImport.Maximum);
            this.lblState.Text = e.Text;
        }
    }
}
