/*
 * Provides the progress area and run control that backup forms share. Subclasses lay out the
 * controls with InitProgress, wrap their work in Run, and get a SyncManager from NewSyncManager
 * whose events fill the two bars. Run and the cancel button share two flags. isRunning blocks a
 * second start and decides what cancel does. isCancel is read by the main progress handler, which
 * turns it into a cancel request on the sync.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using MobileSyncGuide;
using PriviZo.Windows.Controls;
using selmevio.ndWin32;
using WindowsMobile;

namespace WebBackup
{
    /// <summary>
    /// 备份窗体（WebBackupForm 和 UILibrary 的 OneClickBackup）共同的部分：显示 SyncManager 进度的两行
    /// 标签和进度条，开始和取消按钮。运行时开始按钮不可用，取消按钮请求取消（同步随即取消，手机断开时
    /// 也取消）；不运行时取消按钮关闭窗体。
    /// </summary>
    public class SyncProgressForm : GuiBaseForm
    {
        protected Label lblSub = new Label();
        protected ndProgressBar pgbSub = new ndProgressBar();
        protected Label lblMain = new Label();
        protected ndProgressBar pgbMain = new ndProgressBar();
        protected ndButton btnStart = new ndButton();
        protected ndButton btnCancel = new ndButton();

        private bool isRunning;
        private bool isCancel;

        /// <summary>
        /// 标签和进度条从 top 起排下，开始和取消按钮在它们下方的右边
        /// </summary>
        protected void InitProgress(int top)
        {
            // Each label sits 22 pixels above its bar and each pair is 46 pixels below the last;
            // with top 222 the rows fall at 222, 244, 268 and 290 and the buttons at 330.
            Label[] labels = { lblSub, lblMain };
            ndProgressBar[] bars = { pgbSub, pgbMain };
            for (int i = 0; i < labels.Length; i++)
            {
                labels[i].BackColor = Color.Transparent;
                labels[i].AutoEllipsis = true;
                labels[i].Location = new Point(30, top + i * 46);
                labels[i].Size = new Size(500, 20);
                bars[i].BackColor = Color.Transparent;
                bars[i].Location = new Point(30, top + 22 + i * 46);
                bars[i].Size = new Size(500, 17);
                // Bars show whole percentages, matching the 0 to 100 values the progress handlers
                // compute.
                bars[i].Maximum = 100L;
            }
            this.InitButton(this.btnStart, "btnStart", new Point(374, top + 108), new Size(75, 23));
            this.AddToControl(this.btnStart);
            this.InitButton(this.btnCancel, "btnCancel", new Point(455, top + 108), new Size(75, 23));
            this.AddToControl(this.btnCancel);
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
        }

        /// <summary>
        /// 手机连着时运行 work，否则提示；运行完（窗体还在时）恢复两个按钮
        /// </summary>
        protected void Run(MethodInvoker work)
        {
            // A second call while work runs is ignored, so a double click on start cannot run two
            // syncs.
            if (isRunning)
            {
                return;
            }
            if (!Device.Instance.IsConnected)
            {
                ShowMessage("InterOp.NoConnected");
                return;
            }
            isRunning = true;
            isCancel = false;
            btnStart.Enabled = false;
            try
            {
                work();
            }
            finally
            {
                isRunning = false;
                // The form may be disposed by the time work returns, and the check keeps the
                // buttons from being touched then.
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
                // While running, cancel only raises a flag, and the sync stops at the next main
                // progress event; the button is disabled so the request is made once.
                btnCancel.Enabled = false;
                isCancel = true;
            }
            else
            {
                DialogResult = DialogResult.Cancel;
                Close();
            }
        }

        /// <summary>
        /// 同步 folder 的 SyncManager，进度显示在本窗体上
        /// </summary>
        protected SyncManager NewSyncManager(string folder)
        {
            SyncManager manager = new SyncManager(folder);
            manager.SyncSubProgress += delegate(object sender, SyncProgressEventArgs args)
            {
                // A zero total is divided by 1 so there is no division by zero; integer division
                // rounds down, so step 3 of 8 shows 37.
                pgbSub.Value = 100 * args.Step / (args.Total == 0 ? 1 : args.Total);
                lblSub.Text = args.Text;
                Application.DoEvents();
            };
            manager.SyncMainProgress += delegate(object sender, SyncProgressEventArgs args)
            {
                pgbMain.Value = 100 * args.Step / (args.Total == 0 ? 1 : args.Total);
                lblMain.Text = args.Text;
                Application.DoEvents();
                // Only the main progress handler sets Cancel, so a stop takes effect between main
                // steps, also when the phone is disconnected.
                if (isCancel || !Device.Instance.IsConnected)
                {
                    args.Cancel = true;
                }
            };
            return manager;
        }

        /// <summary>
        /// 提示语言包中 key 的文字，args 填入其中的 {0} 等
        /// </summary>
        protected static void ShowMessage(string key, params object[] args)
        {
            string text = Resource.GetInstance().GetString(key);
            // The text is formatted only when args are given, so a text with braces and no args is
            // shown as it is.
            MessageBox.Show(args.Length > 0 ? string.Format(text, args) : text, Resource.GetInstance().GetString("InterOp.ContactSyncGuide.Alert"),
                MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
    }
}
