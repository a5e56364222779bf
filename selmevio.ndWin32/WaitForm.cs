/*
 * A small topmost status window for long work on the UI thread. The caller shows it and updates
 * the text or progress between steps. Each update pumps pending messages so the window can
 * repaint. It builds its two controls in code and starts in marquee mode.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace selmevio.ndWin32
{
    /// <summary>
    /// 等待窗体：居中置顶显示一行提示和进度条。AutoProgress 为 true 时进度条自己滚动，
    /// 为 false 时由 ProgressMaxValue 和 ProgressValue 设置进度。
    /// </summary>
    public class WaitForm : Form
    {
        private Label lblText;
        private ProgressBar prgWait;
        private bool m_AutoProgress = true;

        public WaitForm()
        {
            lblText = new Label();
            prgWait = new ProgressBar();
            this.SuspendLayout();
            lblText.Location = new Point(12, 12);
            lblText.Size = new Size(296, 36);
            lblText.TextAlign = ContentAlignment.MiddleLeft;
            prgWait.Location = new Point(12, 54);
            prgWait.Size = new Size(296, 14);
            // Marquee matches the initial true value of m_AutoProgress.
            prgWait.Style = ProgressBarStyle.Marquee;
            this.ClientSize = new Size(320, 80);
            this.Controls.Add(lblText);
            this.Controls.Add(prgWait);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            // Without a control box the title bar has no close button, so the caller must close or
            // hide the form.
            this.ControlBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.TopMost = true;
            this.ResumeLayout(false);
        }

        /// <summary>
        /// 进度条是否自动滚动
        /// </summary>
        public bool AutoProgress
        {
            get { return m_AutoProgress; }
            set
            {
                m_AutoProgress = value;
                // A marquee bar ignores Value, so switch AutoProgress to false before setting
                // progress.
                prgWait.Style = value ? ProgressBarStyle.Marquee : ProgressBarStyle.Continuous;
            }
        }

        /// <summary>
        /// 进度最大值
        /// </summary>
        public int ProgressMaxValue
        {
            get { return prgWait.Maximum; }
            // A negative maximum becomes 0.
            set { prgWait.Maximum = Math.Max(value, 0); }
        }

        /// <summary>
        /// 当前进度，超出范围时取最近的边界
        /// </summary>
        public int ProgressValue
        {
            get { return prgWait.Value; }
            set
            {
                // The value is clamped to Minimum..Maximum. With Maximum 100, setting 150 gives
                // 100 and -5 gives 0, since Minimum keeps its default of 0. ProgressBar throws for
                // out-of-range values, which the clamp prevents.
                prgWait.Value = Math.Min(Math.Max(value, prgWait.Minimum), prgWait.Maximum);
                // DoEvents lets the bar repaint and input be handled while the caller keeps the UI
                // thread busy; other event handlers may run in between.
                Application.DoEvents();
            }
        }

        /// <summary>
        /// 显示窗体（未显示时）并换上提示文字，随即刷新
        /// </summary>
        public void ShowAndSetText(string text)
        {
            lblText.Text = text;
            if (!this.Visible)
            {
                // Show is modeless, so it returns at once. Refresh paints the new text right away
                // rather than at the next idle paint.
                this.Show();
            }
            this.Refresh();
            Application.DoEvents();
        }
    }
}
