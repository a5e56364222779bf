using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;

namespace SolvaVel.UILibrary.Wallpaper
{
    /// <summary>
    /// 墙纸插件的入口：网站的"设为墙纸"命令（009 WebCmdHandler）按名称装载它，把下载的图片设为手机的墙纸，
    /// 做法与墙纸窗体相同（Wallpaper.SetWallpaper）。
    /// </summary>
    public class Wallpaper_Entry
    {
        /// <param name="resource">程序的界面文字；与墙纸窗体读的 Resource.GetInstance() 是同一个</param>
        public Wallpaper_Entry(Resource resource)
        {
        }

        /// <summary>
        /// 把图片设为手机的墙纸并提示结果；owner 是提示框的父窗口，可为 null
        /// </summary>
        public bool setWallpaper(IWin32Window owner, Image image)
        {
            return Wallpaper.SetWallpaper(owner, image);
        }
    }
}
