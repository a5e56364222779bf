/*
 * Shows a captured image of the phone screen in an ndMobileShow viewer and lets the user capture
 * it again or save it as a PNG file. InitControls sizes the viewer to the screen dimensions the
 * device reports and takes the first capture. Refresh calls Snap again, which swaps in the new
 * image and disposes the previous one. The Save button is enabled only while the viewer holds an
 * image, and btnSave_Click relies on that to always have an image to write.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using selmevio.ndWin32;
using SolvaVel.UILibrary.Controls;
using WindowsMobile;

namespace SolvaVel.UILibrary.Screensnap
{
    /// <summary>
    /// 截屏：显示手机屏幕的截图（适合大小、手机效果、实际大小），刷新时重新截取；
    /// 另存为把截图以 PNG 保存到电脑上。
    /// </summary>
    public class Screensnap : GuiBaseForm
    {
        private ndMobileShow mobileShow;
        private ndPictureButton btnRefresh;
        private ndPictureButton btnSave;
        private ndPictureButton btn_exit;

        public Screensnap()
        {
            InitializeComponent();
            this.AddToControl(this.btn_exit);
        }

        private void InitializeComponent()
        {
            this.mobileShow = new ndMobileShow();
            this.btnRefresh = new ndPictureButton();
            this.btnSave = new ndPictureButton();
            this.btn_exit = new ndPictureButton();
            this.SuspendLayout();
            // 
            // mobileShow
            // 
            this.mobileShow.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.mobileShow.BackColor = Color.Transparent;
            this.mobileShow.Location = new Point(17, 88);
            this.mobileShow.Name = "mobileShow";
            this.mobileShow.Size = new Size(326, 404);
            this.mobileShow.TabIndex = 1;
            this.InitButton(this.btnRefresh, "btnRefresh", new Point(17, 60), new Size(73, 23));
            this.btnRefresh.Click += new EventHandler(this.btnRefresh_Click);
            this.InitButton(this.btnSave, "btnSave", new Point(95, 60), new Size(73, 23));
            this.btnSave.Click += new EventHandler(this.btnSave_Click);
            this.InitButton(this.btn_exit, "btn_exit", new Point(270, 504), new Size(73, 26));
            this.btn_exit.Click += delegate { this.Close(); };
            // 
            // Screensnap
            // 
            this.ClientSize = new Size(360, 544);
            this.Controls.Add(this.mobileShow);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btn_exit);
            this.Name = "Screensnap";
            this.ndGuiPositionData = "185,70,39,73";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void InitControls()
        {
            base.InitControls();
            // MobileSize is set only when both the width and the height are known; if either is
            // missing the viewer keeps whatever size it already had.
            if (DeviceInformation.Contains(DeviceInformation.CXScreen) && DeviceInformation.Contains(DeviceInformation.CYScreen))
            {
                mobileShow.MobileSize = new Size(DeviceInformation.CXScreen, DeviceInformation.CYScreen);
            }
            Snap();
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Main.Button.Screen");
            mobileShow.RbtnFitSizeText = MyResource.GetString("ScreenSnap.Mobileshow.FitSize");
            mobileShow.RbtnMobileText = MyResource.GetString("ScreenSnap.Mobileshow.PhoneResult");
            mobileShow.RbtnRealSizeText = MyResource.GetString("ScreenSnap.Mobileshow.RealSize");
            mobileShow.NoShowImage = MyResource.GetString("ScreenControl.Message.NoPhoto");
            this.btnRefresh.LabelText = MyResource.GetString("Common.Button.Refresh");
            this.btnSave.LabelText = MyResource.GetString("Common.Button.Save");
            this.btn_exit.LabelText = MyResource.GetString("Common.Button.Close");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetListSkin(true, btnRefresh, btnSave, btn_exit);
        }

        /// <summary>
        /// 截取手机屏幕；没有截到时显示“没有图片”，不能另存
        /// </summary>
        private void Snap()
        {
            // The previous image is kept in a local until the new one has been assigned, so the
            // viewer is never left pointing at a disposed image; it is disposed last, and only if
            // there was one.
            Image old = mobileShow.ImageShow;
            mobileShow.ImageShow = DeviceScreen.Capture();
            btnSave.Enabled = mobileShow.ImageShow != null;
            if (old != null)
            {
                old.Dispose();
            }
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            Snap();
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            using (SaveFileDialog dlg = new SaveFileDialog())
            {
                dlg.Filter = "PNG files(*.png)|*.png";
                // The suggested name is "Screen" followed by 14 digits for the local time, from
                // year down to second, then ".png", so two saves in the same second propose the
                // same name.
                dlg.FileName = "Screen" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".png";
                if (dlg.ShowDialog(this) == DialogResult.OK)
                {
                    // The PNG format is passed explicitly, so the file is PNG even if the user
                    // types a different extension.
                    mobileShow.ImageShow.Save(dlg.FileName, ImageFormat.Png);
                }
            }
        }
    }
}
