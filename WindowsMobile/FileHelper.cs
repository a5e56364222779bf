/*
 * Copies files and folders between the computer and the phone by walking folders recursively and
 * passing each single file through one block loop that raises progress; it also totals or deletes
 * phone paths. Each public copy call goes through Run, which clears the cancel and stop flags,
 * runs ToDevice or FromDevice for each item, and raises CopyFinishEvent only on success. Both
 * directions hand their open streams to Pump, which closes the target and answers false on cancel,
 * after which the half-written file is deleted. The static totals and delete methods share no
 * state with a copying instance.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Stubs.Phone;

namespace WindowsMobile
{
    /// <summary>
    /// Copies files and folders between the computer and the phone, reporting each file's
    /// progress through CopyEvent. A folder is copied into the destination folder (created when
    /// missing), so its contents end up there. Setting CopyCancel stops a running copy; it then
    /// returns false with Manuallystop set.
    /// </summary>
    public class FileHelper
    {
        /// <summary>
        /// Bytes asked for per read; a progress report follows each block written, so a larger
        /// block gives fewer reports.
        /// </summary>
        private const int BlockSize = 64 * 1024;
        /// <summary>
        /// Written by CopyCancel, possibly from another thread while Pump loops; volatile makes
        /// each pass of the loop read the current value.
        /// </summary>
        private volatile bool cancel;
        private bool manuallystop;

        public event CopyHandler CopyEvent;
        public event CopyFinishHandler CopyFinishEvent;

        /// <summary>True when the last copy stopped because CopyCancel was set.</summary>
        public bool Manuallystop
        {
            get { return manuallystop; }
        }

        /// <summary>
        /// Write-only: a running copy notices it at its next block, and the next Run clears it
        /// again.
        /// </summary>
        public bool CopyCancel
        {
            set { cancel = value; }
        }

        /// <summary>Copies a computer file or folder to a phone path.</summary>
        public bool CopyToDevice(string localPath, string devicePath)
        {
            return Run(new List<CopyStruct> { new CopyStruct(localPath, devicePath) }, true);
        }

        /// <summary>Copies a phone file or folder to a computer path.</summary>
        public bool CopyFromDevice(string devicePath, string localPath)
        {
            return Run(new List<CopyStruct> { new CopyStruct(devicePath, localPath) }, false);
        }

        /// <summary>Copies each item to the phone; stops at the first failure.</summary>
        public bool CopyToDevice(List<CopyStruct> list)
        {
            return Run(list, true);
        }

        public bool CopyFromDevice(List<CopyStruct> list)
        {
            return Run(list, false);
        }

        private bool Run(List<CopyStruct> list, bool toDevice)
        {
            // Both flags are cleared at the start, so a cancel set before the call has no effect
            // and Manuallystop describes only this run.
            cancel = false;
            manuallystop = false;
            // A null list fails without raising CopyFinishEvent; an empty list succeeds and does
            // raise it.
            bool ok = list != null;
            if (ok)
            {
                foreach (CopyStruct item in list)
                {
                    ok = toDevice ? ToDevice(item.SourceFileName, item.DestFileName) : FromDevice(item.SourceFileName, item.DestFileName);
                    // Items after the first failure are not tried, and items already copied stay
                    // in place.
                    if (!ok)
                        break;
                }
            }
            // Follows the flag as it stands now, so a cancel arriving after the last block was
            // written can leave ok true with Manuallystop set.
            if (cancel)
                manuallystop = true;
            // The handler is copied first, so an unsubscription on another thread between the null
            // check and the call cannot lead to calling null.
            CopyFinishHandler handler = CopyFinishEvent;
            if (ok && handler != null)
                handler(this, new CopyFinishEventArgs());
            return ok;
        }

        private bool ToDevice(string local, string device)
        {
            if (Directory.Exists(local))
            {
                if (!DirectoryDevice.Exists(device) && !DirectoryDevice.Create(device))
                    return false;
                // Subfolders go first, then files, each under the unified phone folder with its
                // own name: "C:\a\b" copied to "\x" becomes "\x\b".
                foreach (string dir in Directory.GetDirectories(local))
                {
                    if (!ToDevice(dir, DirectoryDevice.UnifiedPath(device) + Path.GetFileName(dir)))
                        return false;
                }
                foreach (string file in Directory.GetFiles(local))
                {
                    if (!ToDevice(file, DirectoryDevice.UnifiedPath(device) + Path.GetFileName(file)))
                        return false;
                }
                return true;
            }
            // A phone path ending in "\" names a folder, which a single file cannot be written as.
            if (!File.Exists(local) || device.EndsWith("\\"))
                return false;
            string folder = DirectoryDevice.Parent(device);
            // For "\x\y\f.txt" the folder "\x\y\" and any missing folder above it are created
            // first.
            if (!DirectoryDevice.Exists(folder) && !DirectoryDevice.Create(folder))
                return false;
            using (Stream source = File.OpenRead(local))
            {
                Stream target = Phone.OpenWrite(device);
                if (target == null)
                    return false;
                // Pump has closed the phone stream by the time it returns, so the partly written
                // phone file can be deleted.
                if (!Pump(local, source, target))
                {
                    FileDevice.Delete(device);
                    return false;
                }
            }
            return true;
        }

        private bool FromDevice(string device, string local)
        {
            if (DirectoryDevice.Exists(device))
            {
                // CreateDirectory does nothing for an existing folder, so copying into one merges
                // with what is there.
                Directory.CreateDirectory(local);
                foreach (FileItem item in DirectoryDevice.GetDirectorysAndFiles(device))
                {
                    // Each item's name is joined to the local folder: the phone folder "\x\b\"
                    // inside "\x\" copied to "C:\a" lands in "C:\a\b".
                    if (!FromDevice(item.FileFullPath, Path.Combine(local, item.FileName)))
                        return false;
                }
                return true;
            }
            Stream source = Phone.OpenRead(device);
            if (source == null)
                return false;
            // GetFullPath lets a bare file name resolve to the current folder, so its parent
            // folder can be found and created when missing.
            string folder = Path.GetDirectoryName(Path.GetFullPath(local));
            if (!Directory.Exists(folder))
                Directory.CreateDirectory(folder);
            using (source)
            {
                // FileMode.Create truncates an existing local file, so an earlier copy is
                // replaced.
                if (!Pump(device, source, new FileStream(local, FileMode.Create, FileAccess.Write)))
                {
                    File.Delete(local);
                    return false;
                }
            }
            return true;
        }

        /// <summary>Copies block by block, reporting after each; closes the target.</summary>
        private bool Pump(string name, Stream source, Stream target)
        {
            using (target)
            {
                long total = source.Length, done = 0;
                byte[] block = new byte[BlockSize];
                // One report with zero done is raised before any read, so even an empty file
                // reports once.
                Report(name, total, done);
                int n;
                // For a 150 KB file read in full 64 KB blocks, reports come at 0, 65536, 131072
                // and 153600 bytes.
                while ((n = source.Read(block, 0, block.Length)) > 0)
                {
                    // The flag is checked after each read and before writing, so a cancel leaves
                    // the target holding only earlier whole blocks.
                    if (cancel)
                        return false;
                    target.Write(block, 0, n);
                    done += n;
                    Report(name, total, done);
                }
            }
            // A cancel set during the last write still counts as a failure here.
            return !cancel;
        }

        private void Report(string name, long total, long done)
        {
            CopyHandler handler = CopyEvent;
            if (handler != null)
                handler(this, new CopyEventArgs(name, total, done));
        }

        /// <summary>Totals of a phone folder (all depths), or of one file.</summary>
        public static FileStructItem GetPathInfo(string path)
        {
            // A missing path gives a result with only Path set and every total zero.
            FileStructItem info = new FileStructItem();
            info.Path = path;
            FileEntry entry = Phone.GetEntry(path);
            if (entry == null)
                return info;
            if (!entry.IsDirectory)
            {
                info.FilesCount = 1;
                info.FilesSize = entry.Size;
                return info;
            }
            // Add walks every depth and counts subfolders only, never the folder itself.
            Add(info, path);
            return info;
        }

        private static void Add(FileStructItem info, string folder)
        {
            foreach (FileItem item in DirectoryDevice.GetDirectorysAndFiles(folder))
            {
                if (item.IsFolder)
                {
                    info.FoldersCount++;
                    Add(info, item.FileFullPath);
                }
                else
                {
                    info.FilesCount++;
                    info.FilesSize += item.FileSize;
                }
            }
        }

        /// <summary>
        /// A null collection gives an empty list; otherwise one result per path, in the same order.
        /// </summary>
        public static List<FileStructItem> GetPathInfo(StringCollection paths)
        {
            List<FileStructItem> list = new List<FileStructItem>();
            if (paths != null)
            {
                foreach (string path in paths)
                    list.Add(GetPathInfo(path));
            }
            return list;
        }

        /// <summary>Deletes phone files and folders (with their contents); returns those deleted.</summary>
        public static List<string> Delete(List<string> paths)
        {
            List<string> deleted = new List<string>();
            foreach (string path in paths)
            {
                // A path that is neither folder nor file fails FileDevice.Delete and is left out
                // of the result.
                if (DirectoryDevice.Exists(path) ? DirectoryDevice.Delete(path) : FileDevice.Delete(path))
                    deleted.Add(path);
            }
            return deleted;
        }

        /// <summary>
        /// The paths are copied into a list so both overloads share one loop.
        /// </summary>
        public static List<string> Delete(StringCollection paths)
        {
            List<string> list = new List<string>();
            foreach (string path in paths)
                list.Add(path);
            return Delete(list);
        }
    }
}
