namespace PriviZo.SDK.Utility
{
    /// <summary>
    /// 下载辅助对象：010 DownloadHtml 下载页面资源时创建它，下载本身由 valtaTia.Http 完成
    /// </summary>
    public class DownloadHelper
    {
    }
}
