using System;
using System.Text;
using PriviZo.SDK.Utility;
using selmevio.ndWin32;

namespace PriviZo.SDK.NetServices
{
    /// <summary>
    /// 网络服务的地址设置和网站命令的解析
    /// </summary>
    public static class NetUtility
    {
        /// <summary>
        /// 程序设置 Settings.ini 中网络服务地址所在的节
        /// </summary>
        private const string Section = "NetServices";

        /// <summary>
        /// 百度音乐搜索的地址，网站命令中的歌曲地址模板接在它后面
        /// </summary>
        public static string BDUrl
        {
            get { return "http://mp3.baidu.com/"; }
        }

        /// <summary>
        /// 读取网络服务的设置：程序目录 Settings.ini 的 [NetServices] 节中的 BaseUrl（网站地址，以 / 结尾）、
        /// FtpServer（主机[:端口]）、FtpName、FtpPws；没有设置时返回空字符串。
        /// </summary>
        public static string GetQueryValue(string key)
        {
            return IniClass.GetIniSectionKey(Section, key, Folder.AppFolder + "Settings.ini");
        }

        /// <summary>
        /// 取查询串中 key 的值（不区分大小写，不做 URL 解码）：key= 须在开头或跟在 &amp; 或 ? 之后，
        /// 值到下一个 &amp; 为止；没有时返回空字符串。例如 at=05&amp;src=a.jpg 中 src 的值是 a.jpg。
        /// </summary>
        public static string GetQueryValue(string url, string key)
        {
            if (string.IsNullOrEmpty(url) || string.IsNullOrEmpty(key))
            {
                return string.Empty;
            }
            string name = key + "=";
            int index = 0;
            while ((index = url.IndexOf(name, index, StringComparison.OrdinalIgnoreCase)) >= 0)
            {
                if (index == 0 || url[index - 1] == '&' || url[index - 1] == '?')
                {
                    int start = index + name.Length;
                    int end = url.IndexOf('&', start);
                    return end < 0 ? url.Substring(start) : url.Substring(start, end - start);
                }
                index += name.Length;
            }
            return string.Empty;
        }

        /// <summary>
        /// 解开网站 91mobile:// 命令中的编码：先把 ! @ $ 换回 + / =，再把后一半移回前面，最后按 Base64
        /// 解出 UTF-8 文本（与 91mobile: 推广地址的编码相同）。不是这种编码时返回空字符串。
        /// </summary>
        public static string FromWebUrlString2(string text)
        {
            if (string.IsNullOrEmpty(text))
            {
                return string.Empty;
            }
            text = text.Trim().Replace("!", "+").Replace("@", "/").Replace("$", "=");
            if (text.Length > 2)
            {
                int half = text.Length / 2;
                text = text.Substring(half) + text.Substring(0, half);
            }
            try
            {
                return Encoding.UTF8.GetString(Convert.FromBase64String(text));
            }
            catch (FormatException)
            {
                return string.Empty;
            }
        }
    }
}
