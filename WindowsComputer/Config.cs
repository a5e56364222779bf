/*
 * Reads and writes program settings as keys in the Config section of Settings.ini in the program
 * folder, with no caching. Each getter reads the file and each setter writes it at once. Switch
 * settings are stored as "1" or "0" and read back through GetBool, which falls back to a
 * per-setting default for missing or unrecognised values. ActiveRun also mirrors its value into
 * the current user's Run key in the registry.
 */
using System;
using Microsoft.Win32;
using PriviZo.SDK.Utility;
using selmevio.ndWin32;

namespace WindowsComputer
{
    /// <summary>
    /// 程序设置，保存在程序目录 Settings.ini 的 [Config] 节（界面语言 Language 也由 Resource 从这里读取）。
    /// 每次读取都从文件取值，没有设置时取默认值；每次赋值立即写入文件。
    /// </summary>
    public static class Config
    {
        private const string Section = "Config";

        /// <summary>
        /// 设置文件
        /// </summary>
        private static string FileName
        {
            // The path is rebuilt from the program folder on each access.
            get { return Folder.AppFolder + "Settings.ini"; }
        }

        /// <summary>
        /// 界面语言（语言包名，如 zh-CN）；空表示跟随系统
        /// </summary>
        public static string Language
        {
            get { return IniClass.GetIniSectionKey(Section, "Language", FileName); }
            set { IniClass.SetIniSectionKey(Section, "Language", value, FileName); }
        }

        /// <summary>
        /// 当前使用的是 64 位的 System.Data.SQLite.dll
        /// </summary>
        public static bool UseSQLite64
        {
            get { return GetBool("UseSQLite64", false); }
            set { SetBool("UseSQLite64", value); }
        }

        /// <summary>
        /// 来电时显示来电窗口
        /// </summary>
        public static bool DisplayCall
        {
            get { return GetBool("DisplayCall", true); }
            set { SetBool("DisplayCall", value); }
        }

        /// <summary>
        /// 收到新短信时显示提示
        /// </summary>
        public static bool DisplayNewSMS
        {
            get { return GetBool("DisplayNewSMS", true); }
            set { SetBool("DisplayNewSMS", value); }
        }

        /// <summary>
        /// 开机时自动运行：同时写入或删除 HKCU\...\Run 的 "iPhone PC Suite" 值（升级程序写的也是它）
        /// </summary>
        public static bool ActiveRun
        {
            get { return GetBool("ActiveRun", false); }
            set
            {
                // The ini file is written before the registry is touched.
                SetBool("ActiveRun", value);
                // CreateSubKey opens the Run key with write access and creates it if it is absent.
                using (RegistryKey run = Registry.CurrentUser.CreateSubKey(@"Software\Microsoft\Windows\CurrentVersion\Run"))
                {
                    if (value)
                    {
                        // The command line is the program's executable in the program folder,
                        // followed by the /start argument.
                        run.SetValue("iPhone PC Suite", Folder.AppFolder + "iPhone PC Suite.exe /start");
                    }
                    else
                    {
                        // throwOnMissingValue is false, so turning the setting off when no value
                        // exists does not throw.
                        run.DeleteValue("iPhone PC Suite", false);
                    }
                }
            }
        }

        /// <summary>
        /// 安装程序前让用户选择安装方式
        /// </summary>
        public static bool DisplayInstallMode
        {
            get { return GetBool("DisplayInstallMode", true); }
            set { SetBool("DisplayInstallMode", value); }
        }

        /// <summary>
        /// 在手机上自动安装（不在手机上询问安装位置）
        /// </summary>
        public static bool AutoInstall
        {
            get { return GetBool("AutoInstall", true); }
            set { SetBool("AutoInstall", value); }
        }

        /// <summary>
        /// 读取开关设置：1/true 为开，0/false 为关，其它或没有设置时取默认值
        /// </summary>
        private static bool GetBool(string key, bool defaultValue)
        {
            string value = IniClass.GetIniSectionKey(Section, key, FileName);
            // "1" and "0" must match exactly, while the words match without case. So "TRUE" counts
            // as on, but " 1" with a space or "yes" falls back to the default.
            if (value == "1" || string.Equals(value, "true", StringComparison.OrdinalIgnoreCase))
            {
                return true;
            }
            if (value == "0" || string.Equals(value, "false", StringComparison.OrdinalIgnoreCase))
            {
                return false;
            }
            return defaultValue;
        }

        private static void SetBool(string key, bool value)
        {
            // The setter always writes the digit form, which GetBool checks first.
            IniClass.SetIniSectionKey(Section, key, value ? "1" : "0", FileName);
        }
    }
}
