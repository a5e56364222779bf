using System;
using System.IO;

namespace PriviZo.SDK.Utility
{
    /// <summary>
    /// 程序使用的目录。Every folder ends with "\", so callers append a file name directly,
    /// e.g. Folder.AppFolder + "Settings.ini".
    /// </summary>
    public static class Folder
    {
        /// <summary>
        /// 程序主目录
        /// </summary>
        public static string AppFolder
        {
            get { return AppDomain.CurrentDomain.BaseDirectory.TrimEnd('\\', '/') + "\\"; }
        }

        /// <summary>
        /// 系统临时目录下的程序临时目录
        /// </summary>
        public static string TempFolder
        {
            get { return Path.GetTempPath().TrimEnd('\\', '/') + "\\Panda PC Suite\\"; }
        }

        /// <summary>
        /// 数据目录
        /// </summary>
        public static string DataFolder
        {
            get { return AppFolder + "Data\\"; }
        }

        /// <summary>
        /// 插件目录
        /// </summary>
        public static string DllsFolder
        {
            get { return AppFolder + "Dlls\\"; }
        }

        /// <summary>
        /// 检查和创建程序的临时目录和数据目录
        /// </summary>
        public static void CheckFolder()
        {
            CheckFolder(TempFolder);
            CheckFolder(DataFolder);
        }

        /// <summary>
        /// 目录不存在时创建它
        /// </summary>
        public static void CheckFolder(string path)
        {
            if (!Directory.Exists(path))
            {
                Directory.CreateDirectory(path);
            }
        }
    }
}
