/*
 * Restores a backup folder to a Windows Mobile device through a two-step dialog. Step one waits
 * for the shared device's connect events, and step two shows two progress bars while a SyncManager
 * imports one sync item per subfolder of the folder. Import runs on the UI thread from the Next
 * click. The progress handlers pump messages so Cancel stays usable, and they pass a cancel
 * request back to the sync manager through the main progress event. The isCancel flag links the
 * Cancel button, the progress handlers and the code after Import. The backup folder is deleted
 * with all its contents when the form closes.
 */
#region

using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using selmevio.ndWin32;
using PriviZo.Windows.Controls;
using ND_Button = PriviZo.Windows.Controls.ndButton;
using MobileSyncGuide;

#endregion

namespace WebBackup {
    public class WebRestoreForm : GuiBaseForm {
        /// <summary>
        ///   必需的设计器变量。
        /// </summary>
        private IContainer components;

        private Panel pnlMain;
        private Panel pnl_Step_1;
        private Label lblStatus;
        private Label lblMessage;
        private PictureBox picBoxiPhone;
        private Panel pnl_Step_2;
        private Label lblMain;
        private Label lblSub;
        private ndProgressBar pgbSub;
        private ndProgressBar pgbMain;
        private ND_Button btnNext;
        private ND_Button btnCancel;
        /// <summary>
        /// Shared device singleton taken in the constructor; its event handlers are removed in
        /// FormClosing because the device object outlives this form.
        /// </summary>
        private WindowsMobile.Device ndMobile;

        #region Windows 窗体设计器生成的代码

        /// <summary>
        ///   设计器支持所需的方法
        /// </summary>
        private void InitializeComponent() {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(WebRestoreForm));
            pnlMain = new Panel();
            pnl_Step_1 = new Panel();
            lblStatus = new Label();
            lblMessage = new Label();
            picBoxiPhone = new PictureBox();
            pnl_Step_2 = new Panel();
            pgbMain = new ndProgressBar();
            pgbSub = new ndProgressBar();
            lblMain = new Label();
            lblSub = new Label();
            btnNext = new ND_Button();
            btnCancel = new ND_Button();
            ((ISupportInitialize)btn_close).BeginInit();
            ((ISupportInitialize)btn_maximize).BeginInit();
            ((ISupportInitialize)btn_minimize).BeginInit();
            pnlMain.SuspendLayout();
            pnl_Step_1.SuspendLayout();
            ((ISupportInitialize)picBoxiPhone).BeginInit();
            pnl_Step_2.SuspendLayout();
            ((ISupportInitialize)btnNext).BeginInit();
            ((ISupportInitialize)btnCancel).BeginInit();
            SuspendLayout();
            // 
            // btn_close
            // 
            btn_close.Image = (Image)resources.GetObject("btn_close.Image");
            btn_close.Location = new Point(1051, 0);
            btn_close.MouseDownImage = (Image)resources.GetObject("btn_close.MouseDownImage");
            btn_close.MouseHoverImage = (Image)resources.GetObject("btn_close.MouseHoverImage");
            btn_close.MouseLeaveImage = (Image)resources.GetObject("btn_close.MouseLeaveImage");
            btn_close.Size = new Size(39, 21);
            // 
            // btn_maximize
            // 
            btn_maximize.Image = (Image)resources.GetObject("btn_maximize.Image");
            btn_maximize.Location = new Point(1022, 0);
            btn_maximize.MouseDownImage = (Image)resources.GetObject("btn_maximize.MouseDownImage");
            btn_maximize.MouseHoverImage = (Image)resources.GetObject("btn_maximize.MouseHoverImage");
            btn_maximize.MouseLeaveImage = (Image)resources.GetObject("btn_maximize.MouseLeaveImage");
            btn_maximize.Size = new Size(29, 21);
            // 
            // btn_minimize
            // 
            btn_minimize.Image = (Image)resources.GetObject("btn_minimize.Image");
            btn_minimize.Location = new Point(991, 0);
            btn_minimize.MouseDownImage = (Image)resources.GetObject("btn_minimize.MouseDownImage");
            btn_minimize.MouseHoverImage = (Image)resources.GetObject("btn_minimize.MouseHoverImage");
            btn_minimize.MouseLeaveImage = (Image)resources.GetObject("btn_minimize.MouseLeaveImage");
            btn_minimize.Size = new Size(31, 21);
            // 
            // pnlMain
            // 
            pnlMain.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            pnlMain.BackColor = Color.Transparent;
            pnlMain.Controls.Add(pnl_Step_1);
            pnlMain.Controls.Add(pnl_Step_2);
            pnlMain.Location = new Point(17, 59);
            pnlMain.Name = "pnlMain";
            pnlMain.Size = new Size(1066, 482);
            pnlMain.TabIndex = 6;
            // 
            // pnl_Step_1
            // 
            pnl_Step_1.BackColor = Color.Transparent;
            pnl_Step_1.Controls.Add(lblStatus);
            pnl_Step_1.Controls.Add(lblMessage);
            pnl_Step_1.Controls.Add(picBoxiPhone);
            pnl_Step_1.Location = new Point(19, 23);
            pnl_Step_1.Margin = new Padding(0);
            pnl_Step_1.Name = "pnl_Step_1";
            pnl_Step_1.Size = new Size(500, 400);
            pnl_Step_1.TabIndex = 1;
            // 
            // lblStatus
            // 
            lblStatus.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblStatus.AutoSize = true;
            lblStatus.Location = new Point(277, 243);
            lblStatus.Name = "lblStatus";
            lblStatus.Size = new Size(41, 12);
            lblStatus.TabIndex = 2;
            lblStatus.Text = "未连接";
            // 
            // lblMessage
            // 
            lblMessage.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblMessage.Font = new Font("Arial", 18F, FontStyle.Bold, GraphicsUnit.Point, 134);
            lblMessage.Location = new Point(273, 157);
            lblMessage.Name = "lblMessage";
            lblMessage.Size = new Size(180, 58);
            lblMessage.TabIndex = 1;
            lblMessage.Text = "请连接您的Windows Mobile";
            lblMessage.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // picBoxiPhone
            // 
            picBoxiPhone.Location = new Point(102, 85);
            picBoxiPhone.Name = "picBoxiPhone";
            picBoxiPhone.Size = new Size(109, 253);
            picBoxiPhone.TabIndex = 0;
            picBoxiPhone.TabStop = false;
            // 
            // pnl_Step_2
            // 
            pnl_Step_2.BackColor = Color.Transparent;
            pnl_Step_2.Controls.Add(pgbMain);
            pnl_Step_2.Controls.Add(pgbSub);
            pnl_Step_2.Controls.Add(lblMain);
            pnl_Step_2.Controls.Add(lblSub);
            pnl_Step_2.Location = new Point(543, 23);
            pnl_Step_2.Margin = new Padding(0);
            pnl_Step_2.Name = "pnl_Step_2";
            pnl_Step_2.Size = new Size(500, 400);
            pnl_Step_2.TabIndex = 3;
            // 
            // pgbMain
            // 
            pgbMain.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            pgbMain.BackColor = Color.Transparent;
            pgbMain.Location = new Point(69, 289);
            pgbMain.Maximum = 100L;
            pgbMain.Minimum = 0L;
            pgbMain.Name = "pgbMain";
            pgbMain.Size = new Size(386, 17);
            pgbMain.StateText = "";
            pgbMain.StateTextTextAlign = ContentAlignment.MiddleCenter;
            pgbMain.TabIndex = 10;
            pgbMain.Text = "ndProgressBar2";
            pgbMain.Value = 0L;
            // 
            // pgbSub
            // 
            pgbSub.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            pgbSub.BackColor = Color.Transparent;
            pgbSub.Location = new Point(69, 214);
            pgbSub.Maximum = 100L;
            pgbSub.Minimum = 0L;
            pgbSub.Name = "pgbSub";
            pgbSub.Size = new Size(386, 17);
            pgbSub.StateText = "";
            pgbSub.StateTextTextAlign = ContentAlignment.MiddleCenter;
            pgbSub.TabIndex = 9;
            pgbSub.Text = "ndProgressBar1";
            pgbSub.Value = 0L;
            // 
            // lblMain
            // 
            lblMain.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblMain.AutoEllipsis = true;
            lblMain.ForeColor = SystemColors.ControlText;
            lblMain.Location = new Point(65, 263);
            lblMain.Name = "lblMain";
            lblMain.Size = new Size(386, 23);
            lblMain.TabIndex = 8;
            lblMain.Text = "总进度...";
            lblMain.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // lblSub
            // 
            lblSub.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblSub.AutoEllipsis = true;
            lblSub.ForeColor = SystemColors.ControlText;
            lblSub.Location = new Point(67, 188);
            lblSub.Name = "lblSub";
            lblSub.Size = new Size(386, 23);
            lblSub.TabIndex = 6;
            lblSub.Text = "正在导入...";
            lblSub.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // btnNext
            // 
            btnNext.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnNext.BackColor = Color.Transparent;
            btnNext.Location = new Point(927, 565);
            btnNext.Name = "btnNext";
            btnNext.ndAutoSize = false;
            btnNext.ndIconHoldPlace = true;
            btnNext.ndIconImage = null;
            btnNext.ndIconImageAlign = ContentAlignment.MiddleCenter;
            btnNext.ndIconMore = false;
            btnNext.ndImageMouseDown = (Image)resources.GetObject("btnNext.ndImageMouseDown");
            btnNext.ndImageMouseHover = (Image)resources.GetObject("btnNext.ndImageMouseHover");
            btnNext.ndImageMouseLeave = (Image)resources.GetObject("btnNext.ndImageMouseLeave");
            btnNext.ndShowToolTipOnButton = false;
            btnNext.ndSplit = "3,3,3,3";
            btnNext.ndText = "下一步";
            btnNext.ndTextAlign = ContentAlignment.MiddleCenter;
            btnNext.ndTextColor = Color.White;
            btnNext.ndTextFont = new Font("宋体", 9F, FontStyle.Regular, GraphicsUnit.Point, 134);
            btnNext.ndToolTip = "";
            btnNext.ndToolTipColor = Color.FromArgb(122, 117, 117);
            btnNext.ndToolTipFont = new Font("宋体", 9F);
            btnNext.Size = new Size(75, 23);
            btnNext.TabIndex = 39;
            btnNext.TabStop = false;
            btnNext.Click += btnNext_Click;
            // 
            // btnCancel
            // 
            btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnCancel.BackColor = Color.Transparent;
            btnCancel.Location = new Point(1008, 565);
            btnCancel.Name = "btnCancel";
            btnCancel.ndAutoSize = false;
            btnCancel.ndIconHoldPlace = true;
            btnCancel.ndIconImage = null;
            btnCancel.ndIconImageAlign = ContentAlignment.MiddleCenter;
            btnCancel.ndIconMore = false;
            btnCancel.ndImageMouseDown = (Image)resources.GetObject("btnCancel.ndImageMouseDown");
            btnCancel.ndImageMouseHover = (Image)resources.GetObject("btnCancel.ndImageMouseHover");
            btnCancel.ndImageMouseLeave = (Image)resources.GetObject("btnCancel.ndImageMouseLeave");
            btnCancel.ndShowToolTipOnButton = false;
            btnCancel.ndSplit = "3,3,3,3";
            btnCancel.ndText = "取消";
            btnCancel.ndTextAlign = ContentAlignment.MiddleCenter;
            btnCancel.ndTextColor = Color.White;
            btnCancel.ndTextFont = new Font("宋体", 9F, FontStyle.Regular, GraphicsUnit.Point, 134);
            btnCancel.ndToolTip = "";
            btnCancel.ndToolTipColor = Color.FromArgb(122, 117, 117);
            btnCancel.ndToolTipFont = new Font("宋体", 9F);
            btnCancel.Size = new Size(75, 23);
            btnCancel.TabIndex = 40;
            btnCancel.TabStop = false;
            btnCancel.Click += btnCancel_Click;
            // 
            // WebRestoreForm
            // 
            AutoScaleDimensions = new SizeF(6F, 12F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(1100, 600);
            Controls.Add(pnlMain);
            Controls.Add(btnCancel);
            Controls.Add(btnNext);
            Icon = (Icon)resources.GetObject("$this.Icon");
            KeyPreview = true;
            MinimumSize = new Size(160, 115);
            Name = "WebRestoreForm";
            ndGuiPositionData = "140,60,20,55";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "网络还原";
            Resize += WebRestoreForm_Resize;
            Controls.SetChildIndex(btnNext, 0);
            Controls.SetChildIndex(btnCancel, 0);
            Controls.SetChildIndex(pnlMain, 0);
            Controls.SetChildIndex(btn_minimize, 0);
            Controls.SetChildIndex(btn_maximize, 0);
            Controls.SetChildIndex(btn_close, 0);
            ((ISupportInitialize)btn_close).EndInit();
            ((ISupportInitialize)btn_maximize).EndInit();
            ((ISupportInitialize)btn_minimize).EndInit();
            pnlMain.ResumeLayout(false);
            pnl_Step_1.ResumeLayout(false);
            pnl_Step_1.PerformLayout();
            ((ISupportInitialize)picBoxiPhone).EndInit();
            pnl_Step_2.ResumeLayout(false);
            ((ISupportInitialize)btnNext).EndInit();
            ((ISupportInitialize)btnCancel).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion

        #region

        /// <summary>
        /// Backup folder path given to the constructor; it is the restore source, the SyncManager's
        /// folder and the folder deleted on close.
        /// </summary>
        private string ndFolder = string.Empty;
        /// <summary>
        /// SwitchViewPanel only acts on the values 1 and 2; any other value leaves the panels as
        /// they are.
        /// </summary>
        private int mintStep = 1; //Step_1:等待连接;Step_2:开始导入;

        /// <summary>
        /// InitializeComponent must run first, because the handlers, docking and visibility set
        /// below apply to controls it creates.
        /// </summary>
        public WebRestoreForm(string folderPath) {
            InitializeComponent();
            btn_minimize.Click += btnMinimize_Click;
            btn_close.Click += btnClose_Click;
            FormClosing += MobileImportForm_FormClosing;
            ndFolder = folderPath;
            // The size set here overrides the 1100x600 client size given in InitializeComponent.
            Size = new Size(800, 600);
            // Both step panels fill the main panel and overlap; only Visible decides which step is
            // seen.
            pnl_Step_1.Dock = DockStyle.Fill;
            pnl_Step_2.Dock = DockStyle.Fill;
            pnl_Step_1.Visible = true;
            pnl_Step_2.Visible = false;
            // Until the first Connected event, step one shows the designer's not-connected text
            // and no phone image.
            ndMobile = WindowsMobile.Device.Instance;
            ndMobile.Connected += Mobile_Connected;
            ndMobile.Disconnect += Mobile_DisConnected;
            // The sync manager is created once per form, so items are added to its SyncList each
            // time Next starts a restore.
            syncManager = new SyncManager(ndFolder);
            syncManager.SyncSubProgress += ExportSubProgress;
            syncManager.SyncMainProgress += ExportMainProgress;
            syncManager.SyncMainCompleted += ExportCompleted;
        }

        /// <summary>
        ///   界面语言
        /// </summary>
        protected override void SetInterface() {
            // btnNext_Click compares the caption to this same localized Next string, so the
            // caption set here is what makes the first click start a restore.
            base.SetInterface();
            btnNext.ndText = Resource.GetInstance().GetString("InterOp.ContactSyncGuide.Next");
            btnCancel.ndText = Resource.GetInstance().GetString("Common.Button.Cancel");
        }

        /// <summary>
        ///   皮肤
        /// </summary>
        protected override void SetSkinInterface() {
            // The base skin is applied first, then the background and button images are replaced
            // with this form's own images.
            base.SetSkinInterface();

            // 主窗体背景图片
            ndGuiBackground = MyResourceDLL.GetImage("background_white_small");

            //left
            picBoxiPhone.BackgroundImage = MyResourceDLL.GetImage("dopadoff");

            btnNext.ndImageMouseDown = MyResourceDLL.GetImage("button_d");
            btnNext.ndImageMouseHover = MyResourceDLL.GetImage("button_h");
            btnNext.ndImageMouseLeave = MyResourceDLL.GetImage("button");
            btnCancel.ndImageMouseDown = MyResourceDLL.GetImage("button_d");
            btnCancel.ndImageMouseHover = MyResourceDLL.GetImage("button_h");
            btnCancel.ndImageMouseLeave = MyResourceDLL.GetImage("button");

            btn_minimize.MouseDownImage = MyResourceDLL.GetImage("minimize_d");
            btn_minimize.MouseHoverImage = MyResourceDLL.GetImage("minimize_h");
            btn_minimize.MouseLeaveImage = MyResourceDLL.GetImage("minimize");
            btn_maximize.MouseDownImage = MyResourceDLL.GetImage("maximize_d");
            btn_maximize.MouseHoverImage = MyResourceDLL.GetImage("maximize_h");
            btn_maximize.MouseLeaveImage = MyResourceDLL.GetImage("maximize");
            btn_close.MouseDownImage = MyResourceDLL.GetImage("close_d");
            btn_close.MouseHoverImage = MyResourceDLL.GetImage("close_h");
            btn_close.MouseLeaveImage = MyResourceDLL.GetImage("close");

            // Applies the region once for the newly loaded background without waiting for a
            // resize.
            WebRestoreForm_Resize(null, null);
        }

        /// <summary>
        /// Connection events can arrive on a non-UI thread, so the panel switch is marshalled with
        /// Invoke.
        /// </summary>
        private void Mobile_Connected() {
            // A new connection always returns the wizard to the first step.
            mintStep = 1;
            // Invoke waits until SwitchViewPanel has run on the UI thread before the event handler
            // returns.
            if (InvokeRequired) {
                Invoke(new WMConnectDelegate(SwitchViewPanel));
            }
            else {
                SwitchViewPanel();
            }
        }

        /// <summary>
        /// mintStep is left unchanged, so a disconnect during step 2 keeps the progress panel
        /// shown.
        /// </summary>
        private void Mobile_DisConnected() {
            // A disconnect while on step one reruns the step-one case, which sets the same image
            // and texts again.
            if (InvokeRequired) {
                Invoke(new WMConnectDelegate(SwitchViewPanel));
            }
            else {
                SwitchViewPanel();
            }
        }

        private void ExportSubProgress(object sender, SyncProgressEventArgs args) {
            // Once isCancel is set, the bar stops moving and only the cancelling text is shown;
            // cancellation itself is signalled from ExportMainProgress.
            if (isCancel) {
                lblSub.Text = Resource.GetInstance().GetString("InterOp.CancelImport");
            }
            else {
                // The maximum is reset to 100 on each call so the bar matches the percentage
                // computed on the next line.
                pgbSub.Maximum = 100;
                // Total of zero is treated as 1 so the division cannot throw; e.g. Step 3 of Total
                // 12 gives 100*3/12 = 25 percent.
                pgbSub.Value = 100 * args.Step / (args.Total == 0 ? 1 : args.Total);
                lblSub.Text = args.Text;
            }
            // Import runs on the UI thread from btnNext_Click, so pumping messages here is what
            // lets the Cancel button click and repaint while the import is running.
            Application.DoEvents();
        }

        private void ExportMainProgress(object sender, SyncProgressEventArgs args) {
            pgbMain.Maximum = 100;
            // Same percentage rule as the sub bar; for example, Step 0 with Total 0 gives 100*0/1
            // = 0.
            pgbMain.Value = 100 * args.Step / (args.Total == 0 ? 1 : args.Total);
            lblMain.Text = args.Text;
            Application.DoEvents();
            // Cancel is only passed back to the sync manager through the main progress event, so
            // the import stops between main steps, not in the middle of a sub step.
            if (isCancel) {
                args.Cancel = true;
            }
            // A lost device also cancels the import and tells the user, independent of the Cancel
            // button.
            if (!ndMobile.IsConnected) {
                args.Cancel = true;
                isCancel = true;
                // isCancel is set as well, so the code after Import in btnNext_Click skips the
                // success message and the OK result.
                MessageBox.Show(Resource.GetInstance().GetString("InterOp.NoConnected"),
                    Resource.GetInstance().GetString("InterOp.ContactSyncGuide.Alert"), MessageBoxButtons.OK,
                    MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// On cancel the dialog result is Cancel; otherwise the buttons are re-enabled and the
        /// Complete caption set before the form closes.
        /// </summary>
        private void ExportCompleted(object sender, SyncCompletedEventArgs e) {
            // This path is reached after a cancel request made through ExportMainProgress.
            if (e.IsCancel) {
                DialogResult = DialogResult.Cancel;
                Close();
            }
            else {
                btnCancel.Enabled = true;
                btnNext.Enabled = true;
                // After this caption change, a later Next click no longer matches the Next text,
                // so it only closes the form.
                btnNext.ndText = Resource.GetInstance().GetString("InterOp.Complete");
                Close();
            }
            Application.DoEvents();
        }

        /// <summary>
        /// Touches controls directly, so it must run on the UI thread; the device event handlers
        /// marshal to it with Invoke.
        /// </summary>
        private void SwitchViewPanel() {
            switch (mintStep) {
                case 1:
                    pnl_Step_1.Visible = true;
                    pnl_Step_2.Visible = false;
                    picBoxiPhone.Image = MyResourceDLL.GetImage("dopadon");
                    lblMessage.Text = Resource.GetInstance().GetString("InterOp.ContactSyncGuide.Connect");
                    lblStatus.Text = Resource.GetInstance().GetString("InterOp.ContactSyncGuide.IsConnected");
                    btnNext.Enabled = true;
                    btnCancel.Enabled = true;
                    break;
                case 2:
                    pnl_Step_1.Visible = false;
                    pnl_Step_2.Visible = true;
                    btnNext.Enabled = false;
                    btnCancel.Enabled = true;
                    break;
            }
        }

        /// <summary>
        /// Written only in the Cancel handler and in ExportMainProgress, and only ever set to true,
        /// so once set it stays set for the form's life.
        /// </summary>
        private bool isCancel;
        /// <summary>
        /// Created once in the constructor with the backup folder; its three progress events are
        /// wired to this form's handlers.
        /// </summary>
        private SyncManager syncManager;

        #endregion

        #region

        /// <summary>
        /// Runs the whole import synchronously, so the progress handlers fire and update the UI
        /// while this method is still on the stack.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e) {
            // The button's caption decides what it does: the localized Next text starts the
            // restore, any other caption (such as the Complete text set in ExportCompleted) closes
            // the form.
            if (btnNext.ndText == Resource.GetInstance().GetString("InterOp.ContactSyncGuide.Next")) {
                //开始还原
                if (syncManager != null && Directory.Exists(ndFolder)) {
                    string itemName;
                    // Each subfolder of the backup folder is one restore item; the folder name
                    // selects the sync type, and any unrecognised name goes to CustomSync.
                    string[] fileSubItems = Directory.GetDirectories(ndFolder);
                    foreach (string itemPath in fileSubItems) {
                        // Directory.GetDirectories returns full paths, so GetFileName yields the
                        // last segment; for example, a subfolder path ending in ItemSMS gives
                        // "ItemSMS" and selects SMSSync.
                        itemName = Path.GetFileName(itemPath);
                        switch (itemName) {
                            case "ItemContact":
                                syncManager.SyncList.Add(new ContactSync(ndMobile, itemPath));
                                break;
                            case "ItemSMS":
                                syncManager.SyncList.Add(new SMSSync(ndMobile, itemPath));
                                break;
                            case "ItemCallHistory":
                                syncManager.SyncList.Add(new CallHistorySync(ndMobile, itemPath));
                                break;
                            case "ItemBook":
                                syncManager.SyncList.Add(new BookSync(ndMobile, itemPath));
                                break;
                            case "ItemNote":
                                syncManager.SyncList.Add(new NoteSync(ndMobile, itemPath));
                                break;
                            default:
                                syncManager.SyncList.Add(new CustomSync(ndMobile, itemPath));
                                break;
                        }
                    }
                }
                // Step 2 must be set before SwitchViewPanel so the progress panel is shown and
                // Next is disabled while Import runs.
                mintStep = 2;
                SwitchViewPanel();
                // Import blocks here until done; the success message below is skipped when the
                // user cancelled.
                syncManager.Import();
                // The contact cache is cleared whether the import finished or was cancelled.
                WindowsComputer.ContactCache.Instance.Clear();
                if (!isCancel) {
                    MessageBox.Show(Resource.GetInstance().GetString("InterOp.Success"),
                        Resource.GetInstance().GetString("InterOp.ContactSyncGuide.Alert"), MessageBoxButtons.OK,
                        MessageBoxIcon.Information);
                }
                //清空缓存
                if (Directory.Exists(syncManager.TmpFolder)) {
                    // The temporary folder is removed with all its contents after every import,
                    // cancelled or not.
                    Directory.Delete(syncManager.TmpFolder, true);
                }
                if (!isCancel) {
                    // The OK result is set only on success; a cancelled import gets Cancel from
                    // ExportCompleted instead.
                    DialogResult = DialogResult.OK;
                }
            }
            else {
                Close();
            }
        }

        private void btnCancel_Click(object sender, EventArgs e) {
            // Before the import starts, Cancel closes the dialog; during step 2 it only raises the
            // flag read by the progress handlers and disables itself so it is not pressed twice.
            if (mintStep != 2) {
                DialogResult = DialogResult.Cancel;
                Close();
            }
            else {
                btnCancel.Enabled = false;
                isCancel = true;
            }
        }

        #endregion

        #region

        /// <summary>
        /// Minimizes the window without closing it, so the backup folder is kept.
        /// </summary>
        private void btnMinimize_Click(object sender, EventArgs e) {
            WindowState = FormWindowState.Minimized;
        }

        /// <summary>
        /// The backup folder passed in is deleted with all its contents before closing; delete
        /// errors are ignored so the window still closes.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e) {
            // The finally block ensures Close runs even if the delete throws and the empty catch
            // does not handle it. FormClosing then tries the delete again.
            try {
                if (Directory.Exists(ndFolder)) {
                    Directory.Delete(ndFolder, true);
                }
            }
            catch {
            }
            finally {
                Close();
            }
        }

        /// <summary>
        /// Also removes the whole backup folder on closing, ignoring any delete error, and stops
        /// taking the phone's events, which would otherwise reach the closed window.
        /// </summary>
        private void MobileImportForm_FormClosing(object sender, FormClosingEventArgs e) {
            // Handlers are removed before the folder delete, so a failing delete cannot leave the
            // form still subscribed to the shared device.
            ndMobile.Connected -= Mobile_Connected;
            ndMobile.Disconnect -= Mobile_DisConnected;
            try {
                if (Directory.Exists(ndFolder)) {
                    Directory.Delete(ndFolder, true);
                }
            }
            catch {
            }
        }

        /// <summary>
        /// SetSkinInterface calls this with null sender and args, so it must not read either
        /// parameter.
        /// </summary>
        private void WebRestoreForm_Resize(object sender, EventArgs e) {
            // 圆角
            BitmapRegion.CreateControlRegion(this, ndGuiBackground);
        }

        #endregion

        /// <summary>
        ///   清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing"> 如果应释放托管资源，为 true；否则为 false。 </param>
        protected override void Dispose(bool disposing) {
            // The base class is disposed in every case; the components container is disposed only
            // when managed disposal is requested and it exists.
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region

        /// <summary>
        /// Matches the parameterless SwitchViewPanel signature so the device event handlers can
        /// pass it to Invoke.
        /// </summary>
        private delegate void WMConnectDelegate();

        #endregion
    }
}
