/*
 * One row of a download list: a user control showing an icon, file name, status text and progress
 * bar. Its cancel button's click is re-raised as CancelButtonClick with this control as sender.
 * Owners push updates through UpdateProgress, which also stores the task state they can read back
 * through State.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using PriviZo.Windows.Controls;

namespace PriviZo.Functions.NetCommunity
{
    /// <summary>
    /// 下载列表中的一行：图标、文件名、进度条、状态文字和取消按钮。
    /// 点击取消按钮时以本控件为 sender 引发 CancelButtonClick（调用者用 Name 作为任务的键）。
    /// </summary>
    public class DownLoadProgressBar : UserControl
    {
        private PictureBox picIcon;
        private Label lblFileName;
        private Label lblMessage;
        private ndProgressBar progress;
        private ndButton btnCancel;
        /// <summary>
        /// Holds whatever int the last UpdateProgress call passed; until then it is Waitting.
        /// </summary>
        private int state = (int)DownloadStates.Waitting;

        /// <summary>
        /// 点击取消按钮
        /// </summary>
        public event EventHandler CancelButtonClick;

        public DownLoadProgressBar()
        {
            picIcon = new PictureBox();
            lblFileName = new Label();
            lblMessage = new Label();
            progress = new ndProgressBar();
            btnCancel = new ndButton();

            picIcon.Location = new Point(4, 8);
            picIcon.Size = new Size(32, 32);
            picIcon.BackColor = Color.Transparent;

            lblFileName.AutoEllipsis = true;
            lblFileName.Location = new Point(40, 2);
            lblFileName.Size = new Size(300, 16);
            lblFileName.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;

            progress.Location = new Point(40, 20);
            progress.Size = new Size(300, 12);
            progress.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            progress.Minimum = 0;
            progress.Maximum = 100;

            lblMessage.AutoEllipsis = true;
            lblMessage.Location = new Point(40, 34);
            lblMessage.Size = new Size(300, 16);
            lblMessage.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;

            btnCancel.Location = new Point(348, 14);
            btnCancel.Size = new Size(20, 20);
            btnCancel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            btnCancel.BackColor = Color.Transparent;
            // Re-raised with this control as sender, so one handler can tell rows apart; with no
            // subscriber the click does nothing.
            btnCancel.Click += delegate
            {
                if (CancelButtonClick != null)
                {
                    CancelButtonClick(this, EventArgs.Empty);
                }
            };

            this.BackColor = Color.White;
            this.Size = new Size(372, 52);
            this.Controls.Add(picIcon);
            this.Controls.Add(lblFileName);
            this.Controls.Add(progress);
            this.Controls.Add(lblMessage);
            this.Controls.Add(btnCancel);
        }

        /// <summary>
        /// 左侧的图标
        /// </summary>
        public Image Icon
        {
            get { return picIcon.BackgroundImage; }
            set { picIcon.BackgroundImage = value; }
        }

        /// <summary>
        /// 图标的布局
        /// </summary>
        public ImageLayout IconLayout
        {
            get { return picIcon.BackgroundImageLayout; }
            set { picIcon.BackgroundImageLayout = value; }
        }

        /// <summary>
        /// 取消按钮
        /// </summary>
        public ndButton CancelButton
        {
            get { return btnCancel; }
        }

        /// <summary>
        /// 任务状态（DownloadStates 的值）
        /// </summary>
        public int State
        {
            get { return state; }
        }

        /// <summary>
        /// 进度条的最大值（文件的总长度）
        /// </summary>
        public long Maximum
        {
            // The bar's current maximum; after any update it equals the max last passed to
            // UpdateProgress.
            get { return progress.Maximum; }
        }

        /// <summary>
        /// 下载过程中更新：文件名、总长度（未知时为 -1）、已完成字节和状态文字
        /// </summary>
        public void UpdateProgress(int state, string fileName, long total, long completed, string msg)
        {
            lblFileName.Text = fileName;
            lblMessage.Text = msg;
            // With a known total of 10000 and 2500 completed, the bar is at 25%. With an unknown
            // total (0 or less), the max becomes the completed count with a floor of 1: 0
            // completed gives max 1 and value 0, and 5000 completed gives a full bar.
            UpdateProgress(state, completed, total > 0 ? total : Math.Max(completed, 1));
        }

        /// <summary>
        /// 更新状态和进度
        /// </summary>
        public void UpdateProgress(int state, long value, long max)
        {
            this.state = state;
            // The maximum is set first, and the value is capped at it, so a completed count above
            // the total cannot exceed the bar's range.
            progress.Maximum = max;
            progress.Value = Math.Min(value, max);
        }
    }
}
