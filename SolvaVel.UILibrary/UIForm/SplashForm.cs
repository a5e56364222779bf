/*
 * Borderless, top-most window centred on screen and kept out of the taskbar, showing only the
 * localized program title.
 */
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 启动画面：程序加载时显示在屏幕中间
    /// </summary>
    public class SplashForm : Form
    {
        public SplashForm()
        {
            this.FormBorderStyle = FormBorderStyle.None;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ShowInTaskbar = false;
            this.TopMost = true;
            this.Size = new Size(360, 120);
            this.BackColor = Color.FromArgb(212, 221, 229);
            Label title = new Label();
            title.Dock = DockStyle.Fill;
            title.TextAlign = ContentAlignment.MiddleCenter;
            // The title uses the form's default font family at 14 points bold. The label fills the
            // whole 360×120 window, so the text stays centred.
            title.Font = new Font(this.Font.FontFamily, 14F, FontStyle.Bold);
            title.Text = Resource.GetInstance().GetString("Main.Label.91PCSuite");
            this.Controls.Add(title);
        }
    }
}
