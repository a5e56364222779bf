/*
 * Lists the phone's calendar appointments in four columns: subject, location, start and end.
 * InitControls loads the list once, and the refresh button runs LoadList again. LoadList shows a
 * wait form while AppointmentCollection reads every appointment, then sorts them by start time and
 * rebuilds the rows. Column captions are filled in SetInterface.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsMobile;

namespace SolvaVel.UILibrary
{
    /// <summary>
    /// 日程：按开始时间列出手机日历上的约会（主题、地点、开始、结束）；刷新时重新向手机读取。
    /// </summary>
    public class WmAppointmentForm : GuiBaseForm
    {
        /// <summary>
        /// Uses a 24-hour clock with minutes, so half past three in the afternoon shows a time part
        /// of 15:30.
        /// </summary>
        private const string TimeFormat = "yyyy-MM-dd HH:mm";

        private ListView lvwList;
        private ndPictureButton btnRefresh;
        private ndPictureButton btn_exit;

        public WmAppointmentForm()
        {
            InitializeComponent();
            this.AddToControl(this.btn_exit);
        }

        private void InitializeComponent()
        {
            this.lvwList = new ListView();
            this.btnRefresh = new ndPictureButton();
            this.btn_exit = new ndPictureButton();
            this.SuspendLayout();
            // 
            // lvwList
            // 
            this.lvwList.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lvwList.Columns.Add(string.Empty, 180);
            this.lvwList.Columns.Add(string.Empty, 150);
            this.lvwList.Columns.Add(string.Empty, 120);
            this.lvwList.Columns.Add(string.Empty, 120);
            this.lvwList.FullRowSelect = true;
            this.lvwList.Location = new Point(17, 88);
            this.lvwList.Name = "lvwList";
            this.lvwList.Size = new Size(616, 300);
            this.lvwList.TabIndex = 1;
            this.lvwList.View = View.Details;
            this.InitButton(this.btnRefresh, "btnRefresh", new Point(17, 60), new Size(73, 23));
            this.btnRefresh.Click += new EventHandler(this.btnRefresh_Click);
            this.InitButton(this.btn_exit, "btn_exit", new Point(560, 400), new Size(73, 26));
            this.btn_exit.Click += delegate { this.Close(); };
            // 
            // WmAppointmentForm
            // 
            this.ClientSize = new Size(650, 440);
            this.Controls.Add(this.lvwList);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.btn_exit);
            this.Name = "WmAppointmentForm";
            this.ndGuiPositionData = "185,70,39,73";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void InitControls()
        {
            base.InitControls();
            LoadList();
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Main.Button.Calendar");
            this.lvwList.Columns[0].Text = MyResource.GetString("WmAppointment.Columns.Subject");
            this.lvwList.Columns[1].Text = MyResource.GetString("WmAppointment.Columns.Location");
            this.lvwList.Columns[2].Text = MyResource.GetString("WmAppointment.Columns.Start");
            this.lvwList.Columns[3].Text = MyResource.GetString("WmAppointment.Columns.End");
            this.btnRefresh.LabelText = MyResource.GetString("Common.Button.Refresh");
            this.btn_exit.LabelText = MyResource.GetString("Common.Button.Close");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetListSkin(true, btnRefresh, btn_exit);
        }

        /// <summary>
        /// 读取手机上的约会，按开始时间排列
        /// </summary>
        private void LoadList()
        {
            // The wait form stays up until the list has been rebuilt.
            WaitForm waitForm = new WaitForm();
            waitForm.ShowAndSetText(MyResource.GetString("Wait.Connect"));
            List<Appointment> list = AppointmentCollection.GetInstantiated().GetAllAppointment();
            // Nullable.Compare puts appointments with no start before those that have one; the
            // rest sort in ascending order of start.
            list.Sort((a, b) => Nullable.Compare(a.Start, b.Start));
            // BeginUpdate and EndUpdate hold off repainting until all rows are added.
            lvwList.BeginUpdate();
            lvwList.Items.Clear();
            foreach (Appointment appointment in list)
            {
                ListViewItem item = lvwList.Items.Add(appointment.Subject);
                item.SubItems.Add(appointment.Location);
                item.SubItems.Add(Time(appointment.Start));
                item.SubItems.Add(Time(appointment.End));
            }
            lvwList.EndUpdate();
            waitForm.Close();
        }

        private static string Time(DateTime? value)
        {
            // A missing time shows as an empty cell.
            return value.HasValue ? value.Value.ToString(TimeFormat) : string.Empty;
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            LoadList();
        }
    }
}
