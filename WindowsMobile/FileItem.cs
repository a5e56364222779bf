using System;
using Stubs.Phone;

namespace WindowsMobile
{
    /// <summary>
    /// A file or folder on the phone. A folder's FileFullPath ends with "\"; Key is the
    /// lower-cased full path, by which lists and trees find their rows, and two items with the
    /// same Key are equal.
    /// </summary>
    public class FileItem
    {
        private string fileName = string.Empty;
        private string fileFullPath = string.Empty;

        public string FileName
        {
            get { return fileName; }
            set { fileName = value ?? string.Empty; }
        }

        public string FileFullPath
        {
            get { return fileFullPath; }
            set { fileFullPath = value ?? string.Empty; }
        }

        public bool IsFolder { get; set; }

        public long FileSize { get; set; }

        /// <summary>The phone's attribute bits (read-only 1, hidden 2, folder 0x10, storage card 0x100).</summary>
        public int FileAttributes { get; set; }

        public DateTime CreationTime { get; set; }

        public DateTime LastWriteTime { get; set; }

        public DateTime LastAccessTime { get; set; }

        /// <summary>A folder that holds at least one folder.</summary>
        public bool SubDirectoryExist { get; set; }

        /// <summary>A folder that holds anything.</summary>
        public bool SubFileOrDirectoryExist { get; set; }

        public string Key
        {
            get { return GetKey(fileFullPath, IsFolder); }
        }

        /// <summary>The Key of a path: "\My Documents\" for a folder, "\my documents\a.txt" for a file.</summary>
        public static string GetKey(string path, bool isFolder)
        {
            string unified = DirectoryDevice.UnifiedPath(path).ToLower();
            return isFolder ? unified : unified.TrimEnd('\\');
        }

        public override bool Equals(object obj)
        {
            FileItem other = obj as FileItem;
            return other != null && other.Key == this.Key;
        }

        public override int GetHashCode()
        {
            return Key.GetHashCode();
        }

        internal static FileItem FromEntry(string folder, FileEntry entry)
        {
            FileItem item = new FileItem();
            item.FileName = entry.Name;
            item.IsFolder = entry.IsDirectory;
            item.FileFullPath = DirectoryDevice.UnifiedPath(folder) + entry.Name + (entry.IsDirectory ? "\\" : string.Empty);
            item.FileSize = entry.Size;
            item.FileAttributes = entry.Attributes;
            item.CreationTime = entry.CreationTime;
            item.LastWriteTime = entry.LastWriteTime;
            item.LastAccessTime = entry.LastAccessTime;
            return item;
        }
    }

    /// <summary>Totals of a folder (or one file) on the phone.</summary>
    public class FileStructItem
    {
        private string path = string.Empty;

        /// <summary>The path as it was asked for.</summary>
        public string Path
        {
            get { return path; }
            set { path = value ?? string.Empty; }
        }

        /// <summary>Bytes of all files inside.</summary>
        public long FilesSize { get; set; }

        public int FilesCount { get; set; }

        /// <summary>Folders inside, at any depth, not counting itself.</summary>
        public int FoldersCount { get; set; }
    }

    /// <summary>One copy: a file or folder and where it goes.</summary>
    public class CopyStruct
    {
        public CopyStruct()
        {
            SourceFileName = string.Empty;
            DestFileName = string.Empty;
        }

        public CopyStruct(string source, string dest)
        {
            SourceFileName = source;
            DestFileName = dest;
        }

        public string SourceFileName { get; set; }

        public string DestFileName { get; set; }
    }

    /// <summary>Progress of the file being copied.</summary>
    public class CopyEventArgs : EventArgs
    {
        public CopyEventArgs(string source, long totalSize, long useSize)
        {
            CopySourceFileName = source;
            TotalSize = totalSize;
            UseSize = useSize;
        }

        public string CopySourceFileName { get; private set; }

        /// <summary>Size of the file.</summary>
        public long TotalSize { get; private set; }

        /// <summary>Bytes copied so far.</summary>
        public long UseSize { get; private set; }
    }

    /// <summary>A copy finished without error or cancel.</summary>
    public class CopyFinishEventArgs : EventArgs
    {
    }

    public delegate void CopyHandler(object sender, CopyEventArgs e);

    public delegate void CopyFinishHandler(object sender, CopyFinishEventArgs e);

    /// <summary>A list of phone paths.</summary>
    public class StringCollection : System.Collections.Specialized.StringCollection
    {
    }
}
