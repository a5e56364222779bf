/*
 * Installs and uninstalls apps on the phone. A local package path is first turned into an
 * AppFileItem, which goes to InstallForm, and the bool that AutoShow returns is the result.
 * Uninstalling goes through AppDevice one name at a time.
 */
using System.Collections.Generic;
using System.IO;
using WindowsMobile;

namespace WindowsCommon
{
    /// <summary>
    /// 给手机安装程序（.cab 安装，.zip/.rar 解压到手机）和卸载程序
    /// </summary>
    public static class AppInstall
    {
        /// <summary>
        /// 安装电脑上的一个安装包
        /// </summary>
        /// <param name="file">.cab、.zip 或 .rar 文件</param>
        /// <param name="block">是否等安装窗口关闭</param>
        public static bool Install(string file, bool block)
        {
            // FileName keeps the extension, Name drops it, and Ext keeps the dot and is
            // lower-cased. For example, "C:\a\Game.CAB" gives FileName "Game.CAB", Name "Game" and
            // Ext ".cab".
            AppFileItem item = new AppFileItem();
            item.FilePath = file;
            item.FileName = Path.GetFileName(file);
            item.Name = Path.GetFileNameWithoutExtension(file);
            item.Ext = Path.GetExtension(file).ToLower();
            return Install(item, block);
        }

        /// <summary>
        /// 安装一个安装包（URL 有效时先下载）
        /// </summary>
        /// <returns>显示了安装窗口时返回 true；阻塞时安装被取消返回 false</returns>
        public static bool Install(AppFileItem item, bool block)
        {
            InstallForm form = new InstallForm(item);
            return form.AutoShow(block);
        }

        /// <summary>
        /// 卸载手机上的程序
        /// </summary>
        /// <param name="appName">程序在手机上的名称</param>
        public static bool UnInstall(string appName)
        {
            return AppDevice.UnInstall(appName);
        }

        /// <summary>
        /// 卸载多个程序，返回卸载了的程序名称
        /// </summary>
        public static List<string> UnInstall(List<string> appNames)
        {
            // Names are tried in input order, and a failed uninstall does not stop the loop. Only
            // names whose uninstall returned true are collected, and an empty input gives an empty
            // list.
            List<string> list = new List<string>();
            foreach (string name in appNames)
            {
                if (UnInstall(name))
                {
                    list.Add(name);
                }
            }
            return list;
        }
    }
}
