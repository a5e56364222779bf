using System.IO;
using PriviZo.SDK.Utility;

namespace WindowsComputer
{
    /// <summary>
    /// 电脑上程序使用的目录。Every folder ends with "\", so callers append a name directly,
    /// e.g. ComputerFolder.Temp + "a.txt".
    /// </summary>
    public static class ComputerFolder
    {
        /// <summary>
        /// 程序主目录
        /// </summary>
        public static string PCSuitePath
        {
            get { return Folder.AppFolder; }
        }

        /// <summary>
        /// 程序临时目录（%TEMP%\Panda PC Suite\），不存在时创建；主窗口关闭时整个删除
        /// </summary>
        public static string Temp
        {
            get { return CheckFolder(Folder.TempFolder); }
        }

        /// <summary>
        /// 手机型号信息（按 IMEI）的保存目录，不存在时创建
        /// </summary>
        public static string Imei
        {
            get { return CheckFolder(Folder.DataFolder + "Imei\\"); }
        }

        private static string CheckFolder(string path)
        {
            Folder.CheckFolder(path);
            return path;
        }
    }
}
