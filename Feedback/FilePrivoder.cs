/*
 * Reads version strings of installed software from registry keys and from file version resources.
 * Each method returns empty text when its registry key or file is not found. GetiTunesVersion
 * builds its lookup on the path from GetiTunesFileName, while the other methods work on their own.
 */
using System;
using System.IO;
using System.Diagnostics;

namespace Feedback
{
    public static class FilePrivoder
    {
        public static string GetiTunesFileName()
        {
            Microsoft.Win32.RegistryKey rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"Software\Apple Inc.\Apple Mobile Device Support");

            // GetValue returns null when InstallDir is missing; empty text is returned then, as
            // when the key itself is absent.
            object installDir = rk == null ? null : rk.GetValue("InstallDir");
            if (installDir == null)
            {
                return String.Empty;
            }
            string iTunesDir = installDir.ToString();
            // The DLL path is relative, so Path.Combine places it beneath the install directory
            // read from the registry.
            return Path.Combine(iTunesDir, @"bin\iTunesMobileDevice.dll");
        }

        public static string GetiTunesVersion()
        {
            string fileName = GetiTunesFileName();
            // An empty file name from a failed registry lookup makes File.Exists false, so that
            // case also ends in empty text.
            if (File.Exists(fileName))
            {
                return FileVersionInfo.GetVersionInfo(fileName).ProductVersion;
            }
            return String.Empty;
           
        }

        public static string GetASyncVersion()
        {
            return String.Empty;

        }

        public static string GeNdIpInstallVersion()
        {
            Microsoft.Win32.RegistryKey rk = null;
            // The first key is tried before the second, and the first one found is used.
            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"Software\PriviZo Websoft Inc.\91 PC Suite");
            if (rk == null)
            {
                rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"Software\网龙公司\91手机助手");
            }

            if (rk != null)
            {
                // The version is the name of the first subkey under the key found, not a stored
                // value.
                return rk.GetSubKeyNames()[0];
            }
            return String.Empty;

        }
        public static string GetNdIpUpdateVersion()
        {
            string fileName = Path.Combine(Folder.AppFolder, "iPhone PC Suite.exe");
            if (File.Exists(fileName))
            {
                // This reads FileVersion, whereas the lookup above reads ProductVersion.
                return FileVersionInfo.GetVersionInfo(fileName).FileVersion;
            }
            return String.Empty;
        }
        public static string GetNdWMUpdateVersion()
        {
            // The path depends on the process's working directory, not on the application folder
            // used above.
            string startupPath = System.IO.Directory.GetCurrentDirectory();
            // Trim removes a trailing backslash before one is added, so a current directory of
            // C:\Apps\ yields C:\Apps\panda pc suite.exe.
            string fileName = startupPath.Trim('\\')+"\\panda pc suite.exe";
            if (File.Exists(fileName))
            {
                return FileVersionInfo.GetVersionInfo(fileName).FileVersion;
            }
            return String.Empty;
        }

    }
}
