/*
 * Shows an error report. The controls are built in the constructor; InitControls reads an
 * exception back from Exception.dat in the temp folder into a read-only text box and fills a
 * two-column list with version strings. SetInterface and SetSkinInterface then apply the localized
 * texts and the skin.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using selmevio.ndWin32;

namespace Feedback
{
    /// <summary>
    /// 错误报告：主程序的出错处理写到临时目录的 Exception.dat（WindowsMobile.Common.Serialize），
    /// 这里读回并显示错误和 FilePrivoder 给出的版本（读不出的版本为空）。不发送。
    /// </summary>
    public class FeedbackForm : GuiBaseForm
    {
        private Label lblInfo;
        private TextBox txtError;
        private ListView lvwVersion;
        private ndPictureButton btn_exit;

        public FeedbackForm()
        {
            InitializeComponent();
            this.AddToControl(this.btn_exit);
        }

        private void InitializeComponent()
        {
            this.lblInfo = new Label();
            this.txtError = new TextBox();
            this.lvwVersion = new ListView();
            this.btn_exit = new ndPictureButton();
            this.SuspendLayout();
            // 
            // lblInfo
            // 
            this.lblInfo.BackColor = Color.Transparent;
            this.lblInfo.Location = new Point(17, 50);
            this.lblInfo.Name = "lblInfo";
            this.lblInfo.Size = new Size(466, 32);
            // 
            // txtError
            // 
            this.txtError.Location = new Point(17, 88);
            this.txtError.Multiline = true;
            this.txtError.Name = "txtError";
            this.txtError.ReadOnly = true;
            this.txtError.ScrollBars = ScrollBars.Both;
            this.txtError.Size = new Size(466, 180);
            this.txtError.WordWrap = false;
            // 
            // lvwVersion
            // 
            this.lvwVersion.Columns.Add(string.Empty, 220);
            this.lvwVersion.Columns.Add(string.Empty, 220);
            this.lvwVersion.FullRowSelect = true;
            this.lvwVersion.HeaderStyle = ColumnHeaderStyle.None;
            this.lvwVersion.Location = new Point(17, 278);
            this.lvwVersion.Name = "lvwVersion";
            this.lvwVersion.Size = new Size(466, 110);
            this.lvwVersion.View = View.Details;
            // 
            // btn_exit
            // 
            InitButton(this.btn_exit, "btn_exit", new Point(410, 400), new Size(73, 26));
            this.btn_exit.Click += delegate { this.Close(); };
            // 
            // FeedbackForm
            // 
            this.ClientSize = new Size(500, 440);
            this.Controls.Add(this.lblInfo);
            this.Controls.Add(this.txtError);
            this.Controls.Add(this.lvwVersion);
            this.Controls.Add(this.btn_exit);
            this.MaximizeBox = false;
            this.Name = "FeedbackForm";
            this.ndGuiPositionData = "185,70,39,73";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void InitControls()
        {
            base.InitControls();
            // Convert.ToString turns a null result into an empty string, so the box is then just
            // left blank.
            this.txtError.Text = Convert.ToString(WindowsMobile.Common.Deserialize<Exception>(Path.GetTempPath() + "\\Exception.dat"));
            // Rows appear in the order of these calls, each pairing a localized label with its
            // version text.
            AddVersion("Feedback.Label.iTunes", FilePrivoder.GetiTunesVersion);
            AddVersion("Feedback.Label.ASync", FilePrivoder.GetASyncVersion);
            AddVersion("Feedback.Label.Installed", FilePrivoder.GeNdIpInstallVersion);
            AddVersion("Feedback.Label.Program", FilePrivoder.GetNdIpUpdateVersion);
            AddVersion("Feedback.Label.WMProgram", FilePrivoder.GetNdWMUpdateVersion);
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Feedback.Text");
            this.lblInfo.Text = MyResource.GetString("Feedback.Label.Info");
            this.btn_exit.LabelText = MyResource.GetString("Common.Button.Close");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetListSkin(false, this.btn_exit);
        }

        /// <summary>
        /// 读不出的版本（没有的注册表键等）显示为空
        /// </summary>
        private void AddVersion(string key, Func<string> version)
        {
            string text;
            try
            {
                // Any exception from the getter becomes empty text, so one failed lookup still
                // lets the later rows be added.
                text = version();
            }
            catch
            {
                text = string.Empty;
            }
            // The label goes in the first column and the version in the second, matching the two
            // header-less columns set up in InitializeComponent.
            lvwVersion.Items.Add(MyResource.GetString(key)).SubItems.Add(text);
        }
    }
}
