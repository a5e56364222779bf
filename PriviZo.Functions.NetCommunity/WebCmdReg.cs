/*
 * Makes sure a URL-protocol handler is present. It writes the receiving program from the embedded
 * resources into the program folder when that file is missing. It then registers the protocol
 * under the current user's Software\Classes key, pointing to that program. The registry values are
 * rewritten only when the stored open command differs, and any failure is swallowed so startup
 * continues.
 */
using System;
using System.IO;
using Microsoft.Win32;
using PriviZo.SDK.Utility;

namespace PriviZo.Functions.NetCommunity
{
    /// <summary>
    /// 网站命令 91mobile:// 的注册。浏览器把 91mobile:// 地址交给程序目录中的 MobileSpaceUrlTaker.exe，
    /// 由它把命令写成临时目录 91Share 中的 .i/.w 文件，WebCmdHandler 再读取执行。
    /// </summary>
    public class WebCmdReg
    {
        private const string Protocol = "91mobile";
        private const string TakerName = "MobileSpaceUrlTaker.exe";

        /// <summary>
        /// 程序启动时调用：程序目录中没有命令接收程序时放出程序资源中的它（资源为空时不放）；91mobile 协议没有注册或没有指向它时
        /// 在当前用户下注册
        /// </summary>
        public void CheckWebCmdReg()
        {
            try
            {
                string taker = Folder.AppFolder + TakerName;
                byte[] data = Properties.Resources.MobileSpaceUrlTaker;
                // An existing file is kept as it is; the resource is written only when the file is
                // absent.
                if (!File.Exists(taker) && data != null && data.Length > 0)
                {
                    File.WriteAllBytes(taker, data);
                }

                // The shell replaces %1 with the whole clicked address, and the quotes keep paths
                // with spaces intact.
                string command = "\"" + taker + "\" \"%1\"";
                using (RegistryKey key = Registry.CurrentUser.CreateSubKey(@"Software\Classes\" + Protocol))
                using (RegistryKey open = key.CreateSubKey(@"shell\open\command"))
                {
                    // GetValue returns null when no command is set yet. Null never equals the
                    // command, so registration is triggered.
                    if (!command.Equals(open.GetValue(string.Empty) as string, StringComparison.OrdinalIgnoreCase))
                    {
                        key.SetValue(string.Empty, "URL:" + Protocol + " Protocol");
                        key.SetValue("URL Protocol", string.Empty);
                        open.SetValue(string.Empty, command);
                    }
                }
            }
            catch (Exception)
            {
                // 没有写入权限时不注册
            }
        }
    }
}
