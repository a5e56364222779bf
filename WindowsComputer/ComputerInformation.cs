using System;
using System.Windows.Forms;

namespace WindowsComputer
{
    /// <summary>
    /// 电脑的信息
    /// </summary>
    public static class ComputerInformation
    {
        /// <summary>
        /// 电脑与手机的连接（ActiveSync）可用。Here the phone is the stand-in in stubs/, which is
        /// there when its setting (the environment variable PCSUITE_PHONE) names a phone folder.
        /// </summary>
        public static bool ActiveSyncCorrect
        {
            get { return !string.IsNullOrEmpty(Environment.GetEnvironmentVariable(Stubs.Phone.Phone.Setting)); }
        }

        /// <summary>
        /// 64 位操作系统
        /// </summary>
        public static bool IsWin64
        {
            get { return Environment.Is64BitOperatingSystem; }
        }

        /// <summary>
        /// 本程序的版本号（主程序的文件版本）
        /// </summary>
        public static string PCSuiteVersion
        {
            get { return FileComputer.GetAppVersion(Application.ExecutablePath); }
        }

        /// <summary>
        /// 本程序支持的版本：版本号的主、次两段，如 2.1
        /// </summary>
        public static string PCSuiteSupport
        {
            get
            {
                string[] parts = PCSuiteVersion.Split('.');
                return parts.Length < 2 ? PCSuiteVersion : parts[0] + "." + parts[1];
            }
        }
    }
}
