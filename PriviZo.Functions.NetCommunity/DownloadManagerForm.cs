/*
 * A single-instance download window that shows one progress bar per source URL in a top-down flow
 * panel and hands the transfers to a HttpDownloader. Callers obtain it through GetInstance and
 * call NewDownload. That method adds the task through AddTask and then shows or raises the window
 * through ShowForm. The source URL is both the downloader key and each bar's Name, which lets the
 * cancel, completion and clear paths find a task's bar and downloader entry. An ordinary close
 * only hides or minimizes the window; it really closes only after CloseForm has set closeForm.
 */
using selmevio.ndWin32;
using PriviZo.Functions.NetCommunity.Properties;
using PriviZo.Windows.Controls;
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace PriviZo.Functions.NetCommunity
{
    /// <summary>
    /// 下载管理窗体
    /// </summary>
    public class DownloadManagerForm : ndGuiForm
    {
        /// <summary>
        /// Holds every task this form starts; AddTask, ClearTask and the callbacks look up its
        /// entries by source URL.
        /// </summary>
        private HttpDownloader downloader = new HttpDownloader();
        private Resource ndResource = Resource.GetInstance();
        private IContainer components;
        private ndButton btn_close;
        private ndButton btn_Clear;
        private ndPanel ndPnlStateBar;
        private Label lblState;
        private FlowLayoutPanel flpTaskContainer;
        private NumericUpDown maxThreadCount;
        private Label lblThreadCount;
        /// <summary>
        /// Stays false until CloseForm runs, so BeforeFormClose cancels every other close request.
        /// </summary>
        private bool closeForm = false;
        /// <summary>
        /// Created lazily by GetInstance; the constructor is private, so no other instance can
        /// exist.
        /// </summary>
        private static DownloadManagerForm instance = null;

        #region 窗体绘制
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// maxThreadCount.Value is set to 5 before ValueChanged is wired, so this initial value
        /// never reaches downloader.MaxTaskCount. The downloader only hears about the value after
        /// the user changes it.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(DownloadManagerForm));
            btn_close = new ndButton();
            btn_Clear = new ndButton();
            ndPnlStateBar = new ndPanel();
            lblState = new Label();
            lblThreadCount = new Label();
            maxThreadCount = new NumericUpDown();
            flpTaskContainer = new FlowLayoutPanel();
            ((ISupportInitialize)(btn_close)).BeginInit();
            ((ISupportInitialize)(btn_Clear)).BeginInit();
            ndPnlStateBar.SuspendLayout();
            ((ISupportInitialize)(maxThreadCount)).BeginInit();
            SuspendLayout();
            // 
            // btn_close
            // 
            btn_close.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            btn_close.BackColor = Color.Transparent;
            btn_close.Font = new Font("宋体", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            btn_close.Location = new Point(451, 8);
            btn_close.Name = "btn_close";
            btn_close.ndAutoSize = false;
            btn_close.ndIconHoldPlace = true;
            btn_close.ndIconImage = null;
            btn_close.ndIconImageAlign = ContentAlignment.MiddleCenter;
            btn_close.ndIconMore = false;
            btn_close.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.close_d;
            btn_close.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.close_h;
            btn_close.ndImageMouseLeave = global::PriviZo.Functions.NetCommunity.Properties.Resources.close;
            btn_close.ndShowToolTipOnButton = false;
            btn_close.ndSplit = "3,3,3,3";
            btn_close.ndText = "";
            btn_close.ndTextAlign = ContentAlignment.MiddleCenter;
            btn_close.ndTextColor = Color.White;
            btn_close.ndTextFont = new Font("宋体", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            btn_close.ndToolTip = "";
            btn_close.ndToolTipColor = Color.FromArgb(122, 117, 117);
            btn_close.ndToolTipFont = new Font("宋体", 9F);
            btn_close.Size = new Size(21, 21);
            btn_close.TabIndex = 110;
            btn_close.TabStop = false;
            //// 
            //// btn_Clear
            //// 
            btn_Clear.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            btn_Clear.BackColor = Color.Transparent;
            btn_Clear.Font = new Font("宋体", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            btn_Clear.Location = new Point(395, 442);
            btn_Clear.Name = "btn_Clear";
            btn_Clear.ndAutoSize = false;
            btn_Clear.ndIconHoldPlace = true;
            btn_Clear.ndIconImage = null;
            btn_Clear.ndIconImageAlign = ContentAlignment.MiddleCenter;
            btn_Clear.ndIconMore = false;
            btn_Clear.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.btn_d;
            btn_Clear.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.btn_h;
            btn_Clear.ndImageMouseLeave = global::PriviZo.Functions.NetCommunity.Properties.Resources.btn;
            btn_Clear.ndShowToolTipOnButton = false;
            btn_Clear.ndSplit = "3,3,3,3";
            btn_Clear.ndText = "#清空列表";
            btn_Clear.ndTextAlign = ContentAlignment.MiddleCenter;
            btn_Clear.ndTextColor = Color.White;
            btn_Clear.ndTextFont = new Font("宋体", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            btn_Clear.ndToolTip = "";
            btn_Clear.ndToolTipColor = Color.FromArgb(122, 117, 117);
            btn_Clear.ndToolTipFont = new Font("宋体", 9F);
            btn_Clear.Size = new Size(73, 26);
            btn_Clear.TabIndex = 111;
            btn_Clear.TabStop = false;
            btn_Clear.Click += new EventHandler(btn_Clear_Click);
            //// 
            //// ndPnlStateBar
            //// 
            ndPnlStateBar.Anchor = ((AnchorStyles)(((AnchorStyles.Bottom | AnchorStyles.Left)
                        | AnchorStyles.Right)));
            ndPnlStateBar.BackColor = Color.White;
            ndPnlStateBar.Controls.Add(lblState);
            ndPnlStateBar.Controls.Add(lblThreadCount);
            ndPnlStateBar.Controls.Add(maxThreadCount);
            ndPnlStateBar.Location = new Point(16, 407);
            ndPnlStateBar.Margin = new Padding(0);
            ndPnlStateBar.Name = "ndPnlStateBar";
            ndPnlStateBar.ndBackgroundImage = null;
            ndPnlStateBar.ndSplit = "1,1,1,1";
            ndPnlStateBar.Size = new Size(447, 20);
            ndPnlStateBar.SizeMode = ndPanel.ndSizeMode.StretchImage;
            ndPnlStateBar.TabIndex = 113;
            //// 
            //// lblState
            //// 
            lblState.BackColor = Color.Transparent;
            lblState.Dock = DockStyle.Fill;
            lblState.Location = new Point(0, 0);
            lblState.Name = "lblState";
            lblState.Size = new Size(296, 20);
            lblState.TabIndex = 0;
            lblState.TextAlign = ContentAlignment.MiddleLeft;
            //// 
            //// lblThreadCount
            //// 
            lblThreadCount.BackColor = Color.Transparent;
            lblThreadCount.Dock = DockStyle.Right;
            lblThreadCount.Location = new Point(296, 0);
            lblThreadCount.Name = "lblThreadCount";
            lblThreadCount.Size = new Size(106, 20);
            lblThreadCount.TabIndex = 114;
            lblThreadCount.Text = "#最大线程数：";
            lblThreadCount.TextAlign = ContentAlignment.MiddleRight;
            //// 
            //// maxThreadCount
            //// 
            maxThreadCount.Dock = DockStyle.Right;
            maxThreadCount.ImeMode = ImeMode.Hangul;
            maxThreadCount.Location = new Point(402, 0);
            maxThreadCount.Name = "maxThreadCount";
            maxThreadCount.Size = new Size(45, 21);
            maxThreadCount.TabIndex = 114;
            maxThreadCount.TextAlign = HorizontalAlignment.Center;
            maxThreadCount.Value = new decimal(new int[] {
            5,
            0,
            0,
            0});
            maxThreadCount.ValueChanged += new EventHandler(maxThreadCount_ValueChanged);
            //// 
            //// flpTaskContainer
            //// 
            flpTaskContainer.AllowDrop = true;
            flpTaskContainer.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom)
                        | AnchorStyles.Left)
                        | AnchorStyles.Right)));
            flpTaskContainer.AutoScroll = true;
            flpTaskContainer.BackColor = Color.Transparent;
            flpTaskContainer.BorderStyle = BorderStyle.FixedSingle;
            flpTaskContainer.FlowDirection = FlowDirection.TopDown;
            flpTaskContainer.ImeMode = ImeMode.Hangul;
            flpTaskContainer.Location = new Point(16, 60);
            flpTaskContainer.Margin = new Padding(0);
            flpTaskContainer.Name = "flpTaskContainer";
            flpTaskContainer.Size = new Size(447, 347);
            flpTaskContainer.TabIndex = 112;
            flpTaskContainer.WrapContents = false;
            //// 
            //// DownloadManagerForm
            //// 
            AutoScaleDimensions = new SizeF(6F, 12F);
            AutoScaleMode = AutoScaleMode.Font;
            BackgroundImageLayout = ImageLayout.None;
            ClientSize = new Size(480, 480);
            Controls.Add(ndPnlStateBar);
            Controls.Add(flpTaskContainer);
            Controls.Add(btn_Clear);
            Controls.Add(btn_close);
            DoubleBuffered = true;
            Icon = ((Icon)(resources.GetObject("$this.Icon")));
            MinimumSize = new Size(160, 115);
            Name = "DownloadManagerForm";
            ndGuiBackground = global::PriviZo.Functions.NetCommunity.Properties.Resources.background_white;
            ndSplit = "140,60,20,55";
            StartPosition = FormStartPosition.Manual;
            ((ISupportInitialize)(btn_close)).EndInit();
            ((ISupportInitialize)(btn_Clear)).EndInit();
            ndPnlStateBar.ResumeLayout(false);
            ((ISupportInitialize)(maxThreadCount)).EndInit();
            ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// 获取窗体实例
        /// </summary>
        public static DownloadManagerForm GetInstance()
        {
            // The first call builds the form, and later calls return that same object.
            if (instance == null)
            {
                instance = new DownloadManagerForm();
            }
            return instance;
        }

        private DownloadManagerForm() : base()
        {
            // 加载窗体设计内容
            InitializeComponent();
        }

        /// <summary>
        /// 根据资源文件初始化UI显示文本
        /// </summary>
        protected override void InitControls()
        {
            base.InitControls();
        }

        /// <summary>
        /// Replaces the texts set in InitializeComponent with strings looked up from ndResource.
        /// </summary>
        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = ndResource.GetString("Applications.Button.DownloadList");
            this.lblThreadCount.Text = ndResource.GetString("WebSite.Label.Max");
            this.btn_Clear.ndText = ndResource.GetString("WebSite.Button.ClearList");
        }

        /// <summary>
        /// The window is minimized while any progress bar remains and hidden when the list is
        /// empty. It does this even when the close goes ahead.
        /// </summary>
        protected override void BeforeFormClose(ref bool pblnCancelClose)
        {
            if (this.flpTaskContainer.Controls.Count > 0)
            {
                this.WindowState = System.Windows.Forms.FormWindowState.Minimized;
            }
            else
            {
                this.Hide();
            }

            // When closeForm is false, pblnCancelClose becomes true and the form stays alive;
            // after CloseForm it becomes false and the close proceeds.
            pblnCancelClose = !closeForm;
            base.BeforeFormClose(ref pblnCancelClose);
        }

        /// <summary>
        /// 新建一个下载任务
        /// </summary>
        /// <param name="source">下载源地址</param>
        /// <param name="savepath">保存文件地址</param>
        /// <param name="callback">下载任务完成后的回调函数</param>
        private void AddTask(string source, string savepath, DownloadCompletedCallback callback)
        {
            // A source that the downloader already tracks is not added again; the user gets the
            // AddList message instead.
            if (!downloader.Contains(source))
            {
                DownLoadProgressBar dlpb = new DownLoadProgressBar();
                // Checks whether the bars, including the new one, would be taller than the panel.
                // For example, 40-pixel bars with 8 already listed need 360 pixels, which is more
                // than 347. All bars then narrow to width minus 28 so they fit beside the scroll
                // bar that AutoScroll shows.
                int height = dlpb.Height * (flpTaskContainer.Controls.Count + 1);
                if (height > flpTaskContainer.Height)
                {
                    dlpb.Width = flpTaskContainer.Width - 28;
                    foreach (Control ctrl in flpTaskContainer.Controls)
                    {
                        ctrl.Width = flpTaskContainer.Width - 28;
                    }
                }
                else
                {
                    dlpb.Width = flpTaskContainer.Width - 8;
                }
                dlpb.Icon = PriviZo.Functions.NetCommunity.Properties.Resources.DownloadIcon;
                dlpb.IconLayout = ImageLayout.Center;

                dlpb.CancelButton.ndIconImage = global::PriviZo.Functions.NetCommunity.Properties.Resources.RemovDownload;
                dlpb.CancelButton.ndIconImageAlign = ContentAlignment.MiddleCenter;
                // Uses the sender's Name as the downloader key. A running download is stopped only
                // after the user confirms, while finished or unknown tasks just lose their bar.
                dlpb.CancelButtonClick += new EventHandler(
                    (object sender, EventArgs e) =>
                    {
                        Control sdr = sender as Control;
                        if (sdr != null)
                        {
                            string key = sdr.Name;
                            if (downloader.Contains(key))
                            {
                                if (downloader.GetState(key) == DownloadStates.Downloading)
                                {
                                    if (MessageBox.Show(ndResource.GetString("WebSite.Message.DeleteCurrent"), ndResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == System.Windows.Forms.DialogResult.Yes)
                                    {
                                        // 停止当前任务的下载
                                        downloader.Remove(key);
                                        // 移除当前任务的进度条
                                        flpTaskContainer.Controls.Remove(sdr);
                                    }
                                }
                                else
                                {
                                    // 停止当前任务的下载
                                    downloader.Remove(key);
                                    // 移除当前任务的进度条
                                    flpTaskContainer.Controls.Remove(sdr);
                                }
                            }
                            else
                            {
                                // 移除当前任务的进度条
                                flpTaskContainer.Controls.Remove(sdr);
                            }
                        }
                    }
                );
                // Must equal source, because the cancel handler and the completion callback look
                // the task up through this Name.
                dlpb.Name = source;
                flpTaskContainer.Controls.Add(dlpb);

                // 开始下载任务
                downloader.StartDownload(
                    this,
                    source,
                    savepath,
                    // 下载过程状态回调（回调到下载任务主窗体）
                    new DownloadingCallback((DownloadStates state, string src, string path, long total, long completed, long speed, long lefttime) =>
                    {
                        // Builds the bar's caption from the file name plus the completed bytes and
                        // speed, both passed through SizeFormat.
                        string fileName = Path.GetFileName(src);
                        string message = string.Format(ndResource.GetString("WebSite.Message.CompleteAndSpeed"), SizeFormat(completed), SizeFormat(speed));
                        dlpb.UpdateProgress((int)state, fileName, total, completed, message);

                        UpdateStateText();
                    }),
                    // 下载完成回调函数（回调到下载任务主窗体）
                    new DownloadCompletedCallback((DownloadStates state, string src, string path, long totalusetime) =>
                    {
                        // A successful task fills the bar to its Maximum; any other final state
                        // resets it to zero.
                        if (state == DownloadStates.Successful)
                            dlpb.UpdateProgress((int)state, dlpb.Maximum, dlpb.Maximum);
                        else
                            dlpb.UpdateProgress((int)state, 0L, 0L);

                        UpdateStateText();

                        // Pumps pending messages so the final bar state can be drawn before the
                        // bar is removed below.
                        System.Windows.Forms.Application.DoEvents();
                        // Cleans up the downloader entry and the bar before calling the caller's
                        // callback, so the task is gone by the time the callback runs.
                        downloader.Remove(dlpb.Name);
                        //移除下载进度条
                        flpTaskContainer.Controls.Remove(dlpb);

                        if (callback != null)
                            callback(state, src, path, totalusetime);
                    })
                );
            }
            else
            {
                MessageBox.Show(string.Format(ndResource.GetString("WebSite.Message.AddList"), source), ndResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// 清空任务列表
        /// </summary>
        private void ClearTask()
        {
            // Runs the first branch only when tasks are running and the user answers No. In that
            // case the running bars stay and the other bars are removed. If nothing is running or
            // the user says Yes, every bar and task is cleared.
            if (downloader.TaskRunningCount > 0 && MessageBox.Show(string.Format(ndResource.GetString("WebSite.Message.IsCancel"), downloader.TaskRunningCount), ndResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.No)
            {
                if (flpTaskContainer.Controls.Count > 0)
                {
                    // Walks backwards so that removing a control does not shift the indices still
                    // to be visited.
                    for (int i = flpTaskContainer.Controls.Count - 1; i >= 0; i--)
                    {
                        DownLoadProgressBar pct = flpTaskContainer.Controls[i] as DownLoadProgressBar;
                        if (pct != null && pct.State != (int)DownloadStates.Downloading)
                        {
                            flpTaskContainer.Controls.Remove(pct);
                        }
                    }
                }
                downloader.Remove(DownloadStates.Downloading, true);
            }
            else
            {
                flpTaskContainer.Controls.Clear();
                downloader.RemoveAll();
            }

        }

        /// <summary>
        /// 格式化下载文件大小
        /// </summary>
        /// <param name="size"></param>
        /// <returns></returns>
        string SizeFormat(long size)
        {
            // Returns "0" for zero or negative sizes. Otherwise a few traces: 500 gives
            // "500bytes", and 1536 gives "1K" because the shift truncates. 5,242,880 gives
            // "5.00M", using the current culture's default decimals for "F".
            if (size <= 0)
            {
                return "0";
            }

            if (size < 1024)
            {
                return size + "bytes";
            }
            else if (size < 1024 * 1024)
            {
                return (size >> 10) + "K";       //右移10 == / 1024
            }
            else if (size < 1024 * 1024 * 1024)
            {
                double dLen = size / (1024.0 * 1024);
                return dLen.ToString("F") + "M";
            }
            else
                return (size / (1024.0 * 1024 * 1024)).ToString("F") + "G";
        }

        /// <summary>
        /// 更新工具栏状态
        /// </summary>
        private void UpdateStateText()
        {
            // Tasks that are counted but not running are shown as waiting. With 7 tasks and 5
            // running, the label uses DownLoadAndWait with 5 and 2. With 5 of 5 running it uses
            // DownLoad with 5, and with none running it is blank.
            int totalCount = downloader.TaskCount;  // 总任务数
            int currCount = downloader.TaskRunningCount;    // 正在下载的任务数
            int waitCount = totalCount - currCount; // 等待下载的任务数

            if (totalCount > 0)
            {
                if (currCount != 0)
                {
                    if (waitCount > 0)
                    {
                        this.lblState.Text = string.Format(ndResource.GetString("WebSite.Message.DownLoadAndWait"), currCount, waitCount);
                    }
                    else
                    {
                        this.lblState.Text = string.Format(ndResource.GetString("WebSite.Message.DownLoad"), currCount);

                    }
                }
                else
                {
                    this.lblState.Text = "";
                }
            }
            else
            {
                this.lblState.Text = "";

            }

            // Pumps messages so the new label text can be painted while the form is busy in a
            // callback.
            System.Windows.Forms.Application.DoEvents();
        }

        /// <summary>
        /// 显示下载窗口
        /// </summary>
        public void ShowForm()
        {
            // Setting TopMost and clearing it again brings a visible window to the front without
            // leaving it always on top.
            if (instance.Visible)
            {
                instance.TopMost = true;
                instance.Activate();
                instance.TopMost = false;
            }
            else
            {
                Screen PrimaryScreen = Screen.PrimaryScreen;
                // Places a hidden window at the bottom-right of the primary screen, 20 pixels
                // above the bottom edge. On a 1920x1080 screen with the 480x480 form, that gives
                // Left 1440 and Top 580.
                instance.Left = PrimaryScreen.Bounds.Width - instance.Width;
                instance.Top = PrimaryScreen.Bounds.Height - instance.Height - 20;
                instance.Show();
            }
        }

        /// <summary>
        /// 新建一个下载任务
        /// </summary>
        /// <param name="source">下载源地址</param>
        /// <param name="savepath">保存文件地址</param>
        public void NewDownload(string source, string savepath, DownloadCompletedCallback callback)
        {
            // The window is shown even when AddTask rejected a duplicate source.
            instance.AddTask(source, savepath, callback);
            ShowForm();
        }

        /// <summary>
        /// 关闭窗体
        /// </summary>
        public void CloseForm()
        {
            // Tasks are cleared first, which may prompt the user. closeForm is set next, so the
            // Close call that follows is not cancelled by BeforeFormClose.
            instance.ClearTask();
            instance.closeForm = true;
            instance.Close();
        }

        #region 控件事件
        #region btn_Clear_Click
        /// <summary>
        /// 清空列表
        /// </summary>
        private void btn_Clear_Click(object sender, EventArgs e)
        {
            ClearTask();
            // Refreshes the status label, because clearing does not fire the download callbacks
            // that normally update it.
            UpdateStateText();
        }
        #endregion

        #region maxThreadCount_ValueChanged
        private void maxThreadCount_ValueChanged(object sender, EventArgs e)
        {
            // Passes the new limit to the downloader as an int. Minimum and Maximum are not set,
            // so NumericUpDown keeps its default range of 0 to 100.
            downloader.MaxTaskCount = (int)maxThreadCount.Value;
        }
        #endregion

        #endregion

    }
}
