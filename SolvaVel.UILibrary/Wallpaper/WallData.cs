namespace SolvaVel.UILibrary.Wallpaper
{
    /// <summary>
    /// 手机屏幕的尺寸：宽、高，系统类型 OS（0 Smartphone，1 Pocket PC），菜单栏和标题栏的高度
    /// </summary>
    public class WallData
    {
        public int Width;
        public int Height;
        public int OS;
        public int MenuY;
        public int ShellY;
    }
}
