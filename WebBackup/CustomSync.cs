/*
 * Copies one user-chosen path from a connected device into a local "UserDefine" staging folder and
 * back again. Export downloads either a whole directory tree or a single file, then writes the
 * path description to PageFile.xml. Import, normally on an instance built by the constructor that
 * reads PageFile.xml, uploads the staged tree or file back to the same device path. Both
 * directions report through SyncProgress with one shared SyncProgressEventArgs: Step rises by one
 * per copied file, and Interrupt is checked after each raise, so a handler that sets it stops the
 * walk at every recursion level.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsMobile;
using MobileSyncGuide;
using System.Xml.Serialization;
using System.Text;

namespace WebBackup
{
    class CustomSync : SyncInterface
    {
        /// <summary>
        /// Local staging root. Trim('\\') strips backslashes at both ends of baseFolder, so
        /// "C:\Backup\" gives "C:\Backup\UserDefine".
        /// </summary>
        private string tmpFolder = string.Empty;
        private WindowsMobile.Device mobile;
        FileHelper fileHelper = new FileHelper();
        List<string> backupList;
        /// <summary>
        /// Device path and directory flag being backed up; this is what is written to and read from
        /// pageFile.
        /// </summary>
        private BackDataItem customItem;
        string pageFile = string.Empty;

        /// <summary>
        /// Starts a new backup of mobilePath and makes sure the staging folder exists before Export
        /// writes into it.
        /// </summary>
        public CustomSync(WindowsMobile.Device mobile, string baseFolder, string mobilePath, bool isDir)
        {
            this.tmpFolder = baseFolder.Trim('\\') + "\\UserDefine";
            this.pageFile = baseFolder.Trim('\\') + "\\PageFile.xml";
            this.mobile = mobile;
            this.customItem = new BackDataItem(mobilePath, isDir);
            if (!Directory.Exists(tmpFolder))
            {
                Directory.CreateDirectory(tmpFolder);
                return;
            }

        }
        /// <summary>
        /// Restores a saved backup description. If PageFile.xml is missing or deserializes to null,
        /// it falls back to an empty item with an empty PhonePath and IsDirectory true. Unlike the
        /// other constructor, it does not create the staging folder.
        /// </summary>
        public CustomSync(WindowsMobile.Device mobile, string baseFolder)
        {
            this.pageFile = baseFolder.Trim('\\') + "\\PageFile.xml";
            this.tmpFolder = baseFolder.Trim('\\') + "\\UserDefine";
            this.mobile = mobile;
            if (File.Exists(pageFile))
            {
                this.customItem = Common.Deserialize<BackDataItem>(pageFile);
            }
            if (this.customItem == null)
            {
                this.customItem = new BackDataItem();
            }
        }

        /// <summary>
        /// Serializable description of the backed-up device path, saved as PageFile.xml. Its fields
        /// can only be set through the constructor.
        /// </summary>
        [Serializable]
        public class BackDataItem
        {
            string phonePath = string.Empty;
            bool isDir = true;
            List<DataInfo> dataInfos = new List<DataInfo>();

            public BackDataItem()
            {
            }
            public BackDataItem(string ipath, bool isdir)
            {
                phonePath = ipath;
                isDir = isdir;
            }
            public string PhonePath
            {
                get { return phonePath; }
            }
            public bool IsDirectory
            {
                get { return isDir; }
            }
            public List<DataInfo> DataInfos
            {
                get { return dataInfos; }
            }
        }
        /// <summary>
        /// Serializable record of one entry, holding two paths, a directory flag, and Power and
        /// Owner strings. Every property is read/write.
        /// </summary>
        [Serializable]
        public class DataInfo
        {
            /// <summary>
            /// Leaves every field at its initializer: false and empty strings.
            /// </summary>
            public DataInfo() { }
            bool isDirectory = false;
            string path = string.Empty;
            string iPath = string.Empty;
            string power = string.Empty;
            string owner = string.Empty;

            /// <summary>
            /// Chains to the full constructor with empty Power and Owner.
            /// </summary>
            public DataInfo(string path, string ipath, bool isDir)
                : this(path, ipath, isDir, "", "")
            {
            }
            public DataInfo(string path, string ipath, bool isDir, string power, string owner)
            {
                this.path = path;
                this.iPath = ipath;
                this.isDirectory = isDir;
                this.power = power;
                this.owner = owner;
            }

            public bool IsDirectory
            {
                get { return isDirectory; }
                set { isDirectory = value; }
            }
            public string Path
            {
                get { return path; }
                set { path = value; }
            }
            public string IPath
            {
                get { return iPath; }
                set { iPath = value; }
            }
            public string Power
            {
                get { return power; }
                set { power = value; }
            }
            public string Owner
            {
                get { return owner; }
                set { owner = value; }
            }

        }
        public event EventHandler<SyncProgressEventArgs> SyncProgress;
        public event EventHandler<SyncCompletedEventArgs> SyncCompleted;
        /// <summary>
        /// Returns true without copying anything when there is no device or it is disconnected. It
        /// returns false only when a handler sets Interrupt. Because it returns before Serialize on
        /// interrupt, PageFile.xml is written only after a complete copy.
        /// </summary>
        public bool Export()
        {
            if (this.mobile != null && this.mobile.IsConnected)
            {
                // Export clears DataInfos on each run, so entries from an earlier run are not
                // carried into the saved file.
                this.customItem.DataInfos.Clear();

                // Opening event with Step 0 and Total 0, which gives a handler the chance to
                // cancel before any device access.
                SyncProgressEventArgs progress = new SyncProgressEventArgs(0, 0, string.Empty);
                progress.Text = Resource.GetInstance().GetString("WebBackup.CustomInfo");
                if (this.SyncProgress != null)
                {
                    this.SyncProgress(this, progress);
                }
                if (progress.Interrupt)
                {
                    return false;
                }

                FileStructItem fsi = FileHelper.GetPathInfo(this.customItem.PhonePath);
                // Total comes from the device-side file count, so Step/Total in DownLoadFolder
                // measures progress against the source tree.
                progress.Total = fsi.FilesCount;
                if (this.customItem.IsDirectory)
                {
                    this.DownLoadFolder(this.customItem.PhonePath, tmpFolder, progress);
                    if (progress.Interrupt)
                    {
                        return false;
                    }
                }
                else
                {
                    // Only the file name is kept. For example, a device file "\My Documents\a.txt"
                    // is staged as tmpFolder\a.txt. This single-file branch raises no further
                    // progress events.
                    string file = Path.Combine(tmpFolder, Path.GetFileName(this.customItem.PhonePath));
                    fileHelper.CopyFromDevice(this.customItem.PhonePath, file);
                }

                Common.Serialize<BackDataItem>(this.pageFile, this.customItem);
            }
            return true;
        }
        /// <summary>
        /// Mirrors Export with the same connection and interrupt rules, but nothing is serialized
        /// afterwards.
        /// </summary>
        public bool Import()
        {

            if (this.mobile != null && this.mobile.IsConnected)
            {
                SyncProgressEventArgs progress = new SyncProgressEventArgs(0, 0, string.Empty);
                string targetPath = string.Empty;
                targetPath = this.customItem.PhonePath;
                int count = 0;

                progress.Text = Resource.GetInstance().GetString("WebBackup.CustomInfo");
                if (this.SyncProgress != null)
                {
                    this.SyncProgress(this, progress);
                }
                if (progress.Interrupt)
                {
                    return false;
                }

                // Here Total is counted from the local staging tree, because that is what will be
                // uploaded.
                GetPcFolderTotalFileCount(tmpFolder, ref count);
                progress.Total = count;

                if (this.customItem.IsDirectory)
                {
                    // The target root is created if needed, because UpLoadFolder creates only the
                    // subfolders below it.
                    if (!DirectoryDevice.Exists(targetPath))
                    {
                        DirectoryDevice.Create(targetPath);
                    }
                    UpLoadFolder(targetPath, tmpFolder, progress);
                    if (progress.Interrupt)
                    {
                        return false;
                    }
                }
                else
                {
                    // Reads the staged copy under the same file name that Export used, and writes
                    // it back to the original device path.
                    string file = Path.Combine(tmpFolder, Path.GetFileName(this.customItem.PhonePath));
                    fileHelper.CopyToDevice(file, this.customItem.PhonePath);
                }
            }
            return true;
        }

        /// <summary>
        /// Depth-first: it creates and fills each subfolder first, then copies the files at this
        /// level. A null or empty listing simply skips that part.
        /// </summary>
        private void DownLoadFolder(string remote, string local, SyncProgressEventArgs args)
        {
            List<WindowsMobile.FileItem> dirs = DirectoryDevice.GetDirectorys(remote);
            if (dirs != null && dirs.Count > 0)
            {
                foreach (WindowsMobile.FileItem fi in dirs)
                {
                    if (!Directory.Exists(local + "\\" + fi.FileName))
                    {
                        Directory.CreateDirectory(local + "\\" + fi.FileName);
                    }
                    DownLoadFolder(fi.FileFullPath, local + "\\" + fi.FileName, args);
                    // Stops unwinding once any deeper call has seen an interrupt, so no more
                    // folders are visited.
                    if (args.Interrupt)
                    {
                        return;
                    }
                }
            }
            List<WindowsMobile.FileItem> files = DirectoryDevice.GetFiles(remote);
            {
                if (files != null && files.Count > 0)
                {
                    foreach (WindowsMobile.FileItem fi in files)
                    {
                        fileHelper.CopyFromDevice(fi.FileFullPath, local + "\\" + fi.FileName);

                        // Step is shared across every recursion level, so it counts files over the
                        // whole tree, not just this folder.
                        args.Step++;
                        args.Text = string.Format(Resource.GetInstance().GetString("WebBackup.DownLoadFile"), 
                                             fi, 
                                             args.Step, 
                                             args.Total);
                        if (this.SyncProgress != null)
                        {
                            this.SyncProgress(this, args);
                            if (args.Interrupt)
                            {
                                return;
                            }
                            // Lets the UI process pending messages between files, because copying
                            // runs on the calling thread. This happens only when a handler is
                            // attached.
                            Application.DoEvents();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reverse of DownLoadFolder: it walks local subfolders first, creating each missing device
        /// folder, then copies the files at this level to remote.
        /// </summary>
        private void UpLoadFolder(string remote, string local, SyncProgressEventArgs args)
        {
            string[] dirs = Directory.GetDirectories(local);
            if (dirs != null && dirs.Length > 0)
            {
                string currPath;
                foreach (string dir in dirs)
                {
                    // Builds the device subfolder path. For example, remote "\Data\" with local
                    // dir "...\Pics" gives "\Data\Pics".
                    currPath = remote.TrimEnd('\\') + "\\" + Path.GetFileName(dir);
                    if (!DirectoryDevice.Exists(currPath))
                    {
                        DirectoryDevice.Create(currPath);
                    }
                    UpLoadFolder(currPath, dir, args);
                    if (args.Interrupt)
                    {
                        return;
                    }
                }
            }
            string[] files = Directory.GetFiles(local);
            if (files != null && files.Length > 0)
            {
                foreach (string file in files)
                {
                    fileHelper.CopyToDevice(file, remote + "\\" + Path.GetFileName(file));
                    args.Step++;

                    args.Text = string.Format(Resource.GetInstance().GetString("WebBackup.UpLoadFile"),
                                              Path.GetFileName(file),
                                              args.Step,
                                              args.Total);
                    if (this.SyncProgress != null)
                    {
                        this.SyncProgress(this, args);
                        if (args.Interrupt)
                        {
                            // Break ends this folder's file loop; callers then return on the
                            // Interrupt check after their recursive call.
                            break;
                        }
                        Application.DoEvents();
                    }

                }
            }
        }

        /// <summary>
        /// Adds the file count of folder and all its subfolders to count. For example, 2 files plus
        /// a subfolder holding 3 gives 5.
        /// </summary>
        private void GetPcFolderTotalFileCount(string folder, ref int count)
        {
            count += Directory.GetFiles(folder).Length;
            foreach (string dir in Directory.GetDirectories(folder))
            {
                GetPcFolderTotalFileCount(dir, ref count);
            }

        }
    }
}
