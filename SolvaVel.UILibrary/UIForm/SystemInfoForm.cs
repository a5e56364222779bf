/*
 * Shows what the phone reports about itself as caption and value rows in a headerless two-column
 * list. InitControls fills the list once through LoadInfo. The refresh button first calls
 * ClearAllInfo so that LoadInfo starts again from cleared device information. Rows are added only
 * through AddText and AddRow, and any value that DeviceInformation.Contains rejects is left out.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsMobile;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 系统信息：手机自己报告的型号、IMEI、平台、系统版本、屏幕、号码、机主、电话和存储空间
    /// （DeviceInformation）。手机没有给出的项不列出；刷新时重新向手机读取。
    /// </summary>
    public class SystemInfoForm : GuiBaseForm
    {
        /// <summary>
        /// Both columns have empty captions and the header is hidden, so each row reads as caption
        /// and value.
        /// </summary>
        private ListView lvwInfo;
        private ndPictureButton btnRefresh;
        private ndPictureButton btn_exit;

        public SystemInfoForm()
        {
            InitializeComponent();
            this.AddToControl(this.btn_exit);
        }

        private void InitializeComponent()
        {
            this.lvwInfo = new ListView();
            this.btnRefresh = new ndPictureButton();
            this.btn_exit = new ndPictureButton();
            this.SuspendLayout();
            // 
            // lvwInfo
            // 
            this.lvwInfo.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lvwInfo.Columns.Add(string.Empty, 180);
            this.lvwInfo.Columns.Add(string.Empty, 260);
            this.lvwInfo.FullRowSelect = true;
            this.lvwInfo.HeaderStyle = ColumnHeaderStyle.None;
            this.lvwInfo.Location = new Point(17, 88);
            this.lvwInfo.Name = "lvwInfo";
            this.lvwInfo.Size = new Size(466, 300);
            this.lvwInfo.TabIndex = 1;
            this.lvwInfo.View = View.Details;
            this.InitButton(this.btnRefresh, "btnRefresh", new Point(17, 60), new Size(73, 23));
            this.btnRefresh.Click += new EventHandler(this.btnRefresh_Click);
            this.InitButton(this.btn_exit, "btn_exit", new Point(410, 400), new Size(73, 26));
            this.btn_exit.Click += delegate { this.Close(); };
            // 
            // SystemInfoForm
            // 
            this.ClientSize = new Size(500, 440);
            this.Controls.Add(this.lvwInfo);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.btn_exit);
            this.MaximizeBox = false;
            this.Name = "SystemInfoForm";
            this.ndGuiPositionData = "185,70,39,73";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void InitControls()
        {
            base.InitControls();
            LoadInfo();
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Main.Button.SystemInfo");
            this.btnRefresh.LabelText = MyResource.GetString("Common.Button.Refresh");
            this.btn_exit.LabelText = MyResource.GetString("Common.Button.Close");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetListSkin(false, btnRefresh, btn_exit);
        }

        /// <summary>
        /// 列出手机给出的各项；存储空间每次都重新读取
        /// </summary>
        private void LoadInfo()
        {
            DeviceInformation.RefreshByType(4);
            // Clearing first keeps a refresh from appending a second copy of every row.
            lvwInfo.Items.Clear();
            AddText("SystemInfo.Label.Model", DeviceInformation.Model);
            AddText("SystemInfo.Label.Serial", DeviceInformation.Serial);
            int platform = DeviceInformation.Param;
            if (DeviceInformation.Contains(platform))
            {
                // The platform caption is looked up by appending the number, so a platform of 1
                // reads the key SystemInfo.Platform.1.
                AddRow("SystemInfo.Label.Platform", MyResource.GetString("SystemInfo.Platform." + platform));
            }
            if (DeviceInformation.Contains(DeviceInformation.MajorVersion) && DeviceInformation.Contains(DeviceInformation.MinorVersion))
            {
                // Both parts must be reported, and they are joined with a dot: a major of 5 and a
                // minor of 2 show as 5.2.
                AddRow("SystemInfo.Label.Version", DeviceInformation.MajorVersion + "." + DeviceInformation.MinorVersion);
            }
            if (DeviceInformation.Contains(DeviceInformation.CXScreen) && DeviceInformation.Contains(DeviceInformation.CYScreen))
            {
                // Both dimensions must be reported, and they are shown as width x height, such as
                // 240 x 320.
                AddRow("SystemInfo.Label.Screen", DeviceInformation.CXScreen + " x " + DeviceInformation.CYScreen);
            }
            AddText("SystemInfo.Label.Number", DeviceInformation.Subscriber);
            AddText("Application.Label.NameInfo", DeviceInformation.OwnerName);
            int line = DeviceInformation.Line;
            if (DeviceInformation.Contains(line))
            {
                // A line value of 0 shows as off, and any other reported value shows as on.
                AddRow("SystemInfo.Label.Line", MyResource.GetString(line == 0 ? "SystemInfo.Line.Off" : "SystemInfo.Line.On"));
            }
            // Free space is multiplied by 1024 before FileUnify.GetSize formats it, so a reported
            // 2048 becomes 2097152. Unlike the other rows, this one has no Contains check, so it
            // is always listed.
            AddRow("SystemInfo.Label.FreeSize", FileUnify.GetSize(DeviceInformation.FreeSize * 1024));
            string card = DeviceInformation.CardName;
            // Card free space is listed only together with a reported card name.
            if (DeviceInformation.Contains(card))
            {
                AddRow("SystemInfo.Label.Card", card);
                AddRow("SystemInfo.Label.CardFreeSize", FileUnify.GetSize(DeviceInformation.CardFreeSize * 1024));
            }
        }

        /// <summary>
        /// 手机给出的文字才列出
        /// </summary>
        private void AddText(string key, string value)
        {
            if (DeviceInformation.Contains(value))
            {
                AddRow(key, value);
            }
        }

        private void AddRow(string key, string value)
        {
            // The caption becomes the item text in the first column and the value its single
            // sub-item in the second.
            lvwInfo.Items.Add(MyResource.GetString(key)).SubItems.Add(value);
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            // ClearAllInfo runs before LoadInfo, so the reload starts from cleared device
            // information.
            DeviceInformation.ClearAllInfo();
            LoadInfo();
        }
    }
}
