using System;
using System.Diagnostics;
using System.IO;
using Stubs.Phone;

namespace WindowsMobile
{
    /// <summary>Files on the phone.</summary>
    public static class FileDevice
    {
        public static bool Exists(string path)
        {
            FileEntry entry = Phone.GetEntry(path);
            return entry != null && !entry.IsDirectory;
        }

        public static bool Delete(string path)
        {
            return Exists(path) && Phone.DeleteFile(path);
        }

        /// <summary>Moves the file; dest is its new full path and must not exist.</summary>
        public static bool Move(string source, string dest)
        {
            return Exists(source) && Phone.MoveFile(source, dest);
        }

        /// <summary>Copies the file on the phone, replacing dest.</summary>
        public static bool Copy(string source, string dest)
        {
            return Phone.CopyFile(source, dest, false);
        }

        /// <summary>Gives the file a new name (name and extension, no folder) in the same folder.</summary>
        public static bool Rename(string path, string newFileName)
        {
            if (string.IsNullOrEmpty(newFileName) || newFileName.IndexOfAny(new char[] { '\\', '/' }) >= 0)
                return false;
            return Move(path, DirectoryDevice.Parent(path) + newFileName);
        }

        /// <summary>Opens the file on the phone: a program runs, a cab goes to the installer.</summary>
        public static bool Shell(string path)
        {
            return Exists(path) && Phone.CreateProcess(path, string.Empty);
        }

        /// <summary>The file version of a program on the phone; empty when it has none.</summary>
        public static string GetAppVersion(string path)
        {
            string local = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + Path.GetExtension(path));
            try
            {
                if (!new FileHelper().CopyFromDevice(path, local))
                    return string.Empty;
                return FileVersionInfo.GetVersionInfo(local).FileVersion ?? string.Empty;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                return string.Empty;
            }
            finally
            {
                if (File.Exists(local))
                    File.Delete(local);
            }
        }
    }
}
