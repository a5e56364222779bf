/*
 * Turns a picture from the computer into the phone's Today background. InitControls reads the
 * phone's screen data once, sizes the preview to match and keeps the set button disabled until
 * LoadPicture has a picture; that button then hands the picture to SetWallpaper. SetWallpaper
 * stretches it with FitToScreen to the screen minus the title and menu bars, saves it as a
 * temporary JPEG, copies it to TodayPicture and reports the result. GetWallData, FitToScreen and
 * SetWallpaper are static and read the phone's data afresh, so they work without an instance of
 * this form.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using PriviZo.Windows.Controls;
using selmevio.ndWin32;
using SolvaVel.UILibrary.Controls;
using WindowsComputer;
using WindowsMobile;

namespace SolvaVel.UILibrary.Wallpaper
{
    /// <summary>
    /// 墙纸：选一张电脑上的图片，按手机屏幕预览，设为手机今日屏幕的背景图。
    /// 今日屏幕的背景图是 \Windows\tdywater.001（手机主题 _setup.xml 的 Today Source 所指的文件）；
    /// 图片先缩放到屏幕去掉标题栏和菜单栏后的大小（WallData）。
    /// </summary>
    public class Wallpaper : GuiBaseForm
    {
        /// <summary>
        /// 手机今日屏幕的背景图
        /// </summary>
        public const string TodayPicture = "\\Windows\\tdywater.001";

        private IContainer components = null;
        private ndMobileShow mobileShow;
        private Label lblBrowse;
        private TextBox txtPicture;
        private ndButton btnBrowse;
        private ndButton btnSetWallpaper;
        private ndButton btn_exit;

        /// <summary>
        /// InitControls replaces this; until then it is a WallData with every field 0.
        /// </summary>
        private WallData wd = new WallData();
        /// <summary>
        /// The loaded picture belongs to this form: LoadPicture disposes the picture it replaces,
        /// and Dispose releases the last one.
        /// </summary>
        private Image picture;

        public Wallpaper()
        {
            InitializeComponent();
        }

        #region 界面

        private void InitializeComponent()
        {
            this.components = new Container();
            this.mobileShow = new ndMobileShow();
            this.lblBrowse = new Label();
            this.txtPicture = new TextBox();
            this.btnBrowse = new ndButton();
            this.btnSetWallpaper = new ndButton();
            this.btn_exit = new ndButton();
            this.SuspendLayout();

            this.mobileShow.Location = new Point(30, 50);
            this.mobileShow.Size = new Size(300, 360);
            this.mobileShow.Name = "mobileShow";
            this.lblBrowse.Location = new Point(30, 422);
            this.lblBrowse.Size = new Size(60, 20);
            this.lblBrowse.BackColor = Color.Transparent;
            this.txtPicture.Location = new Point(90, 420);
            this.txtPicture.Size = new Size(200, 21);
            this.txtPicture.ReadOnly = true;
            this.txtPicture.Name = "txtPicture";
            this.InitButton(this.btnBrowse, "btnBrowse", new Point(296, 419), new Size(34, 23));
            this.btnBrowse.Click += new EventHandler(this.btnBrowse_Click);
            this.InitButton(this.btnSetWallpaper, "btnSetWallpaper", new Point(150, 460), new Size(100, 23));
            this.btnSetWallpaper.Click += new EventHandler(this.btnSetWallpaper_Click);
            this.InitButton(this.btn_exit, "btn_exit", new Point(256, 460), new Size(75, 23));
            this.btn_exit.Click += delegate { this.Close(); };

            this.ClientSize = new Size(360, 500);
            this.Controls.AddRange(new Control[] { mobileShow, lblBrowse, txtPicture, btnBrowse, btnSetWallpaper, btn_exit });
            this.MaximizeBox = false;
            this.Name = "Wallpaper";
            this.ndGuiPositionData = "180,60,20,55";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void InitControls()
        {
            base.InitControls();
            wd = GetWallData();
            // For example, a 240×320 screen with 26-pixel title and menu bars gives a 240×268
            // preview, the same size FitToScreen produces.
            mobileShow.MobileSize = new Size(wd.Width, wd.Height - wd.ShellY - wd.MenuY);
            // The button stays disabled until LoadPicture succeeds.
            btnSetWallpaper.Enabled = false;
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Main.Button.WallPaper");
            lblBrowse.Text = MyResource.GetString("Wallpaper.Label.Browse");
            btnBrowse.ndText = "...";
            btnSetWallpaper.ndText = MyResource.GetString("Wallpaper.Button.SetWallpaper");
            btn_exit.ndText = MyResource.GetString("Common.Button.Exit");
            mobileShow.RbtnFitSizeText = MyResource.GetString("ScreenSnap.Mobileshow.FitSize");
            mobileShow.RbtnMobileText = MyResource.GetString("ScreenSnap.Mobileshow.PhoneResult");
            mobileShow.RbtnRealSizeText = MyResource.GetString("ScreenSnap.Mobileshow.RealSize");
            mobileShow.NoShowImage = MyResource.GetString("ScreenControl.Message.NoPhoto");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin(btnBrowse, btnSetWallpaper, btn_exit);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
                if (picture != null)
                {
                    picture.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #region 按钮

        private void btnBrowse_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog dialog = new OpenFileDialog())
            {
                // The resource text is a format string that receives the extension list. The part
                // after the bar is the filter itself, limiting the dialog to the five extensions.
                dialog.Filter = string.Format(MyResource.GetString("Common.Type.SupportFileType"), "(*.jpg;*.jpeg;*.bmp;*.gif;*.png)|*.jpg;*.jpeg;*.bmp;*.gif;*.png");
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    LoadPicture(dialog.FileName);
                }
            }
        }

        private void btnSetWallpaper_Click(object sender, EventArgs e)
        {
            // The null check skips a click that arrives while no picture is loaded.
            if (picture != null)
            {
                SetWallpaper(this, picture);
            }
        }

        #endregion

        /// <summary>
        /// 读入电脑上的图片并预览；读不出时提示
        /// </summary>
        private void LoadPicture(string file)
        {
            Image image;
            try
            {
                // Image.FromFile keeps the file locked while its image exists. Copying into a new
                // Bitmap and disposing the original releases the file.
                using (Image img = Image.FromFile(file))
                {
                    image = new Bitmap(img);
                }
            }
            catch (Exception)
            {
                // On a read failure the current picture, preview and path stay as they were.
                MessageBox.Show(this, MyResource.GetString("FileManage.Message.OpenFail"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            // The previous picture is disposed only after the new one has loaded, and the new one
            // then takes its place in the preview.
            if (picture != null)
            {
                picture.Dispose();
            }
            picture = image;
            txtPicture.Text = file;
            mobileShow.ImageShow = picture;
            btnSetWallpaper.Enabled = true;
        }

        /// <summary>
        /// 手机屏幕的尺寸、系统类型和菜单栏、标题栏的高度；手机没给时用默认值（240×320，OS 2）
        /// </summary>
        public static WallData GetWallData()
        {
            WallData data = new WallData();
            // Both dimensions must be reported; if either is missing, the default size is used for
            // both.
            if (DeviceInformation.Contains(DeviceInformation.CXScreen) && DeviceInformation.Contains(DeviceInformation.CYScreen))
            {
                data.Width = DeviceInformation.CXScreen;
                data.Height = DeviceInformation.CYScreen;
            }
            else
            {
                data.Width = 240;
                data.Height = 320;
            }
            // Bar heights are read only when the system type is reported. Otherwise they stay 0,
            // and the whole screen height is used.
            if (DeviceInformation.Contains(DeviceInformation.Param))
            {
                data.OS = DeviceInformation.Param;
                if (DeviceInformation.Contains(DeviceInformation.CYMenu))
                {
                    data.MenuY = DeviceInformation.CYMenu;
                }
                if (DeviceInformation.Contains(DeviceInformation.CYShell))
                {
                    data.ShellY = DeviceInformation.CYShell;
                }
            }
            else
            {
                data.OS = 2;
            }
            return data;
        }

        /// <summary>
        /// 把图片缩放到今日屏幕的大小（屏幕宽 × 屏幕高减去标题栏和菜单栏）
        /// </summary>
        public static Bitmap FitToScreen(Image image, WallData data)
        {
            // The image is stretched to fill the target, so its aspect ratio is not kept. A height
            // of zero or less after subtracting the bars makes the Bitmap constructor throw
            // ArgumentException.
            Bitmap bitmap = new Bitmap(data.Width, data.Height - data.ShellY - data.MenuY);
            using (Graphics g = Graphics.FromImage(bitmap))
            {
                g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
                g.DrawImage(image, new Rectangle(0, 0, bitmap.Width, bitmap.Height));
            }
            return bitmap;
        }

        /// <summary>
        /// 把图片设为手机的墙纸：缩放到今日屏幕的大小，存成 JPEG 复制到手机的 TodayPicture，并提示结果。
        /// 没有连接手机时只提示。设好时返回 true。
        /// </summary>
        public static bool SetWallpaper(IWin32Window owner, Image image)
        {
            // Nothing is written unless a device is connected and Agent.IsCorrect holds.
            if (!Device.Instance.IsConnected || !Agent.IsCorrect)
            {
                MessageBox.Show(owner, MyResource.GetString("Main.DisConnect"), MyResource.GetString("Message.Title.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                return false;
            }
            // Temp is joined to the file name without a separator, so it must already end in one.
            string local = ComputerFolder.Temp + "tdywater.jpg";
            bool result;
            // The bitmap and stream are both disposed before CopyToDevice is called, so the JPEG
            // is complete and closed by then.
            using (Bitmap bitmap = FitToScreen(image, GetWallData()))
            using (FileStream stream = File.Create(local))
            {
                bitmap.Save(stream, ImageFormat.Jpeg);
            }
            result = new FileHelper().CopyToDevice(local, TodayPicture);
            // The temporary file is deleted whether the copy succeeded or not.
            File.Delete(local);
            if (result)
            {
                MessageBox.Show(owner, MyResource.GetString("Wallpaper.Message.Success"), MyResource.GetString("Sucessed"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            else
            {
                MessageBox.Show(owner, MyResource.GetString("Wallpaper.Message.Fail"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            return result;
        }
    }
}
