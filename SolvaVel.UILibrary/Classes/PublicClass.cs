/*
 * Reads a program file's version string, returning an empty string both when the file is missing
 * and when it carries no file version.
 */
using System.Diagnostics;
using System.IO;

namespace SolvaVel.UILibrary.Classes
{
    public static class PublicClass
    {
        /// <summary>
        /// 程序文件的文件版本，文件不存在时为空
        /// </summary>
        public static string GetVersion(string exePath)
        {
            if (!File.Exists(exePath))
            {
                return string.Empty;
            }
            return FileVersionInfo.GetVersionInfo(exePath).FileVersion ?? string.Empty;
        }
    }
}
