/*
 * Copies e-reader books and their reading history between a connected device and a folder on the
 * PC. Export reads the history entries from PandaReader and turns them into a DataTable whose
 * paths are relative to the device book folder. It then mirrors that folder tree into
 * tmpFolder\Books and serializes the table there as history.dat. Import reverses this: it
 * deserializes history.dat, rebuilds entries with full device paths, uploads the local tree and
 * only then hands the entries to PandaReader. Both phases report through one SyncProgressEventArgs
 * object that the download or upload helpers keep advancing, and a run stops when Interrupt is
 * found set after a report.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Data;
using System.IO;
using WindowsMobile;

namespace MobileSyncGuide
{
    /// <summary>
    /// 电子书同步
    /// </summary>
    public class BookSync:SyncInterface
    {
        /// <summary>
        /// Phone connection; Export and Import do nothing and return false unless it is non-null
        /// and connected.
        /// </summary>
        private Device mobile = null;
        private string tmpFolder = string.Empty;        
        /// <summary>
        /// Performs the single-file copies to and from the device inside the download and upload
        /// helpers.
        /// </summary>
        private FileHelper fileHelper=new FileHelper();
        /// <summary>
        /// Supplies the device-side book folder path, Book, which is the source tree for Export and
        /// the target tree for Import.
        /// </summary>
        private DeviceFolder deviceFolder = new DeviceFolder();

        public BookSync(Device mobile, string tmpFolder)
        {
            this.mobile = mobile;
            // Books are staged in a Books subfolder of the given folder, so history.dat and the
            // mirrored tree both live in tmpFolder\Books. The folder is created here so the later
            // copies and the serialize call have a destination.
            this.tmpFolder = Path.Combine(tmpFolder, "Books");
            if (!Directory.Exists(this.tmpFolder))
            {
                Directory.CreateDirectory(this.tmpFolder);
            }
        }

        #region 事件
        /// <summary>
        /// Backing delegates for the two events. They become null once every handler is removed,
        /// which is why each raise checks for null first.
        /// </summary>
        private EventHandler<SyncProgressEventArgs> progressChanged;
        private EventHandler<SyncCompletedEventArgs> completed;

        public event EventHandler<SyncProgressEventArgs> SyncProgress
        {
            add
            {
                // Delegate.Combine appends the handler, so a handler subscribed twice is called
                // twice per report.
                this.progressChanged = (EventHandler<SyncProgressEventArgs>)Delegate.Combine(this.progressChanged, value);
            }
            remove
            {
                // Delegate.Remove drops the last matching registration and leaves the list
                // unchanged if the handler was never added.
                this.progressChanged = (EventHandler<SyncProgressEventArgs>)Delegate.Remove(this.progressChanged, value);
            }
        }

        public event EventHandler<SyncCompletedEventArgs> SyncCompleted
        {
            add
            {
                this.completed = (EventHandler<SyncCompletedEventArgs>)Delegate.Combine(this.completed, value);
            }
            remove
            {
                this.completed = (EventHandler<SyncCompletedEventArgs>)Delegate.Remove(this.completed, value);
            }
        }
        #endregion 事件

        #region SyncInterface 成员

        public bool Export()
        {
            // Without a connected device nothing is read or written and the method returns false.
            if (this.mobile != null && this.mobile.IsConnected)
            {
                //获取设备里的阅读记录
                List<ReaderHistoryItem> items = PandaReader.GetHistory();

                // Creating the book folder when it is missing lets the counting and download steps
                // below walk it even on a device that has never stored a book.
                if (!DirectoryDevice.Exists(deviceFolder.Book))
                {
                    DirectoryDevice.Create(deviceFolder.Book);
                }

                using (DataTable dic = new DataTable())
                {
                    // Import reads these column names back (path, contentsnap, pos,
                    // lastreadtimer), so renaming one stops Import from reading history.dat files
                    // written earlier.
                    dic.Columns.Add("rowid", Type.GetType("System.Int32"));
                    dic.Columns.Add("path", Type.GetType("System.String"));
                    dic.Columns.Add("bookname", Type.GetType("System.String"));
                    dic.Columns.Add("contentsnap", Type.GetType("System.String"));
                    dic.Columns.Add("pos", Type.GetType("System.Int32"));
                    dic.Columns.Add("lastreadtimer", Type.GetType("System.DateTime"));
                    dic.Columns.Add("times", Type.GetType("System.String"));
                    dic.Columns.Add("bookfolder", Type.GetType("System.String"));

                    // The history loop below never advances Step, so Step ends up counting only
                    // the files downloaded afterwards.
                    string msg = string.Format(LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.ExportBook", "正在导出电子书...( {0}/{1} )"), 0, items.Count);
                    SyncProgressEventArgs args = new SyncProgressEventArgs(0, items.Count, msg);

                    //解析阅读记录table
                    foreach (ReaderHistoryItem item in items)
                    {
                        // Each history entry becomes one row. Path keeps the entry's location with
                        // the lowercased device book folder removed. The with- or
                        // without-leading-backslash form of that folder is chosen to match how
                        // FileFullPath begins, so Import can re-root the path under the device's
                        // book folder.
                        DataRow row = dic.NewRow();
                        //读取的路径
                        row["path"] = item.FileFullPath.StartsWith("\\") ? item.FileFullPath.Replace(deviceFolder.Book.ToLower(), "") : item.FileFullPath.Replace(deviceFolder.Book.TrimStart('\\').ToLower(), "");
                        // bookname is only the last segment of the full path.
                        row["bookname"] = Path.GetFileName(item.FileFullPath);
                        row["contentsnap"] = item.Comment;
                        row["pos"] = item.Offset;
                        row["lastreadtimer"] = item.DateTime;
                        row["bookfolder"] = deviceFolder.Book;
                        dic.Rows.Add(row);
                        if (progressChanged != null)
                        {
                            progressChanged(this, args);
                        }
                        // Checked after every row even when no handler is attached. Returning
                        // false here leaves no history.dat written.
                        if (args.Interrupt)
                        {
                            return false;
                        }
                    }

                    //计算文件总数
                    args.Total = GetPhoneFolderTotalFileCount(deviceFolder.Book);

                    //下载所有文件
                    DownLoadBooks(deviceFolder.Book, tmpFolder, args);

                    //缓存阅读记录文件到PC临时文件夹 
                    if (!args.Cancel)
                    {
                        // The history file sits in the same staging folder as the books, and
                        // UpLoadBooks skips any file with this name so it is never copied to the
                        // device. Export returns true only when Cancel is clear and this
                        // serialization reports success.
                        bool saveSuccess = Common.Serialize(tmpFolder.TrimEnd('\\') + "\\history.dat", dic);
                        if (saveSuccess)
                            return true;
                    }
                }
            }
            return false;
        }

        public bool Import()
        {
            if (this.mobile != null && this.mobile.IsConnected)
            {
                // Import depends on an earlier Export having left history.dat in tmpFolder\Books.
                // Without that file nothing is uploaded.
                if (!File.Exists(Path.Combine(tmpFolder,"history.dat")))
                {
                    return false;
                }

                //把阅读记录文件解析成DataTable
                DataTable dic = Common.Deserialize<DataTable>(Path.Combine(tmpFolder,"history.dat"));
              
                // Unlike Export, Import does not create the device book folder. If the folder is
                // missing, the method returns false without uploading anything.
                if (DirectoryDevice.Exists(deviceFolder.Book))
                {
                    //阅读记录transfer到设备
                    DataTable history = dic;
                    try
                    {
                        List<ReaderHistoryItem> newItems = new List<ReaderHistoryItem>();

                        // Total starts at 0 and is replaced below once the local files have been
                        // counted.
                        string msg = string.Format(LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.ImportBook", "正在写入电子书...( {0}/{1} )"), 0, 0);

                        SyncProgressEventArgs args = new SyncProgressEventArgs(0, 0, msg);

                        //转换为通用格式
                        string bookFolder = deviceFolder.Book;
                        for (int i = 0; i < history.Rows.Count; i++)
                        {
                            DataRow item = history.Rows[i];
                            ReaderHistoryItem newItem = new ReaderHistoryItem();
                            //阅读记录
                            string path = Convert.ToString(item["path"]);
                            // The leading backslash is stripped because Path.Combine returns its
                            // second argument alone when that argument is rooted. For example, a
                            // stored path of \novels\a.txt becomes the Book folder joined with
                            // novels\a.txt.
                            string fullPath = Path.Combine(bookFolder, path.TrimStart('\\'));
                            newItem.FileFullPath = fullPath;
                            newItem.Comment = Convert.ToString(item["contentsnap"]);
                            // Convert.ToInt32 and Convert.ToDateTime throw on a DBNull or
                            // malformed cell. That ends Import with an exception after the finally
                            // block has disposed the table.
                            newItem.Offset = Convert.ToInt32(item["pos"]);
                            newItem.DateTime = Convert.ToDateTime(item["lastreadtimer"]);
                            newItems.Add(newItem);

                            if (progressChanged != null)
                            {
                                progressChanged(this, args);
                            }
                            if (args.Interrupt)
                            {
                                return false;
                            }
                            // Lets the calling thread's window messages be processed between rows.
                            Application.DoEvents();
                        }

                        int totalCount=0;
                        // Counts every file under the staging folder, including history.dat at its
                        // root. The one subtracted below is that file, which UpLoadBooks skips.
                        GetPcFolderTotalFileCount(tmpFolder, ref totalCount);
                        args.Total = totalCount-1;

                        //上传所有文件
                        UpLoadBooks(bookFolder, tmpFolder, args);

                        //写入打开记录
                        if (!args.Cancel)
                        {
                            // History is added only after the upload finishes without Cancel, so
                            // the entries point at files already copied to the device.
                            PandaReader.AddHistory(newItems);
                            return true;
                        }
                    }
                    finally
                    {
                        // The deserialized table is disposed on every exit from the try block,
                        // including the early Interrupt return.
                        if (history != null)
                            history.Dispose();
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// 下载电子书
        /// </summary>
        private void DownLoadBooks(string remote, string local,SyncProgressEventArgs args)
        {
            // Recurses depth first: every subfolder is mirrored and filled before the files of the
            // current folder are copied. A folder named RssNews is skipped at any depth.
            List<FileItem> folders = DirectoryDevice.GetDirectorys(remote);
            if (folders != null && folders.Count > 0)
            {
                foreach (FileItem folder in folders)
                {
                    //不下载RssNews文件夹里的文件
                    if (folder.FileName=="RssNews")
                        continue;

                    // Missing local folders are created before recursing so that CopyFromDevice
                    // has a destination.
                    if (!Directory.Exists(local + "\\" + folder.FileName))
                    {
                        Directory.CreateDirectory(local + "\\" + folder.FileName);
                    }
                    DownLoadBooks(folder.FileFullPath, local + "\\" + folder.FileName,args);
                }
            }

            List<FileItem> files = DirectoryDevice.GetFiles(remote);
            if (files != null && files.Count > 0)
            {
                foreach (FileItem file in files)
                {
                    fileHelper.CopyFromDevice(file.FileFullPath, local + "\\" + file.FileName);

                    //报告进度
                    args.Step += 1;
                    args.Text =string.Format(
        LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.DownloadFile", "正在下载文件 {0} ...( {1}/{2} )"),file.FileName, args.Step,args.Total);
                    // Interrupt and DoEvents are reached only when a handler is attached. A set
                    // Interrupt returns from this level of the recursion only.
                    if (progressChanged != null)
                    {
                        progressChanged(this, args);
                        if (args.Interrupt)
                        {
                            return;
                        }
                        Application.DoEvents();
                    }
                }
            }
        }

        /// <summary>
        /// 上传电子书
        /// </summary>
        private void UpLoadBooks(string remote,string local,SyncProgressEventArgs args)
        {
            // Works like DownLoadBooks in the other direction. Local subfolders other than RssNews
            // are created on the device under remote and recursed into before the current folder's
            // files are copied.
            string[] folders = Directory.GetDirectories(local);
            if (folders != null && folders.Length > 0)
            {
                foreach (string folder in folders)
                {
                    if (Path.GetFileName(folder) == "RssNews")
                        continue;

                    // TrimEnd avoids a doubled separator when remote ends in a backslash; for
                    // example, Book plus a local folder named novels gives Book\novels.
                    string remoteNew = remote.TrimEnd('\\') + "\\" +  Path.GetFileName(folder);
                    if (!DirectoryDevice.Exists(remoteNew))
                    {
                        DirectoryDevice.Create(remoteNew);
                    }
                    UpLoadBooks(remoteNew, folder,args);
                }
            }

            string[] files = Directory.GetFiles(local);
            if (files != null && files.Length > 0)
            {
                foreach (string file in files)
                {

                    if (Path.GetFileName(file) == "history.dat")
                        continue;

                    fileHelper.CopyToDevice(file,remote + "\\" + Path.GetFileName(file));

                    //报告进度
                    args.Step += 1;
                    args.Text = string.Format(LanguageManager.GetInstance().GetString("MobileSyncGuide.Text.UploadFile", "正在上传文件 {0} ...( {1}/{2} )"),Path.GetFileName(file), args.Step, args.Total);
                    if (progressChanged != null)
                    {
                        progressChanged(this, args);
                        if (args.Interrupt)
                        {
                            return;
                        }
               
                        Application.DoEvents();
                    }
                }
            }
        }

        /// <summary>
        /// 获取pc电子书数量
        /// </summary>
        private void GetPcFolderTotalFileCount(string folder,ref int count)
        {
            // Adds this folder's file count and recurses, so count becomes the total over the
            // whole tree, RssNews and history.dat included. The caller must start count at 0.
            count += Directory.GetFiles(folder).Length;
            foreach (string folder2 in Directory.GetDirectories(folder))
            {
                GetPcFolderTotalFileCount(folder2, ref count);
            }
        }

        private int GetPhoneFolderTotalFileCount(string folder)
        {
            int result = 0;
            // Files directly in folder are counted one by one. For each subfolder other than
            // RssNews, FileHelper.GetPathInfo supplies a FilesCount that is added to the sum,
            // which becomes args.Total before the download.
            List<FileItem> fileItems = DirectoryDevice.GetDirectorysAndFiles(folder);
            StringCollection strs=new StringCollection();
            foreach (FileItem fileItem in fileItems)
            {
                if (fileItem.IsFolder)
                {
                    if (fileItem.FileName != "RssNews")
                        strs.Add(fileItem.FileFullPath);
                }
                else
                {
                    result++;
                }
            }
            List<FileStructItem> FilesStructs = FileHelper.GetPathInfo(strs);
            foreach (FileStructItem item in FilesStructs)
            {
                result += item.FilesCount;
            }
     
            return result;
        }
        #endregion
    }
}
