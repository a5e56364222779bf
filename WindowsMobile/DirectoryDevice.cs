using System.Collections.Generic;
using System.Text;
using Stubs.Phone;

namespace WindowsMobile
{
    /// <summary>Folders on the phone.</summary>
    public static class DirectoryDevice
    {
        /// <summary>
        /// A folder path in one form: "\" separators, none doubled, one at the start and one at
        /// the end. "My Documents/a" and "\\My Documents\a" give "\My Documents\a\"; case is kept.
        /// </summary>
        public static string UnifiedPath(string path)
        {
            StringBuilder sb = new StringBuilder("\\");
            foreach (string part in (path ?? string.Empty).Split(new char[] { '\\', '/' }, System.StringSplitOptions.RemoveEmptyEntries))
                sb.Append(part).Append('\\');
            return sb.ToString();
        }

        /// <summary>The folder that holds a path, as UnifiedPath gives it ("\\" for the root).</summary>
        internal static string Parent(string path)
        {
            string unified = UnifiedPath(path).TrimEnd('\\');
            return unified.Substring(0, unified.LastIndexOf('\\') + 1);
        }

        public static bool Exists(string path)
        {
            FileEntry entry = Phone.GetEntry(path);
            return entry != null && entry.IsDirectory;
        }

        /// <summary>Creates the folder and any missing folder above it.</summary>
        public static bool Create(string path)
        {
            string current = "\\";
            foreach (string part in UnifiedPath(path).Split(new char[] { '\\' }, System.StringSplitOptions.RemoveEmptyEntries))
            {
                current += part + "\\";
                if (!Exists(current) && !Phone.CreateDirectory(current))
                    return false;
            }
            return Exists(path);
        }

        /// <summary>Deletes the folder with everything in it.</summary>
        public static bool Delete(string path)
        {
            if (!Exists(path))
                return false;
            foreach (FileItem item in GetDirectorysAndFiles(path))
            {
                if (!(item.IsFolder ? Delete(item.FileFullPath) : Phone.DeleteFile(item.FileFullPath)))
                    return false;
            }
            return Phone.RemoveDirectory(path);
        }

        /// <summary>Gives the folder a new name in the same place.</summary>
        public static bool Rename(string path, string newName)
        {
            if (string.IsNullOrEmpty(newName) || newName.IndexOfAny(new char[] { '\\', '/' }) >= 0 || !Exists(path))
                return false;
            return Phone.MoveFile(path, Parent(path) + newName);
        }

        /// <summary>Moves the folder; dest is its new full path.</summary>
        public static bool Move(string source, string dest)
        {
            return Exists(source) && Phone.MoveFile(source, dest);
        }

        /// <summary>Copies the folder and everything in it to dest, its new full path.</summary>
        public static bool Copy(string source, string dest)
        {
            if (!Exists(source) || UnifiedPath(dest).ToLower().StartsWith(UnifiedPath(source).ToLower()))
                return false;
            if (!Exists(dest) && !Create(dest))
                return false;
            bool ok = true;
            foreach (FileItem item in GetDirectorysAndFiles(source))
            {
                string target = UnifiedPath(dest) + item.FileName;
                ok &= item.IsFolder ? Copy(item.FileFullPath, target) : Phone.CopyFile(item.FileFullPath, target, false);
            }
            return ok;
        }

        public static List<FileItem> GetDirectorys(string path)
        {
            return List(path, true, false);
        }

        public static List<FileItem> GetFiles(string path)
        {
            return List(path, false, true);
        }

        /// <summary>The folders, then the files, each by name.</summary>
        public static List<FileItem> GetDirectorysAndFiles(string path)
        {
            return List(path, true, true);
        }

        private static List<FileItem> List(string path, bool folders, bool files)
        {
            List<FileItem> dirs = new List<FileItem>();
            List<FileItem> rest = new List<FileItem>();
            foreach (FileEntry entry in Phone.FindFiles(path) ?? new FileEntry[0])
            {
                FileItem item = FileItem.FromEntry(path, entry);
                if (entry.IsDirectory && folders)
                {
                    FileEntry[] inside = Phone.FindFiles(item.FileFullPath) ?? new FileEntry[0];
                    item.SubFileOrDirectoryExist = inside.Length > 0;
                    item.SubDirectoryExist = System.Array.Exists(inside, e => e.IsDirectory);
                    dirs.Add(item);
                }
                else if (!entry.IsDirectory && files)
                {
                    rest.Add(item);
                }
            }
            dirs.AddRange(rest);
            return dirs;
        }
    }
}
