/*
 * Shows the folders and files of a device file system, reached through DirectoryDevice and
 * FileDevice, as ListView rows, and can mirror the folder path into a bound TreeView. LoadListItem
 * checks the requested path and passes control to LoadList. LoadList walks the tree down to the
 * folder and reads each folder's listing from the device once, storing it in a cache keyed by its
 * lowercase unified path. It then builds the rows and stores the shown folder in Tag; folder sizes
 * are filled in later by a worker thread. Change notifications from SocketMessage edit that cache,
 * and they redraw rows only when their folder equals Tag. Drags out of the list drop a placeholder
 * temp file, which the drive watchers catch to learn the target folder before the real files are
 * copied from the device.
 */
namespace WindowsCommon
{
    using ICSharpCode.SharpZipLib;
    using ICSharpCode.SharpZipLib.GZip;
    using ICSharpCode.SharpZipLib.Zip;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.IO;
    using System.Runtime.CompilerServices;
    using System.Text;
    using System.Threading;
    using System.Windows.Forms;
    using selmevio.ndWin32;
    using WindowsCommon.Files;
    using WindowsComputer;
    using WindowsMobile;
    using Process = System.Diagnostics.Process;

    /// <summary>
    /// 设备选择端视图
    /// </summary>
    public class FileListView : ListView
    {
        #region 变量
        /// <summary>
        /// 组件管理器
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// 加载完成时触发事件
        /// </summary>
        public event LoadFinishHandle LoadFinishEvent;
        //缓存对象
        private SortedList<string, DirectoryAndFile> cache = new SortedList<string, DirectoryAndFile>();
        //文件夹缓存对象
        private SortedList<string, FileStructItem> fileStructCache = new SortedList<string, FileStructItem>();
        //文件变更通知委托
        private delegate void FileChangeDelegate(object sender, FileChangeInfo args);
        //设置文件夹大小委托
        private delegate void SetFolderSizeDelegate(List<FileStructItem> folderList);
        //文件在设备的变化监视
        private List<FileSystemWatcher> watcherArray = new List<FileSystemWatcher>();
        //拖拽使用的临时文件
        private List<System.String> fileArray = new List<string>();
        /// <summary>
        /// Root node of the bound tree, created by SetDefaultPath or by the BindingTreeView setter.
        /// LoadList starts its walk from this node and skips all tree work while it is null.
        /// </summary>
        private System.Windows.Forms.TreeNode ParentNode;
        /// <summary>
        /// Runs the bulk device-to-PC and PC-to-device copies. It is reached through the FileHelper
        /// property, so a caller can replace it before any copy starts.
        /// </summary>
        private WindowsMobile.FileHelper filehelp = new WindowsMobile.FileHelper();
        /// <summary>
        /// Data object passed to DoDragDrop by FileListView_ItemDrag.
        /// FileListView_QueryContinueDrag rewrites its FileDrop entry at drop time, so both
        /// handlers must work on this same instance.
        /// </summary>
        private System.Windows.Forms.IDataObject dataobj;
        /// <summary>
        /// 默认的系统路径
        /// </summary>
        private string defaultPath = "\\";
        /// <summary>
        /// 当前路径
        /// </summary>
        private string thispath = "\\";
        /// <summary>
        /// 当前的文件与文件夹
        /// </summary>
        private DirectoryAndFile thisDirAndFile = new DirectoryAndFile();
        /// <summary>
        /// 文件类型
        /// </summary>
        private string filter = string.Empty;
        /// <summary>
        /// 当访问一个设备目录的时候，在此会记录目录下面的所有扩展名集合，基于安全考虑，不支持多线程调用
        /// </summary>
        private List<string> fileTypeList = new List<string>();
        /// <summary>
        /// 名称
        /// </summary>
        private int nameindex = -1;
        /// <summary>
        /// 大小
        /// </summary>
        private int sizeindex = -1;
        /// <summary>
        /// 类型
        /// </summary>
        private int typeindex = -1;
        /// <summary>
        /// 时间
        /// </summary>
        private int timeindex = -1;
        /// <summary>
        /// Optional tree. Every tree step in this class checks it for null, so the list also works
        /// when no tree is bound.
        /// </summary>
        private TreeView treeView;
        /// <summary>
        /// Context menu. The BindingMenuStrip getter creates and fills it on first use.
        /// </summary>
        private ContextMenuStrip bindmenu;
        #endregion

        #region API值
        /// <summary>
        /// GetCursorPos and WindowFromPoint are used together in FileListView_QueryContinueDrag to
        /// find which window is under the mouse when the button is released.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("user32")]
        public static extern bool GetCursorPos(out System.Drawing.Point lpPoint);
        [System.Runtime.InteropServices.DllImport("user32")]
        public static extern int WindowFromPoint(System.Drawing.Point Point);
        #endregion
        /// <summary>
        /// Payload of LoadFinishEvent: the listing LoadListItem has just shown. It starts as an
        /// empty listing and is replaced with the loaded one before the event is raised.
        /// </summary>
        public class FinishArgs
        {
            public FileListView.DirectoryAndFile DirAndFile
            {
                get
                {
                    return this.dirAndFile;
                }
                set
                {
                    this.dirAndFile = value;
                }
            }
            private FileListView.DirectoryAndFile dirAndFile = new FileListView.DirectoryAndFile();
        }

        /// <summary>
        /// 增加了一个命名空间的委托定义
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        public delegate void LoadFinishHandle(object sender, FinishArgs args);

        /// <summary>
        /// Clipboard state shared by cut, copy, paste and LoadList. IsCut tells a move from a copy.
        /// IsPaste records that a cut has already been pasted, and MenuPaste and the menu both
        /// refuse a cut once IsPaste is set; a copy can be pasted any number of times. Path is the
        /// list's Tag at the moment of the cut or copy.
        /// </summary>
        private class PasteStruct
        {
            private bool cut = false;
            private bool paste = false;
            public bool IsCut
            {
                get 
                { 
                    return cut; 
                }
                set 
                {
                    cut = value; 
                }
            }
            public bool IsPaste
            {
                get 
                { 
                    return paste;
                }
                set 
                { 
                    paste = value; 
                }
            }
            private string path = string.Empty;
            public string Path
            {
                get 
                {
                    return path;
                }
                set 
                {
                    path = value;
                }
            }
            /// <summary>
            /// FileItem objects taken from the folder cache. LoadList tests cached items against
            /// this list with List.Contains to decide which rows are drawn faded as pending cuts.
            /// </summary>
            List<FileItem> fileArray = new List<FileItem>();
            public List<FileItem> FileArray
            {
                get 
                { 
                    return fileArray; 
                }
                set 
                { 
                    fileArray = value;
                }
            }
        }
        /// <summary>
        /// Null until the first cut or copy; while it is null, paste is disabled in the menu and
        /// MenuPaste does nothing.
        /// </summary>
        PasteStruct pasteCache = null;
        /// <summary>
        /// 每个目录下面的对象属性描述
        /// </summary>
        public class DirectoryAndFile
        {
            /// <summary>
            /// 此目录下面的所有文件
            /// </summary>
            public SortedList<string, FileItem> Files
            {
                get { return files; }
                set { files = value; }
            }
            /// <summary>
            /// 此目录下面的所有文件夹
            /// </summary>
            public SortedList<string, FileItem> Directorys
            {
                get { return directorys; }
                set { directorys = value; }
            }
            /// <summary>
            /// Both lists are keyed by the lowercased file name, so rows come out in sorted key
            /// order. SortedList.Add throws on a key that is already present, which is why
            /// CreateItem removes an existing key before adding the new entry.
            /// </summary>
            private SortedList<string, FileItem> files = new SortedList<string, FileItem>();
            private SortedList<string, FileItem> directorys = new SortedList<string, FileItem>();
        }

        /// <summary>
        /// 释放组件方法
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the container that Dispose releases.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }

        public FileListView()
        {
            this.InitializeComponent();

            //初始化资源管理视图的默认结构
            this.Columns.Clear();
            // The column keys name, size, type and time are what GetColumnsIndex looks up to find
            // the sub-item index for each column; only the size column is right-aligned.
            this.Columns.Add("name", "名称", 185);
            this.Columns.Add("size", "大小", 100).TextAlign = HorizontalAlignment.Right;
            this.Columns.Add("type", "类型", 100);
            this.Columns.Add("time", "时间", 130);

            // Label editing, mouse, drag and keyboard handlers all go to this control's own
            // methods; drag-out is handled by ItemDrag and QueryContinueDrag, drag-in by DragEnter
            // and DragDrop.
            AfterLabelEdit += new LabelEditEventHandler(FileListView_AfterLabelEdit);
            MouseUp += new MouseEventHandler(this.FileListView_MouseUp);
            MouseDoubleClick += new MouseEventHandler(this.FileListView_MouseDoubleClick);

            DragDrop += new DragEventHandler(FileListView_DragDrop);
            DragEnter += new DragEventHandler(FileListView_DragEnter);
            ItemDrag += new ItemDragEventHandler(FileListView_ItemDrag);
            QueryContinueDrag += new QueryContinueDragEventHandler(FileListView_QueryContinueDrag);

            KeyDown += new KeyEventHandler(this.FileListView_KeyDown);
            KeyUp += new KeyEventHandler(this.FileListView_KeyUp);
            this.Disposed += new EventHandler(this.FileListView_Disposed);
            // The SocketMessage singleton keeps a reference to this handler, so
            // FileListView_Disposed removes it again; otherwise the singleton would keep the
            // control alive and call into it after disposal.
            SocketMessage.Instance.FileChangeEvent += new SocketMessage.FileChangeDelegate(this.Instance_FileChangeEvent);
            // Balanced by FileNotify.ReduceNotify in FileListView_Disposed.
            FileNotify.AddNotify();

            // One watcher per logical drive that exists, covering all subfolders and reporting
            // only file-name changes. They are not enabled here: FileListView_QueryContinueDrag
            // arms them with a filter at drop time, and watcher_Created disables them again on the
            // first hit.
            foreach (string strPath in Directory.GetLogicalDrives())
            {
                if (Directory.Exists(strPath))
                {
                    FileSystemWatcher watcher = new FileSystemWatcher();
                    watcher.NotifyFilter = NotifyFilters.FileName;
                    watcher.Created += new FileSystemEventHandler(watcher_Created);
                    watcher.IncludeSubdirectories = true;
                    watcher.Path = strPath;
                    watcherArray.Add(watcher);
                }
            }
        }

        /// <summary>
        /// Ctrl+A selects every row; Ctrl+C, Ctrl+X and Ctrl+V call the same actions as the context
        /// menu. The keyboard paste skips the menu's check that nothing is selected.
        /// </summary>
        private void FileListView_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control == true && e.KeyCode == Keys.A)
            {
                foreach (ListViewItem item in this.Items)
                {
                    item.Selected = true;
                }
            }
            else if (e.Control == true && e.KeyCode == Keys.C)
            {
                MenuCopy();
            }
            else if (e.Control == true && e.KeyCode == Keys.X)
            {
                MenuCut();
            }
            else if (e.Control == true && e.KeyCode == Keys.V)
            {
                MenuPaste();
            }
        }

        /// <summary>
        /// Delete asks for confirmation in MenuDeleteFile; F2 starts an in-place rename of the
        /// single selected row.
        /// </summary>
        private void FileListView_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Delete)
            {
                MenuDeleteFile();
            }
            else if (e.KeyCode == Keys.F2)
            {
                MenuRenameFile();
            }
        }

        /// <summary>
        /// Undoes the constructor's registrations and disposes every drive watcher, disabling each
        /// first so no Created event arrives during teardown.
        /// </summary>
        private void FileListView_Disposed(object sender, EventArgs e)
        {
            FileNotify.ReduceNotify();
            SocketMessage.Instance.FileChangeEvent -= new SocketMessage.FileChangeDelegate(this.Instance_FileChangeEvent);

            foreach (FileSystemWatcher watcher in watcherArray)
            {
                watcher.EnableRaisingEvents = false;
                watcher.Dispose();
            }
        }

        //设备端发生了文件改变异步到UI
        private void Instance_FileChangeEvent(object sender, FileChangeInfo args)
        {
            //如果处于创建状态，则异步到UI委托中处理
            if (InvokeRequired)
            {
                // Notifications arrive on a non-UI thread. The call is posted again to the UI
                // thread with BeginInvoke and this call returns at once, so the switch below only
                // runs where the cache, the rows and the tree may be touched.
                FileChangeDelegate change = new FileChangeDelegate(this.Instance_FileChangeEvent);
                object[] args2 = new object[] { sender, args };
                BeginInvoke(change, args2);
                return;
            }

            try
            {
                // Create and mkdir events add entries, update events refresh a file, the two
                // rename events replace an entry, and the two delete events remove one. Other
                // event IDs are ignored, and any exception from the handlers is discarded so that
                // one notification cannot stop the ones after it.
                switch (args.EventID)
                {
                    case FileEventID.SHCNE_CREATE:
                    case FileEventID.SHCNE_MKDIR:
                        EventCreateItem(args);
                        break;
                    case FileEventID.SHCNE_UPDATEITEM:
                        EventUpdateItem(args);
                        break;
                    case FileEventID.SHCNE_RENAMEITEM:
                    case FileEventID.SHCNE_RENAMEFOLDER:
                        EventRenameItem(args);
                        break;
                    case FileEventID.SHCNE_DELETE:
                    case FileEventID.SHCNE_RMDIR:
                        EventDeleteItem(args);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// For a create event the new entry is carried in OldItem.
        /// </summary>
        private void EventCreateItem(FileChangeInfo args)
        {
            CreateItem(args.OldItem);
        }

        private void EventRenameItem(FileChangeInfo args)
        {
            // Index of the old row, or -1 when the old entry was not on screen. DeleteItem reads
            // it before removing the row.
            int index = 0;

            if (args.EventID == FileEventID.SHCNE_RENAMEFOLDER)
                index = DeleteItem(args.OldFileName, true);
            else if (args.EventID == FileEventID.SHCNE_RENAMEITEM)
                index = DeleteItem(args.OldFileName, false);

            // Passing the old row's index makes the renamed entry take the same slot. For example,
            // if "a.txt" sat in row 3 of the shown folder and becomes "b.txt", DeleteItem returns
            // 3 and "b.txt" is inserted at 3. If the folder is not shown, -1 comes back and only
            // the cache changes.
            CreateItem(args.OldItem, index);
        }

        /// <summary>
        /// Removes the cached entry, the tree node for a folder, and the row when the folder is
        /// shown.
        /// </summary>
        private void EventDeleteItem(FileChangeInfo args)
        {
            if (args.EventID == FileEventID.SHCNE_RMDIR)
                DeleteItem(args.OldFileName, true);
            else if (args.EventID == FileEventID.SHCNE_DELETE)
                DeleteItem(args.OldFileName, false);
        }

        private void EventUpdateItem(FileChangeInfo args)
        {
            string OldFileName = args.OldFileName;
            // Folder and name are lowercased the same way the cache keys are built, so the lookups
            // below can match.
            string strFolder = DirectoryDevice.UnifiedPath(System.IO.Path.GetDirectoryName(OldFileName.TrimEnd('\\')).ToLower());
            string strName = System.IO.Path.GetFileName(args.OldFileName.TrimEnd('\\')).ToLower();

            // Only a file that is already cached in a cached folder is updated; an update for an
            // unknown file or folder changes nothing.
            if (cache.ContainsKey(strFolder) && args.EventID == FileEventID.SHCNE_UPDATEITEM && cache[strFolder].Files.ContainsKey(strName))
            {
                cache[strFolder].Files[strName] = args.OldItem;

                //如果处于当前目录，直接加载
                string currentPath = this.Tag as string;
                if (currentPath == strFolder)
                {
                    // AddItemList finds the existing row by its key and rewrites its size, type
                    // and time in place instead of adding a second row.
                    AddItemList(args.OldItem);
                }
            }
        }

        //添加或更新一个文件
        private void CreateItem(FileItem item)
        {
            CreateItem(item, -1);
        }

        private void CreateItem(FileItem item, int index)
        {
            // The parent folder comes from the item's full path with any trailing separator
            // removed, then lowercased and unified so it matches the cache keys. A folder that is
            // not cached is skipped; it will be read fresh from the device when it is first shown.
            string strFolder = DirectoryDevice.UnifiedPath(System.IO.Path.GetDirectoryName(item.FileFullPath.TrimEnd('\\')).ToLower());
            string strName = item.FileName.ToLower();

            if (cache.ContainsKey(strFolder))
            {
                if (item.IsFolder)
                {
                    // Replacing rather than adding keeps a repeated create event from throwing on
                    // the duplicate key.
                    if (cache[strFolder].Directorys.ContainsKey(strName))
                    {
                        cache[strFolder].Directorys.Remove(strName);
                    }
                    cache[strFolder].Directorys.Add(item.FileName.ToLower(), item);
                    // Finds the parent folder's own entry in its parent's cached listing, so that
                    // folder shows an expand button the next time its tree node is built.
                    FileItem item2 = FindFileItem(strFolder);
                    if (item2 != null)
                    {
                        item2.SubDirectoryExist = true;
                    }

                    if ((treeView != null))
                    {
                        // Tree nodes are found by the lowercase unified folder path across all
                        // levels, and only the first match is used.
                        TreeNode[] nodeArray = treeView.Nodes.Find(DirectoryDevice.UnifiedPath(strFolder).ToLower(), true);//注意可能有多个节点

                        if (nodeArray.Length > 0)
                        {
                            // Only direct children are searched, and a node is added only when
                            // none exists, so repeated notifications do not duplicate it.
                            TreeNode[] nodeArray2 = nodeArray[0].Nodes.Find(DirectoryDevice.UnifiedPath(item.FileFullPath).ToLower(), false);

                            if (nodeArray2.Length == 0)
                            {
                                AddItemNode(item, nodeArray[0]);
                            }
                        }
                    }
                }
                else
                {
                    if (cache[strFolder].Files.ContainsKey(strName))
                    {
                        cache[strFolder].Files.Remove(strName);
                    }
                    cache[strFolder].Files.Add(item.FileName.ToLower(), item);
                }

                //如果处于当前目录，直接加载
                string currentPath = this.Tag as string;
                // Tag holds the folder LoadList last showed. Only a change inside that folder
                // touches the rows; anything else updates the cache alone.
                if (currentPath == strFolder)
                {
                    AddItemList(item, index);
                }
            }
        }

        //删除一个文件或文件夹，没有进行真正的删除
        private int DeleteItem(string FileName, bool IsFolder)
        {
            // Returns the removed row's position, or -1 when the folder is not cached, not shown,
            // or has no matching row. EventRenameItem uses this value to put the renamed entry
            // back in the same slot.
            int index = -1;

            string strFolder = DirectoryDevice.UnifiedPath(System.IO.Path.GetDirectoryName(FileName.TrimEnd('\\')).ToLower());
            string strName = System.IO.Path.GetFileName(FileName.TrimEnd('\\')).ToLower();
            if (cache.ContainsKey(strFolder))
            {
                if (IsFolder)
                {
                    if (cache[strFolder].Directorys.ContainsKey(strName))
                    {
                        cache[strFolder].Directorys.Remove(strName);
                    }

                    // The parent folder's entry is looked up in its own parent's cached listing,
                    // as CreateItem does.
                    FileItem item2 = FindFileItem(strFolder);
                    if (item2 != null)
                    {
                        item2.SubDirectoryExist = false;
                    }

                    if (treeView != null)
                    {
                        // The removed folder's node is found by its own lowercase unified path,
                        // and the first match is removed together with its subtree.
                        TreeNode[] nodeArray = treeView.Nodes.Find(DirectoryDevice.UnifiedPath(FileName).ToLower(), true);

                        if (nodeArray.Length > 0)
                        {
                            nodeArray[0].Remove();
                        }
                    }
                }
                else if (cache[strFolder].Files.ContainsKey(strName))
                {
                    cache[strFolder].Files.Remove(strName);
                }

                string currentPath = this.Tag as string;
                if (currentPath == strFolder)
                {
                    // The row key comes from FileItem.GetKey. The index is read before
                    // RemoveByKey, and RemoveByKey does nothing when no row has that key.
                    string key = FileItem.GetKey(FileName, IsFolder);
                    index = Items.IndexOfKey(key);
                    this.Items.RemoveByKey(key);
                }
            }

            return index;
        }

        /// <summary>
        /// Runs repeatedly while a drag started by FileListView_ItemDrag is in progress. Only the
        /// moment the button is released, reported as DragAction.Drop, is handled.
        /// </summary>
        private void FileListView_QueryContinueDrag(object sender, QueryContinueDragEventArgs e)
        {
            ListView lv = sender as ListView;

            if (e.Action == DragAction.Drop)
            {
                System.Drawing.Point pt = new System.Drawing.Point(0, 0);
                GetCursorPos(out pt);
                // The window under the cursor at release time decides whether the drop lands
                // outside this control.
                System.IntPtr hwnd = ((System.IntPtr)(WindowFromPoint(pt)));

                // A drop back onto this list or its bound tree leaves the data object's FileDrop
                // list empty, so no files are copied from it.
                if (hwnd == lv.Handle)
                {
                    //目的和源相同 不处理
                    return;
                }

                if (treeView != null && hwnd == treeView.Handle)
                {
                    //目的和源相同 不处理
                    return;
                }

                // The drag is held as Continue while the placeholder file and the watchers are
                // prepared, and is set back to Drop once the data object points at the
                // placeholder.
                e.Action = DragAction.Continue;

                //用来传递的虚拟文件列表集合
                fileArray.Clear();
                foreach (ListViewItem item in lv.SelectedItems)
                {
                    // Device paths of the dragged rows: the shown folder in Tag followed by each
                    // selected row's text.
                    fileArray.Add(DirectoryDevice.UnifiedPath(this.Tag as string) + item.Text);
                }

                /// 系统会自动在临时文件夹下面创建一个0字节的文件，
                /// FileSystemWatch会检测到此文件，如果当前处于文件传输状态的话是不允许的
                /// 所以端口被阻塞，导致文件传输错误所以需要在文件传输完成之前把监视关闭，如
                /// 果开启则需要用垃圾文件堵住漏洞
                string strVirtualPath = string.Empty;
                if (fileArray.Count > 0)
                {
                    // The placeholder takes the first dragged name plus ".tmp". For example,
                    // dragging "a.txt" gives "a.txt.tmp" in the temp folder. With no rows
                    // collected, GetTempFileName makes a unique empty temp file instead.
                    strVirtualPath = System.IO.Path.GetTempPath() + System.IO.Path.GetFileName(fileArray[0].TrimEnd('\\')) + ".tmp";
                }
                else
                {
                    strVirtualPath = System.IO.Path.GetTempFileName();
                }

                try
                {
                    // Close releases the handle at once, so the drop target can open and copy the
                    // placeholder. Any failure to create it is ignored.
                    System.IO.File.Create(strVirtualPath).Close();
                }
                catch
                {
                }

                //开始监视
                foreach (FileSystemWatcher watcher in watcherArray)
                {
                    // The watchers are armed only after the placeholder exists in the temp folder,
                    // so creating it cannot trigger them. Their filter is the placeholder's file
                    // name, so only its copy in the drop folder raises watcher_Created.
                    watcher.Filter = System.IO.Path.GetFileName(strVirtualPath);
                    watcher.EnableRaisingEvents = true;
                }

                List<String> Ary = new System.Collections.Generic.List<string>();
                Ary.Add(strVirtualPath);
                object data = dataobj.GetData("FileDrop");
                // The earlier FileDrop value is thrown away; the drop target receives only the
                // placeholder path, never the device paths.
                data = Ary.ToArray();
                dataobj.SetData("FileDrop", data);
                e.Action = DragAction.Drop;
            }
        }

        /// <summary>
        /// Runs on a watcher's thread, not the UI thread. The placeholder's arrival reveals the
        /// folder the user dropped into; the real files are then copied there from the device.
        /// </summary>
        private void watcher_Created(object sender, FileSystemEventArgs e)
        {
            //首先试图删除文件;
            try
            {
                System.IO.File.Delete(e.FullPath);
            }
            catch
            {
            }

            //发生了文件创建，所以需要停止监听
            foreach (FileSystemWatcher watcher in watcherArray)
            {
                // Every watcher is disabled after the first hit, so later files with the same name
                // in any folder do not start another copy.
                watcher.EnableRaisingEvents = false;
            }

            // Keeps retrying the delete until the placeholder is gone, in case the drop target
            // still holds it open.
            while (System.IO.File.Exists(e.FullPath))
            {
                try
                {
                    System.IO.File.Delete(e.FullPath);
                }
                catch
                {
                }
            }

            //从设备传递到本地
            string strFolder = System.IO.Path.GetDirectoryName(e.FullPath);

            //多线程的文件复制
            List<WindowsMobile.CopyStruct> listValue = new List<WindowsMobile.CopyStruct>();
            foreach (string str in fileArray)
            {
                WindowsMobile.CopyStruct item = new WindowsMobile.CopyStruct();
                item.SourceFileName = str;
                // Each dragged device file goes into the folder where the placeholder appeared,
                // under its own name. For example, a placeholder at "C:\Work\a.txt.tmp" and a
                // source "\My Documents\a.txt" give the target "C:\Work\a.txt".
                item.DestFileName = strFolder.TrimEnd('\\') + "\\" + System.IO.Path.GetFileName(str.TrimEnd('\\'));
                listValue.Add(item);
            }

            // The copy runs on its own thread, so the watcher callback returns at once.
            Thread thread = new Thread(new ParameterizedThreadStart(ThreadCopyFromDevice));
            thread.Start(listValue);
        }

        private void FileListView_ItemDrag(object sender, ItemDragEventArgs e)
        {
            ListView lv = sender as ListView;

            if (e.Button == MouseButtons.Left && lv.SelectedItems.Count > 0)
            {
                List<string> list = new System.Collections.Generic.List<string>();

                // The drag starts with an empty file list; FileListView_QueryContinueDrag fills in
                // the placeholder path only when the drop lands outside this control and its tree.
                dataobj = new System.Windows.Forms.DataObject("FileDrop", list.ToArray());
                // DoDragDrop blocks until the drag ends. FileListView_QueryContinueDrag runs
                // during this call and changes dataobj in place.
                DoDragDrop(dataobj, DragDropEffects.Move);
            }
        }

        private void FileListView_DragEnter(object sender, DragEventArgs e)
        {
            // Any drag that offers a file list or a wide-character file name is accepted with
            // whatever effect the source allows; anything else is refused.
            if (e.Data.GetDataPresent("FileDrop") || e.Data.GetDataPresent("FilenameW"))
            {
                e.Effect = e.AllowedEffect;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }

        private void FileListView_DragDrop(object sender, DragEventArgs e)
        {
            ListView lv = sender as ListView;
            string currentPath = lv.Tag as string;

            if (e.Data.GetDataPresent("FileDrop"))
            {
                //多线程的文件复制
                List<WindowsMobile.CopyStruct> listValue = new List<WindowsMobile.CopyStruct>();
                // Every dropped local path is copied into the shown folder under its own name. For
                // example, "C:\a\b.txt" becomes the list's Tag followed by "b.txt". A trailing
                // separator is trimmed before the name is taken, so a dropped folder keeps its
                // name.
                foreach (string str in (string[])e.Data.GetData("FileDrop", true))
                {
                    WindowsMobile.CopyStruct item = new WindowsMobile.CopyStruct();
                    item.SourceFileName = str;
                    item.DestFileName = currentPath + System.IO.Path.GetFileName(str.TrimEnd('\\'));
                    listValue.Add(item);
                }

                // The copy to the device runs on a separate thread so the drop returns at once;
                // the rows are not reloaded here.
                Thread thread = new Thread(new ParameterizedThreadStart(ThreadCopyToDevice));
                thread.Start(listValue);
                return;
            }
        }

        public WindowsMobile.FileHelper FileHelper
        {
            get
            {
                return filehelp;
            }
            set
            {
                filehelp = value;
            }
        }
        /// <summary>
        /// 获取默认的路径
        /// </summary>
        private string DefaultPath
        {
            get
            {
                return defaultPath;
            }
            set
            {
                // The stored root is always unified. LoadListItem compares its lowercased form as
                // a prefix, and LoadList cuts it off the front of the shown path.
                defaultPath = DirectoryDevice.UnifiedPath(value);
            }
        }

        /// <summary>
        /// 设置初始化默认显示路径和显示分支节点名称
        /// </summary>
        /// <param name="defalutPath"></param>
        /// <param name="PerName"></param>
        public void SetDefaultPath(string defalutPath, string PerName)
        {
            // Sets the root that LoadListItem will not leave, and rebuilds the tree with one root
            // node. Its key and Tag are the lowercased root, which is what LoadList searches for
            // first.
            DefaultPath = defalutPath;

            if (treeView != null)
            {
                treeView.Nodes.Clear();
                ParentNode = treeView.Nodes.Add(DefaultPath.ToLower(), PerName, 0);
                ParentNode.Tag = DefaultPath.ToLower();
            }
        }

        /// <summary>
        /// 获取当前目录的位置
        /// </summary>
        public string ThisPath
        {
            get
            {
                return thispath;
            }
        }

        /// <summary>
        /// 最后加载的文件夹
        /// </summary>
        public FileListView.DirectoryAndFile ThisDirAndFile
        {
            get
            {
                return thisDirAndFile;
            }
            set
            {
                thisDirAndFile = value;
            }
        }

        /// <summary>
        /// 文件夹刷新过滤器(*.*)
        /// </summary>
        public string Filter
        {
            get
            {
                return filter;
            }
            set
            {
                // Setting the same filter does nothing. Otherwise the current folder is reloaded
                // with the new filter, and LoadListItem is what stores the value.
                if (filter == value)
                {
                    return;
                }
                LoadListItem(this.ThisPath, value);
            }
        }

        /// <summary>
        /// 最后一次所加载的文件夹下面的文件扩展名集合
        /// </summary>
        public List<string> FileTypeList
        {
            // Filled by AddItemList during a load. A file's type name is recorded before the
            // filter test, so types of files the current filter hides are listed as well.
            get
            {
                return fileTypeList;
            }
            set
            {
                fileTypeList = value;
            }
        }

        /// <summary>
        /// 重新加载到当前目录
        /// </summary>
        /// <returns></returns>
        public bool LoadListItem()
        {
            // Loads the root given to SetDefaultPath, with no filter.
            return LoadListItem(this.DefaultPath, string.Empty);
        }

        /// <summary>
        /// 加载一个文件夹
        /// </summary>
        /// <param name="path">本地的文件夹路径</param>
        /// <returns>返回真表示加载成功反之传回假表等加载失败</returns>
        public bool LoadListItem(string Path)
        {
            return LoadListItem(Path, string.Empty);
        }

        /// <summary>
        /// 加载指定目录下方符合特定类型的文件与文件夹
        /// </summary>
        /// <param name="path">本地的文件夹路径</param>
        /// <param name="type">本地搜集的文件类型</param>
        /// <returns>返回真表示加载成功反之传回假表等加载失败</returns>
        public bool LoadListItem(string Path, string strFilter)
        {
            //赋值当前的类型到本地情况
            filter = strFilter;
            // The filter is stored and the type list emptied before the load, because AddItemList
            // reads the filter and refills the list as it builds each row. A path missing on the
            // device, or one not starting with the root, makes the method return false without
            // touching the rows.
            FileTypeList.Clear();

            //启动一次事件循环，因为涉及到加载的时候要刷新界面，所以需要这样处理一次
            Application.DoEvents();
            //文件对象不存在，表示设备已经是失去连接，不做处理;
            if (!DirectoryDevice.Exists(Path))
                return false;
            //统一化传递过来的目录地址，成为一个标准的格式
            thispath = DirectoryDevice.UnifiedPath(Path).ToLower();
            //权限的情况下漠视验证所有文件请求
            if (thispath.IndexOf(DefaultPath.ToLower()) != 0)
            {
                // Prefix test on the lowercased root. For example, with root "\storage card\" a
                // request for "\windows\" gives -1 and is refused.
                return false;
            }

            //修改鼠标状态
            Control ctrl = GetParentWindow();
            // The top-level control shows a wait cursor while the listing is built, and it is set
            // back once LoadList returns.
            if (ctrl != null)
                ctrl.Cursor = Cursors.WaitCursor;

            // LoadList reads this.ThisPath, so thispath must already hold the accepted path at
            // this point.
            WindowsCommon.FileListView.DirectoryAndFile list = LoadList();

            //修改鼠标状态
            if (ctrl != null)
                ctrl.Cursor = Cursors.Default;

            //广播加载完成事件
            this.ThisDirAndFile = list;
            // ThisDirAndFile is updated before subscribers run, so they can read it or use the
            // args directly.
            if (this.LoadFinishEvent != null)
            {
                //告诉所有的事件订阅者，广播
                FinishArgs args = new FinishArgs();
                args.DirAndFile = list;
                this.LoadFinishEvent(this, args);
            }
            return true;
        }

        /// <summary>
        /// 文件多线程复制
        /// </summary>
        public void ThreadCopyFromDevice(object obj)
        {
            // Thread entry for copies from the device; obj must be the List<CopyStruct> built by
            // the caller.
            List<CopyStruct> listValue = obj as List<CopyStruct>;

            //线程创建复制设备文件
            FileHelper.CopyFromDevice(listValue);
        }

        /// <summary>
        /// 文件多线程复制
        /// </summary>
        public void ThreadCopyToDevice(object obj)
        {
            // Thread entry for copies to the device, started by drag-in and by the copy-from-PC
            // menu entry.
            List<CopyStruct> listValue = obj as List<CopyStruct>;

            //线程创建复制设备文件
            FileHelper.CopyToDevice(listValue);
        }

        //找到下层的父句柄
        private Control GetParentWindow()
        {
            // Climbs parents until one has no parent. For a list inside a panel on a form this
            // returns the form; when the list itself has no parent it returns null, and every
            // caller checks for that before setting the cursor.
            Control ctrl = this.Parent;

            while (ctrl != null)
            {
                if (ctrl.Parent == null)
                    break;

                ctrl = ctrl.Parent;
            }

            return ctrl;
        }

        /// <summary>
        /// 查找一个目录或文件项，需要带有目录的全名
        /// </summary>
        /// <param name="strName"></param>
        /// <returns></returns>
        public FileItem FindFileItem(string FileName)
        {
            //先分解文件名，得到服务端最后一个文件名称
            string strName = System.IO.Path.GetFileName(FileName.TrimEnd('\\'));

            //再分解文件目录
            string strFolder = "\\";
            // The path is split into parent folder and last name after a trailing separator is
            // trimmed. For example, "\docs\" gives folder "\" and name "docs", and "\docs\a.txt"
            // gives "\docs" and "a.txt". The root "\" keeps "\" as its folder.
            if (FileName != "\\")
                strFolder = System.IO.Path.GetDirectoryName(FileName.TrimEnd('\\'));

            return FindFileItem(strFolder, strName);
        }
        /// <summary>
        /// 查找一个特定的文件项
        /// </summary>
        /// <param name="strFolder">指定的文件路径</param>
        /// <param name="strName">指定的文件夹或名称</param>
        /// <returns>找到特定的文件项或文件夹</returns>
        public FileItem FindFileItem(string strFolder, string strName)
        {
            // Only the cache is searched; nothing is read from the device, so a folder that was
            // never loaded always gives null. Subfolders are checked before files, so a folder
            // wins when both keys exist.
            strFolder = DirectoryDevice.UnifiedPath(strFolder);
            strName = strName.ToLower();

            if (cache.ContainsKey(strFolder))
            {
                if (cache[strFolder].Directorys.ContainsKey(strName))
                    return cache[strFolder].Directorys[strName];

                if (cache[strFolder].Files.ContainsKey(strName))
                    return cache[strFolder].Files[strName];
            }

            return null;
        }

        /// <summary>
        /// Returns the cached listing for a folder, or reads it from the device once and caches it.
        /// LoadList uses it for parent folders whose tree nodes must be rebuilt.
        /// </summary>
        private DirectoryAndFile LoadCache(string strPath)
        {
            DirectoryAndFile dirandfile = null;

            if (cache.ContainsKey(strPath))
            {
                dirandfile = cache[strPath];
            }
            else
            {
                List<FileItem> list = DirectoryDevice.GetDirectorysAndFiles(strPath);
                dirandfile = new DirectoryAndFile();
                foreach (FileItem item in list)
                {
                    if (item.IsFolder)
                    {
                        dirandfile.Directorys.Add(item.FileName.ToLower(), item);
                    }
                    else
                    {
                        dirandfile.Files.Add(item.FileName.ToLower(), item);
                    }
                }
                cache.Add(strPath, dirandfile);
            }

            return dirandfile;
        }

        private TreeNode AddItemNode(FileItem item, TreeNode ParentNode)
        {
            // Node key is item.Key, which the Find calls elsewhere search for. Tag holds the
            // lowercased full path, which treeView_AfterSelect hands to LoadListItem.
            TreeNode node = ParentNode.Nodes.Add(item.Key, item.FileName, "nd.Folder");
            node.Tag = item.FileFullPath.ToLower();
            node.SelectedImageKey = "nd.Folder_Open";

            // A dummy child makes the tree show an expand button. LoadList clears it when this
            // folder is shown and rebuilds the real children.
            if (item.SubDirectoryExist)
                node.Nodes.Add("loading...", "loading...", 1);

            // Folders with the Temporary attribute bit set get the card image instead of the
            // folder image.
            if ((item.FileAttributes & (int)System.IO.FileAttributes.Temporary) == (int)System.IO.FileAttributes.Temporary)
            {
                node.ImageKey = "nd.Card";
                node.SelectedImageKey = "nd.Card";
            }
            return node;
        }

        /// <summary>
        /// The four index fields start at -1 and are set here from the column keys. LoadList calls
        /// this before building rows, and the notification handlers' calls to AddItemList rely on
        /// an earlier load having done so.
        /// </summary>
        private void GetColumnsIndex()
        {
            if (this.Columns.ContainsKey("name"))
            {
                nameindex = this.Columns["name"].Index;
            }
            if (this.Columns.ContainsKey("size"))
            {
                sizeindex = this.Columns["size"].Index;
            }
            if (this.Columns.ContainsKey("type"))
            {
                typeindex = this.Columns["type"].Index;
            }
            if (this.Columns.ContainsKey("time"))
            {
                timeindex = this.Columns["time"].Index;
            }
        }
        private ListViewItem AddItemList(FileItem item)
        {
            return AddItemList(item, -1);
        }

        /// <summary>
        /// Reuses a row with the same key when one exists; otherwise inserts at insertIndex, or
        /// appends when it is -1.
        /// </summary>
        private ListViewItem AddItemList(FileItem item, int insertIndex)
        {
            return AddItemList(item, insertIndex, false);
        }

        private ListViewItem AddItemList(FileItem item, int insertIndex, bool bNewItem)
        {
            // Returns the row, or null when the filter hides the entry. bNewItem true always makes
            // a new row, which LoadList uses right after clearing Items.
            if (item.IsFolder)
            {
                //文件夹的几种影响类型
                string TypeValue = "文件夹";
                // Folders have the fixed type text "文件夹", so a non-empty filter shows folders only
                // when it equals that text.
                if (Filter != string.Empty && TypeValue != Filter)
                    return null;

                ListViewItem value = null;
                if (bNewItem == false && Items.ContainsKey(item.Key))
                {
                    value = Items[item.Key];
                }
                else
                {
                    if (insertIndex != -1)
                    {
                        value = Items.Insert(insertIndex, item.Key, item.FileName, "system.Folder");
                    }
                    else
                    {
                        value = Items.Add(item.Key, item.FileName, "system.Folder");
                    }

                    // After the label sub-item, one blank sub-item is added per column. With four
                    // columns a row has five sub-items, so every column index from GetColumnsIndex
                    // is in range.
                    for (int i = 0; i < this.Columns.Count; i++)
                    {
                        value.SubItems.Add(string.Empty);
                    }
                }

                // Tag holds the lowercased full path. GetSelectFileItem, MenuCut and the rename
                // handler map a row back to its cached FileItem through it.
                value.Tag = item.FileFullPath.ToLower();
                value.SubItems[typeindex].Text = TypeValue;
                value.SubItems[timeindex].Text = item.LastWriteTime.ToString("yyyy-MM-dd HH:mm:ss");
                return value;
            }

            //这里过滤文件扩展名
            string filetype = WindowsMobile.FileInfomation.GetFileTypeName(System.IO.Path.GetFileName(item.FileName));
            // Recorded before the filter test below, so hidden types still appear in FileTypeList.
            if (!FileTypeList.Contains(filetype))
            {
                FileTypeList.Add(filetype);
            }

            // A non-empty filter is compared with the file's type name, not with its extension.
            if (Filter != string.Empty && filetype != Filter)
                return null;

            // Icons are keyed by lowercase extension, and "nd.empty" is used when there is no
            // extension. Each key's icon is fetched once per image list and then reused for every
            // file with that extension.
            string strKey = System.IO.Path.GetExtension(item.FileName).ToLower();
            if (string.IsNullOrEmpty(strKey))
                strKey = "nd.empty";

            if (LargeImageList != null || SmallImageList != null)
            {
                if (LargeImageList != null && !LargeImageList.Images.ContainsKey(strKey))
                    LargeImageList.Images.Add(strKey, WindowsMobile.FileInfomation.GetFileIcon(item.FileName, false));

                if (SmallImageList != null && !SmallImageList.Images.ContainsKey(strKey))
                    SmallImageList.Images.Add(strKey, WindowsMobile.FileInfomation.GetFileIcon(item.FileName, true));
            }

            ListViewItem value2 = null;
            // Same reuse-or-insert rule as for folders above, using the icon key of the extension.
            if (bNewItem == false && Items.ContainsKey(item.Key))
            {
                value2 = Items[item.Key];
            }
            else
            {
                if (insertIndex != -1)
                {
                    value2 = Items.Insert(insertIndex, item.Key, item.FileName, strKey);
                }
                else
                {
                    value2 = Items.Add(item.Key, item.FileName, strKey);
                }

                for (int i = 0; i < this.Columns.Count; i++)
                {
                    value2.SubItems.Add(string.Empty);
                }
            }

            value2.Tag = item.FileFullPath.ToLower();
            // Text colour is chosen from the name, and the size cell is formatted by FileUnify.
            value2.ForeColor = FileUnify.GetColor(item.FileName);
            value2.SubItems[sizeindex].Text = FileUnify.GetSize(item.FileSize);

            // When no type name is known, the type falls back to the upper-case extension plus
            // "文件". For example, "a.log" shows "LOG文件".
            string typevalue = WindowsMobile.FileInfomation.GetFileTypeName(System.IO.Path.GetFileName(item.FileName));
            if (typevalue.Length <= 0)
                typevalue = System.IO.Path.GetExtension(item.FileName).TrimStart('.').ToUpper() + "文件";

            value2.SubItems[typeindex].Text = typevalue;
            value2.SubItems[timeindex].Text = item.LastWriteTime.ToString("yyyy-MM-dd HH:mm:ss");
            return value2;
        }

        /// <summary>
        /// Shows ThisPath. It first makes sure the tree holds nodes down to that folder, then takes
        /// the listing from the cache or the device, rebuilds the folder's tree children and all
        /// rows, and starts the folder-size thread when needed. Tag is set to the folder at the
        /// end.
        /// </summary>
        private DirectoryAndFile LoadList()
        {
            string curMobilePath = "";
            //此段代码是加载TreeView树
            if ((this.treeView != null) && (this.ParentNode != null))
            {
                //创建一个默认的顶级节点
                string strMobilePath = ThisPath.Substring(DefaultPath.Length).TrimEnd('\\');
                // Folder names between the root and the shown folder. For example, root "\" and
                // ThisPath "\a\b\" give ["a","b"].
                string[] Mobiles = strMobilePath.Split(new char[] { '\\' }, StringSplitOptions.RemoveEmptyEntries);

                curMobilePath = DefaultPath.ToLower();
                TreeNode currentnode = this.ParentNode;
                string bakPath = string.Empty;
                // Runs one more time than there are names: first for the root, then once per name.
                // With ["a","b"] it looks for "\", "\a\" and "\a\b\" in turn, adding the next name
                // to curMobilePath after each node it finds.
                for (int i = 0; i <= Mobiles.Length; i++)
                {
                    TreeNode[] nodeArray = treeView.Nodes.Find(curMobilePath, true);
                    if (nodeArray.Length > 0)
                    {
                        currentnode = nodeArray[0];
                        bakPath = curMobilePath;

                        if (i != Mobiles.Length)
                        {
                            curMobilePath += Mobiles[i] + "\\";
                        }
                    }
                    else
                    {
                        // When a node is missing, the last node found is rebuilt from its folder's
                        // listing, which creates the missing child, and the lookup below is tried
                        // once more.
                        if ((currentnode != null) && (!string.IsNullOrEmpty(bakPath)))
                        {
                            currentnode.Nodes.Clear();
                            DirectoryAndFile parentDirAndFile = LoadCache(bakPath);
                            foreach (KeyValuePair<string, FileItem> item in parentDirAndFile.Directorys)
                            {
                                AddItemNode(item.Value, currentnode);
                            }

                            // BeforeExpand is detached while the node is expanded, because its
                            // handler selects the node, and selecting loads that folder in the
                            // middle of this load.
                            this.treeView.BeforeExpand -= new System.Windows.Forms.TreeViewCancelEventHandler(this.treeView_BeforeExpand);
                            currentnode.Expand();
                            this.treeView.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeView_BeforeExpand);

                            // Lets the tree repaint as each level is filled in.
                            Application.DoEvents();
                        }

                        nodeArray = treeView.Nodes.Find(curMobilePath, true);
                        if (nodeArray.Length > 0)
                        {
                            currentnode = nodeArray[0];
                            bakPath = curMobilePath;

                            if (i != Mobiles.Length)
                            {
                                curMobilePath += Mobiles[i] + "\\";
                            }
                        }
                    }
                }
            }

            //粘贴的变量
            bool bPaste = false;
            // Set when a pending cut was taken from this folder, so those entries are drawn faded
            // again after a reload.
            if (pasteCache != null && pasteCache.IsCut && pasteCache.Path == ThisPath.ToLower())
                bPaste = true;

            DirectoryAndFile list = null;
            //添加本地的缓存网络请求
            if (cache.ContainsKey(ThisPath))
            {
                list = cache[ThisPath];
            }
            else
            {
                // A folder is read from the device only on its first load. Later loads reuse the
                // cached listing, which the change notifications keep up to date.
                List<FileItem> value = DirectoryDevice.GetDirectorysAndFiles(ThisPath);
                list = new DirectoryAndFile();
                foreach (FileItem item in value)
                {
                    if (item.IsFolder)
                    {
                        list.Directorys.Add(item.FileName.ToLower(), item);
                    }
                    else
                    {
                        list.Files.Add(item.FileName.ToLower(), item);
                    }
                }

                cache.Add(ThisPath, list);
            }

            TreeNode currentNode = null;
            //反向找到匹配到当前目录下面的所有节点
            if (this.treeView != null && this.ParentNode != null)
            {
                TreeNode[] nodeArray = treeView.Nodes.Find(ThisPath, true);//注意可能有多个节点
                if (nodeArray.Length > 0)
                {
                    currentNode = nodeArray[0];
                    // The node's children are rebuilt below from the cache, which also drops the
                    // "loading..." placeholder. Removing a selected child moves the selection,
                    // which must not load another folder.
                    this.treeView.AfterSelect -= new System.Windows.Forms.TreeViewEventHandler(this.treeView_AfterSelect);
                    currentNode.Nodes.Clear();
                    this.treeView.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeView_AfterSelect);
                }
            }

            //加载
            Items.Clear();
            // Painting of the tree and the list is suspended until EndUpdate, after all rows and
            // nodes are added.
            if (treeView != null)
                treeView.BeginUpdate();

            BeginUpdate();


            //目录文件夹大小
            StringCollection FolderCollection = new StringCollection();
            // Must run before AddItemList, which writes into the sub-items at these indexes.
            GetColumnsIndex();

            //首先遍历文件夹，然后遍历文件
            foreach (KeyValuePair<String, FileItem> pair in list.Directorys)
            {
                FileItem item = pair.Value;

                if (currentNode != null)
                {
                    // Rebuilds the current node's children, which were cleared above, from the
                    // same listing as the rows.
                    AddItemNode(item, currentNode);
                }

                ListViewItem objItem = AddItemList(item, -1, true);

                if (objItem != null)
                {
                    // A folder size already computed is shown at once; other folders are queued
                    // for the background size thread.
                    if (fileStructCache.ContainsKey(item.FileFullPath.ToLower()))
                    {
                        objItem.SubItems[sizeindex].Text = FileUnify.GetSize(fileStructCache[item.FileFullPath.ToLower()].FilesSize);
                    }
                    else
                    {
                        FolderCollection.Add(item.FileFullPath);
                    }

                    if (bPaste && pasteCache.FileArray.Contains(item) == true)
                    {
                        SetTransparentImage(objItem, item);
                    }
                }
            }

            // Sizes are computed only in Details view, where the size column is visible, and only
            // when a folder is not yet in fileStructCache.
            if (FolderCollection.Count > 0 && View == System.Windows.Forms.View.Details)
            {
                Thread thread = new Thread(new ParameterizedThreadStart(ThreadFolderSize));
                thread.Start(FolderCollection);
            }

            //下面是枚举文件
            foreach (KeyValuePair<String, FileItem> pair in list.Files)
            {
                FileItem item = pair.Value;

                ListViewItem objItem = AddItemList(item, -1, true);

                if (objItem != null)
                {
                    if (bPaste && pasteCache.FileArray.Contains(item) == true)
                    {
                        SetTransparentImage(objItem, item);
                    }
                }
            }

            // Tag is updated only after all rows are built. Change notifications compare their
            // folder with it to decide whether to touch the rows.
            Tag = ThisPath.ToLower();
            if (treeView != null)
                treeView.EndUpdate();

            EndUpdate();

            //展开文件夹
            if (currentNode != null)
            {
                // Expanding and selecting the current node run with BeforeExpand and AfterSelect
                // detached, so neither one starts another LoadListItem.
                this.treeView.BeforeExpand -= new System.Windows.Forms.TreeViewCancelEventHandler(this.treeView_BeforeExpand);
                currentNode.Expand();
                this.treeView.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeView_BeforeExpand);

                this.treeView.AfterSelect -= new System.Windows.Forms.TreeViewEventHandler(this.treeView_AfterSelect);
                treeView.SelectedNode = currentNode;
                this.treeView.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeView_AfterSelect);
            }

            return list;
        }

        /// <summary>
        /// Worker-thread body: asks FileHelper for the size of each queued folder, then hands the
        /// results to SetFolderSize.
        /// </summary>
        private void ThreadFolderSize(object obj)
        {
            StringCollection FolderCollection = obj as StringCollection;
            List<FileStructItem> list = FileHelper.GetPathInfo(FolderCollection);
            SetFolderSize(list);
        }

        private void SetFolderSize(List<FileStructItem> folderList)
        {
            //强制等待界面被加载出来
            if (InvokeRequired)
            {
                // Results come from the worker thread and are posted to the UI thread with
                // BeginInvoke before the cache or the rows are touched.
                SetFolderSizeDelegate objDelegate = new SetFolderSizeDelegate(this.SetFolderSize);
                object[] args = new object[] { folderList };
                BeginInvoke(objDelegate, args);
                return;
            }

            foreach (FileStructItem func in folderList)
            {
                // The cache is keyed by the lowercased path, and a new result replaces the old
                // one. The size cell is updated only when a row has that key and a size column
                // exists; otherwise only the cache changes, and LoadList and MenuProperty read it
                // later.
                string strKey = func.Path.ToLower();
                if (fileStructCache.ContainsKey(strKey))
                {
                    fileStructCache.Remove(strKey);
                }

                fileStructCache.Add(strKey, func);

                if (Items.ContainsKey(strKey) && Items.ContainsKey(strKey) && this.Columns.ContainsKey("size"))
                {
                    Items[strKey].SubItems[this.Columns["size"].Index].Text = FileUnify.GetSize(func.FilesSize);
                }
            }
        }

        /// <summary>
        /// 获取设备的绑定值
        /// </summary>
        public TreeView BindingTreeView
        {
            get
            {
                return this.treeView;
            }
            set
            {
                // Binding a tree clears it and adds one root node for the current path, labelled
                // from the resource string. It then attaches the handlers that link tree selection
                // and expansion to LoadListItem.
                this.treeView = value;

                if (this.treeView != null)
                {
                    this.treeView.Nodes.Clear();
                    this.ParentNode = this.treeView.Nodes.Add(ThisPath, Resource.GetInstance().GetString("MobileFolderBrowserDialog.Mobile"), 0);
                    this.ParentNode.Tag = this.ThisPath;

                    //添加系统树反向展开响应事件
                    this.treeView.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeView_BeforeExpand);
                    this.treeView.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeView_AfterSelect);
                    this.treeView.BeforeLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.treeView_BeforeLabelEdit);
                    this.treeView.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.treeView_AfterLabelEdit);
                }
            }
        }

        /// <summary>
        /// 在树状视图中开始编辑名称
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void treeView_BeforeLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            return;
        }

        private void treeView_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            return;
        }

        /// <summary>
        /// Select反向查找当前选择的节点并展开当前节点
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void treeView_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // Selecting a node loads the folder in its Tag. Exceptions are written to the console
            // and not passed on.
            try
            {
                LoadListItem(e.Node.Tag as string);
            }
            catch (Exception ex)
            {
                System.Console.WriteLine(ex.Message);
                return;
            }
        }

        /// <summary>
        /// 反向查找当前节点展开
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void treeView_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            //添加相应的选择事件
            if (treeView.SelectedNode != e.Node)
            {
                // Expanding a node selects it, and through treeView_AfterSelect that also shows
                // its contents. LoadList detaches this handler whenever it expands nodes itself.
                treeView.SelectedNode = e.Node;
            }
        }

        /// <summary>
        /// 此界面里面的快捷菜单
        /// </summary>
        public ContextMenuStrip BindingMenuStrip
        {
            get
            {
                if (bindmenu == null)
                {
                    // The setter is used so that the new menu is filled with the standard items.
                    BindingMenuStrip = new ContextMenuStrip();
                }
                return bindmenu;
            }
            set
            {
                // Items are appended to the given menu. Each item's Tag is its lowercased key, for
                // example "createFolder" becomes "createfolder", which is the form MenuItemEnabled
                // and item_Click switch on.
                bindmenu = value;

                AddMenuItem("#打开", "open", true, bindmenu);
                AddMenuItem("#在设备上打开", "deviceopen", true, bindmenu);
                AddMenuLine(bindmenu);

                AddMenuItem("#拷贝到电脑", "copyfromdevice", true, bindmenu);
                AddMenuItem("#从电脑拷贝", "copytodevice", true, bindmenu);
                AddMenuLine(bindmenu);
                AddMenuItem("#剪切", "cut", true, bindmenu);
                AddMenuItem("#复制", "copy", true, bindmenu);
                AddMenuItem("#粘贴", "paste", true, bindmenu);
                AddMenuLine(bindmenu);
                AddMenuItem("#创建快捷方式", "shortcut", true, bindmenu);
                AddMenuItem("#删除", "delete", true, bindmenu);
                AddMenuItem("#重命名", "rename", true, bindmenu);
                AddMenuLine(bindmenu);
                AddMenuItem("#新建文件夹", "createFolder", true, bindmenu);
                AddMenuLine(bindmenu);
                AddMenuItem("#属性", "property", true, bindmenu);
            }
        }

        private ToolStripItem AddMenuItem(string Name, string Tag, bool bEnabled, ContextMenuStrip menu)
        {
            ToolStripItem item = menu.Items.Add(Name);
            item.Tag = Tag.ToLower();
            item.Enabled = bEnabled;
            item.Click += new System.EventHandler(this.item_Click);
            return item;
        }

        /// <summary>
        /// Separators have no Tag, so the enable and click switches skip them.
        /// </summary>
        private ToolStripSeparator AddMenuLine(ContextMenuStrip menu)
        {
            ToolStripSeparator line = new ToolStripSeparator();
            line.AutoSize = true;
            menu.Items.Add(line);
            return line;
        }

        /// <summary>
        /// Sets each item's Enabled state from the current selection just before the menu opens.
        /// With rows selected, actions on items are offered and folder actions are not; with none
        /// selected it is the other way round.
        /// </summary>
        private bool MenuItemEnabled(ContextMenuStrip menu)
        {
            if (SelectedItems.Count > 0)
            {
                foreach (ToolStripItem item in menu.Items)
                {
                    if (item.Tag != null)
                    {
                        string tag = item.Tag as string;
                        switch (tag)
                        {
                            case "open":
                            case "deviceopen":
                                // Actions on a single item stay enabled only when exactly one row
                                // is selected.
                                item.Enabled = (SelectedItems.Count == 1);
                                break;
                            case "copyfromdevice":
                                item.Enabled = true;
                                break;
                            case "copytodevice":
                                item.Enabled = false;
                                break;
                            case "cut":
                                item.Enabled = true;
                                break;
                            case "copy":
                                item.Enabled = true;
                                break;
                            case "paste":
                                item.Enabled = false;
                                break;
                            case "shortcut":
                                item.Enabled = (SelectedItems.Count == 1);
                                break;
                            case "delete":
                                item.Enabled = true;
                                break;
                            case "rename":
                                item.Enabled = (SelectedItems.Count == 1);
                                break;
                            case "property":
                                item.Enabled = true;
                                break;
                            case "createfolder":
                                item.Enabled = false;
                                break;
                        }
                    }
                }
            }
            else if (SelectedItems.Count == 0)
            {
                foreach (ToolStripItem item in menu.Items)
                {
                    if (item.Tag != null)
                    {
                        string tag = item.Tag as string;
                        switch (tag)
                        {
                            case "open":
                            case "deviceopen":
                                item.Enabled = false;
                                break;
                            case "copyfromdevice":
                                item.Enabled = false;
                                break;
                            case "copytodevice":
                                item.Enabled = true;
                                break;
                            case "cut":
                                item.Enabled = false;
                                break;
                            case "copy":
                                item.Enabled = false;
                                break;
                            case "paste":
                                // Paste is enabled for a pending copy, or for a pending cut that
                                // has not yet been pasted. This is the same test MenuPaste makes
                                // before it does anything.
                                if (pasteCache != null && (!pasteCache.IsCut || ((pasteCache.IsCut && !pasteCache.IsPaste))))
                                {
                                    //复制状态没什么问题
                                    //剪切状态，可能是同一个目录下面的剪切
                                    item.Enabled = true;
                                }
                                else
                                {
                                    item.Enabled = false;
                                }
                                break;
                            case "shortcut":
                                item.Enabled = false;
                                break;
                            case "delete":
                                item.Enabled = false;
                                break;
                            case "rename":
                                item.Enabled = false;
                                break;
                            case "property":
                                item.Enabled = true;
                                break;
                            case "createfolder":
                                item.Enabled = true;
                                break;

                        }
                    }
                }
            }
            else
            {
                return false;
            }
            return true;
        }

        #region 快捷菜单处理
        private void FileListView_MouseUp(object sender, MouseEventArgs e)
        {
            // The menu opens only on a right-button release, at the mouse position in this
            // control's coordinates, after its items have been enabled or disabled.
            if (e.Button == MouseButtons.Right && MenuItemEnabled(BindingMenuStrip))
            {
                BindingMenuStrip.Show(this, new System.Drawing.Point(e.X, e.Y));
            }
        }

        private void item_Click(object sender, EventArgs e)
        {
            // Dispatches on the lowercased Tag that AddMenuItem stored.
            ToolStripItem item = sender as ToolStripItem;

            if (item.Tag != null)
            {
                string tag = item.Tag as string;
                switch (tag)
                {
                    case "open":
                        MenuOpenFile();
                        break;
                    case "deviceopen":
                        MenuDeviceOpenFile();
                        break;
                    case "copyfromdevice":
                        MenuCopyFromDevice();
                        break;
                    case "copytodevice":
                        MenuCopyToDevice();
                        break;
                    case "cut":
                        MenuCut();
                        break;
                    case "copy":
                        MenuCopy();
                        break;
                    case "paste":
                        MenuPaste();
                        break;
                    case "shortcut":
                        MenuCreateChortcut();
                        break;
                    case "delete":
                        MenuDeleteFile();
                        break;
                    case "rename":
                        MenuRenameFile();
                        break;
                    case "property":
                        MenuProperty();
                        break;
                    case "createfolder":
                        MenuCreateFolder();
                        break;

                }
            }
        }

        private void FileListView_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                // A left double-click opens the entry exactly like the Open menu item.
                MenuOpenFile();
            }
        }

        private List<FileItem> GetSelectFileItem()
        {
            List<FileItem> list = new List<FileItem>();

            foreach (ListViewItem lvitem in SelectedItems)
            {
                // Each selected row's name comes from its Tag path and its folder from the list's
                // Tag. Only entries found in the cache are returned, so the list can be shorter
                // than the selection.
                string name = System.IO.Path.GetFileName((lvitem.Tag as string).TrimEnd('\\'));
                string Folder = this.Tag as string;
                if (!string.IsNullOrEmpty(name) && !string.IsNullOrEmpty(Folder))
                {
                    FileItem item = FindFileItem(Folder, name);
                    if (item != null)
                    {
                        list.Add(item);
                    }
                }
            }
            return list;
        }

        /// <summary>
        /// 打开文件
        /// </summary>
        public void MenuOpenFile()
        {
            // Acts only on a single selected entry: a folder is loaded into the list, and a device
            // shortcut to a folder is followed. A file is copied to a local temp folder, opened,
            // and copied back if changed.
            List<FileItem> listitem = GetSelectFileItem();
            if (listitem.Count == 1)
            {
                FileItem item = listitem[0];
                if (item.IsFolder)
                {
                    LoadListItem(item.FileFullPath);
                    return;
                }

                //这里检测Windows快捷方式打开
                if (System.IO.Path.GetExtension(item.FileName).ToLower() == ".lnk")
                {
                    string openPath;
                    try
                    {
                        // Takes the first quoted part of the shortcut's target text as the path.
                        // For example, "\"\My Documents\Photos\"" gives \My Documents\Photos; text
                        // without quotes is used whole. If the path is not an existing folder, or
                        // reading it throws, the shortcut file itself is opened below.
                        openPath = Device.Instance.RAPI.GetDeviceShortcutTarget(item.FileFullPath);
                        int start = openPath.IndexOf("\"");
                        if (start != -1)
                        {
                            openPath = openPath.Substring(start + 1);

                            int end = openPath.IndexOf("\"");
                            if (end != -1)
                            {
                                openPath = openPath.Substring(0, end);
                            }
                        }

                        if (!string.IsNullOrEmpty(openPath) && WindowsMobile.DirectoryDevice.Exists(openPath))
                        {
                            this.LoadListItem(openPath);
                            return;
                        }
                    }
                    catch
                    {

                    }
                }

                //这里定义二进制数据包和ZIP快捷方式打开
                if (System.IO.Path.GetExtension(item.FileName).ToLower() == ".ndz")
                {
                    // Files with these two extensions never go to the temp copy: the first opens
                    // in the reader form, the second only shows a message.
                    WindowsCommon.Files.NDZReaderForm NDZForm = new WindowsCommon.Files.NDZReaderForm(item.FileFullPath);
                    NDZForm.Show();
                    return;
                }
                else if (System.IO.Path.GetExtension(item.FileName).ToLower() == ".ndb")
                {
                    System.Windows.Forms.MessageBox.Show(Resource.GetInstance().GetString("FileManage.Message.OpenFail"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                //这里处理需要拷贝文件
                string strFilePath = WindowsComputer.ComputerFolder.Temp + item.FileName;

                try
                {
                    // Any old temp copy is removed first; a failure here is ignored.
                    System.IO.File.Delete(strFilePath);
                }
                catch { }

                // Copies synchronously on the UI thread before the file is opened.
                FileHelper.CopyFromDevice(item.FileFullPath, strFilePath);
                Application.DoEvents();

                //这里处理需要打开文件, 检测是否可以打开
                if (System.IO.File.Exists(strFilePath))
                {
                    //Windows下面打开
                    System.IO.FileInfo fileInfo = new System.IO.FileInfo(strFilePath);
                    // The write time before opening is kept so that an edit can be detected after
                    // the program exits.
                    DateTime times = fileInfo.LastWriteTime;

                    Process process;
                    try
                    {
                        // Opens the file with its associated program. Process.Start can return
                        // null when no new process is started, which skips the wait and the
                        // copy-back below.
                        process = System.Diagnostics.Process.Start(strFilePath);
                    }
                    catch
                    {
                        // Files with no associated program open in Notepad; the path is quoted, as it can hold spaces.
                        process = System.Diagnostics.Process.Start("notepad.exe", "\"" + strFilePath + "\"");
                    }

                    //挂起等待退出
                    if (process != null)
                    {
                        // Blocks the UI thread until the opened program exits.
                        process.WaitForExit();
                        System.IO.FileInfo fileInfo2 = new System.IO.FileInfo(strFilePath);

                        //测试是否文件被修改
                        if (process.ExitCode == 0 && times != fileInfo2.LastWriteTime)
                        {
                            // Offered only when the program exited with code 0 and the file's
                            // write time changed; on Yes the local copy goes back over the device
                            // file.
                            string strMsg = string.Empty;
                            strMsg = string.Format(Resource.GetInstance().GetString("FileManage.Message.IsSave"), System.IO.Path.GetFileName(strFilePath));
                            if (DialogResult.Yes == MessageBox.Show(strMsg, Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Question))
                            {
                                //如果修改则进行回拷操作
                                FileHelper.CopyToDevice(strFilePath, item.FileFullPath);
                            }
                        }


                        //不管怎样都进行立刻删除操作
                        try
                        {
                            // The temp copy is removed whether or not it was copied back; a
                            // failure is ignored.
                            System.IO.File.Delete(strFilePath);
                        }
                        catch { }
                    }
                }
            }
        }

        /// <summary>
        /// 打开设备文件
        /// </summary>
        public void MenuDeviceOpenFile()
        {
            List<FileItem> listitem = GetSelectFileItem();
            if (listitem.Count == 1)
            {
                FileItem item = listitem[0];
                // Asks the device to open the file itself; the result is not used.
                if (FileDevice.Shell(item.FileFullPath))
                { }
            }
        }

        //PandaReader软件安装检测
        private bool PandaReaderInstalled()
        {
            // Reads the device registry: the value named default under the key, decoded as UTF-16
            // text, must contain the expected executable path. Only the first value with that name
            // is checked.
            bool Installed = false;

            //远程检测软件安装状态，Pandareader是否安装
            WindowsMobile.RegistryKey key = new WindowsMobile.RegistryKey(WindowsMobile.Registry.LocalMachine, @"\Software\PriviZo\Panda Reader\", WindowsMobile.RegistryType.KEY_READ);
            foreach (KeyValuePair<string, ValueItem> pair in key.ValueCollection)
            {
                if (pair.Key == "default")
                {
                    string strValue = System.Text.Encoding.Unicode.GetString(pair.Value.ValueData).Trim();
                    if (strValue.IndexOf(@"\PriviZo\Panda Reader\Panda Reader.exe") >= 0)
                    {
                        Installed = true;
                    }
                    break;
                }
            }

            return Installed;
        }

        private void MenuCopyFromDevice()
        {
            List<FileItem> listitem = GetSelectFileItem();
            if (listitem.Count > 0)
            {
                FolderBrowserDialog dlg = new FolderBrowserDialog();
                if (DialogResult.OK == dlg.ShowDialog())
                {
                    // Exactly one separator ends up between folder and name: "C:\Work" becomes
                    // "C:\Work\", and "C:\" stays "C:\".
                    string strFolder = dlg.SelectedPath.TrimEnd('\\') + "\\";
                    List<WindowsMobile.CopyStruct> listValue = new List<WindowsMobile.CopyStruct>();
                    foreach (WindowsMobile.FileItem item in listitem)
                    {
                        listValue.Add(new CopyStruct(item.FileFullPath, strFolder + item.FileName));
                    }

                    // Copies from the device run on a worker thread, so the dialog closes at once.
                    Thread thread = new Thread(new ParameterizedThreadStart(ThreadCopyFromDevice));
                    thread.Start(listValue);
                }
            }
        }

        private void MenuCopyToDevice()
        {
            // Files picked on the PC are copied into the folder held in Tag; nothing happens while
            // no folder has been shown.
            string strFolder = this.Tag as string;
            if (!string.IsNullOrEmpty(strFolder))
            {
                OpenFileDialog dlg = new OpenFileDialog();
                dlg.Multiselect = true;
                if (DialogResult.OK == dlg.ShowDialog())
                {
                    List<WindowsMobile.CopyStruct> listValue = new List<WindowsMobile.CopyStruct>();
                    foreach (string name in dlg.FileNames)
                    {
                        listValue.Add(new CopyStruct(name, strFolder + System.IO.Path.GetFileName(name.TrimEnd('\\'))));
                    }

                    Thread thread = new Thread(new ParameterizedThreadStart(ThreadCopyToDevice));
                    thread.Start(listValue);
                }
            }
        }

        /// <summary>
        /// 设置图片的透明度
        /// </summary>
        private bool SetTransparentImage(ListViewItem objItem, FileItem item)
        {
            // Switches a row to a faded icon keyed by its icon key plus ".Transparent". A row that
            // is already faded is left alone, and the faded icon is added to each image list only
            // once.
            if (LargeImageList != null || SmallImageList != null)
            {
                if (objItem.ImageKey.IndexOf(".Transparent") != -1)
                    return true;
                string Key = objItem.ImageKey + ".Transparent";
                if (LargeImageList != null && !LargeImageList.Images.ContainsKey(Key))
                    LargeImageList.Images.Add(Key, WindowsMobile.FileInfomation.GetFileTransparentIcon(item.FileName, false));
                if (SmallImageList != null && !SmallImageList.Images.ContainsKey(Key))
                    SmallImageList.Images.Add(Key, WindowsMobile.FileInfomation.GetFileTransparentIcon(item.FileName, false));
                objItem.ImageKey = Key;
            }
            return true;
        }

        private void MenuCut()
        {
            List<FileItem> list = new List<FileItem>();

            string currentPath = this.Tag as string;
            // A pending cut from this folder is shown as faded rows, so all rows are restored
            // first, before the new selection is faded.
            if (pasteCache != null && pasteCache.IsCut && pasteCache.Path == currentPath)
            {
                foreach (ListViewItem item in this.Items)
                {
                    if (item.ImageKey.IndexOf(".Transparent") != -1)
                        item.ImageKey = item.ImageKey.Replace(".Transparent", string.Empty);
                }
            }

            FileItem finditem;
            foreach (ListViewItem lvitem in SelectedItems)
            {
                // The row's Tag holds the full path, so the single-argument FindFileItem splits it
                // into folder and name.
                finditem = FindFileItem(lvitem.Tag as string);
                if (finditem != null)
                {
                    list.Add(finditem);
                    SetTransparentImage(lvitem, finditem);
                }
            }

            // The clipboard is replaced only when at least one selected row was found in the
            // cache; otherwise the previous cut or copy stays pending.
            if (list.Count > 0)
            {
                pasteCache = new PasteStruct();
                pasteCache.IsCut = true;
                pasteCache.IsPaste = false;
                pasteCache.Path = this.Tag as string;
                pasteCache.FileArray = list;
            }
        }

        private void MenuCopy()
        {
            string currentPath = this.Tag as string;
            // Copying replaces any pending cut, so faded rows from a cut in this folder are shown
            // normally again; copied rows are not faded.
            if (pasteCache != null && pasteCache.IsCut && pasteCache.Path == currentPath)
            {
                foreach (ListViewItem item in this.Items)
                {
                    if (item.ImageKey.IndexOf(".Transparent") != -1)
                        item.ImageKey = item.ImageKey.Replace(".Transparent", string.Empty);
                }
            }

            List<FileItem> list = GetSelectFileItem();
            if (list.Count > 0)
            {
                pasteCache = new PasteStruct();
                pasteCache.IsCut = false;
                pasteCache.IsPaste = false;
                pasteCache.Path = this.Tag as string;
                pasteCache.FileArray = list;
            }
        }

        private void MenuPaste()
        {
            string currentPath = this.Tag as string;
            // Runs for a pending copy, or for a cut that has not yet been pasted. Moves and copies
            // go through DirectoryDevice and FileDevice, and the rows are not reloaded here.
            if (pasteCache != null && !(pasteCache.IsCut && pasteCache.IsPaste))
            {
                //反向找到父级控件
                Control ctrl = GetParentWindow();
                if (ctrl != null)
                    ctrl.Cursor = Cursors.WaitCursor;

                foreach (FileItem fileitem in pasteCache.FileArray)
                {
                    if (pasteCache.IsCut)
                    {
                        // Pasting a cut back into its own folder moves nothing and only removes
                        // the faded icon. For example, cutting "\docs\a.txt" and pasting into
                        // "\docs\" gives equal paths.
                        if (fileitem.FileFullPath.TrimEnd('\\').ToLower() == (currentPath + fileitem.FileName).ToLower())
                        {
                            ListViewItem listitem = FindItemWithText(fileitem.FileName);
                            if (listitem != null)
                            {
                                listitem.ImageKey = listitem.ImageKey.Replace(".Transparent", string.Empty);
                            }
                        }
                        else if (fileitem.IsFolder)
                        {
                            DirectoryDevice.Move(fileitem.FileFullPath, currentPath + fileitem.FileName);
                        }
                        else
                        {
                            FileDevice.Move(fileitem.FileFullPath, currentPath + fileitem.FileName);
                        }
                    }
                    else
                    {
                        string orgPath = fileitem.FileFullPath.TrimEnd('\\');
                        string destPath = currentPath.TrimEnd('\\').ToLower();

                        // Refuses to copy a folder into itself, for example "\docs" pasted while
                        // "\docs\" is shown, and stops the whole paste after the message.
                        if (destPath == orgPath.TrimEnd('\\').ToLower())
                        {
                            MessageBox.Show(String.Format(Resource.GetInstance().GetString("FileManage.PasteError"), orgPath), Resource.GetInstance().GetString("FileManage.CopyError"), MessageBoxButtons.OK, MessageBoxIcon.Error);

                            ctrl.Cursor = Cursors.Default;
                            return;
                        }

                        string newfilepath = currentPath + fileitem.FileName;
                        string newfilename = "";

                        //目的文件位置与原文件位置相同,则生成一个新名字的文件
                        if (orgPath.ToLower() == newfilepath.ToLower())
                        {
                            // Copying into the source folder picks a free name by adding the
                            // duplicate text and "(2)", "(3)" and so on. For a file the counter
                            // goes before the extension: "a.txt" is tried as "a" + text +
                            // "(2).txt" first.
                            int i = 2;

                            while (true)
                            {
                                if (fileitem.IsFolder)
                                {
                                    newfilename = fileitem.FileName + Resource.GetInstance().GetString("FilesForm.Message.Duplicate") + "(" + i + ")";

                                    if (!DirectoryDevice.Exists(currentPath + newfilename))
                                        break;
                                }
                                else
                                {
                                    newfilename = System.IO.Path.GetFileNameWithoutExtension(fileitem.FileName) + Resource.GetInstance().GetString("FilesForm.Message.Duplicate") + "(" + i + ")" + System.IO.Path.GetExtension(fileitem.FileName);

                                    if (!FileDevice.Exists(currentPath + newfilename))
                                        break;
                                }

                                i++;
                            }

                            if (fileitem.IsFolder)
                            {
                                DirectoryDevice.Copy(fileitem.FileFullPath, currentPath + newfilename);
                            }
                            else
                            {
                                FileDevice.Copy(fileitem.FileFullPath, currentPath + newfilename);
                            }
                        }
                        else if (fileitem.IsFolder)
                        {
                            DirectoryDevice.Copy(fileitem.FileFullPath, currentPath + fileitem.FileName);
                        }
                        else
                        {
                            FileDevice.Copy(fileitem.FileFullPath, currentPath + fileitem.FileName);
                        }
                    }
                }
                // Marks the paste as done, which blocks a second paste of a cut but not of a copy.
                pasteCache.IsPaste = true;

                //恢复鼠标状态
                if (ctrl != null)
                    ctrl.Cursor = Cursors.Default;
            }
        }

        private void MenuCreateChortcut()
        {
            List<FileItem> list = GetSelectFileItem();
            if (list.Count == 1)
            {
                FileItem item = list[0];
                // The shortcut is made beside the item, named from the resource prefix, a space,
                // the file name and ".lnk". For example, "\docs\a.txt" gives "\docs\" + prefix + "
                // a.txt.lnk", whose target is the quoted full path.
                string strName = System.IO.Path.GetDirectoryName(item.FileFullPath.TrimEnd('\\')).TrimEnd('\\') + "\\" + Resource.GetInstance().GetString("FilesForm.Message.Pointing") + " " + item.FileName + ".lnk";

                try
                {
                    Device.Instance.RAPI.CreateDeviceShortcut(strName, "\"" + item.FileFullPath + "\"");
                }
                catch
                {
                    MessageBox.Show(Resource.GetInstance().GetString("FileManage.Message.CreatChortcutFail"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
            }
        }

        /// <summary>
        /// 删除文件
        /// </summary>
        public void MenuDeleteFile()
        {
            List<FileItem> list = GetSelectFileItem();
            // Nothing is deleted unless the user confirms with OK.
            if (list.Count > 0 && DialogResult.OK == MessageBox.Show(Resource.GetInstance().GetString("FilesForm.Message.IsDeletingSelect"), Resource.GetInstance().GetString("FilesForm.Message.CheckDelete"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1))
            {
                //反向找到父级控件
                Control ctrl = GetParentWindow();
                if (ctrl != null)
                    ctrl.Cursor = Cursors.WaitCursor;

                List<string> fileList = new System.Collections.Generic.List<string>();

                foreach (FileItem item in list)
                {
                    fileList.Add(item.FileFullPath);
                }
                // FileHelper.Delete returns the paths it removed. Any requested path missing from
                // that result is listed in the failure message below.
                List<string> fileList2 = WindowsMobile.FileHelper.Delete(fileList);

                //恢复鼠标状态
                if (ctrl != null)
                    ctrl.Cursor = Cursors.Default;

                if (fileList2.Count != fileList.Count)
                {
                    string strMsg = Resource.GetInstance().GetString("FileManage.Message.DeleteFail");
                    foreach (string str in fileList)
                    {
                        if (!fileList2.Contains(str))
                            strMsg += "\r\n" + str;
                    }

                    MessageBox.Show(strMsg, Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// 重命名文件
        /// </summary>
        public void MenuRenameFile()
        {
            // LabelEdit is on only while a rename runs: with it on, Mono's ListView starts an edit
            // on any click of a selected row. The edit's end turns it off.
            if (SelectedItems.Count == 1)
            {
                LabelEdit = true;
                SelectedItems[0].BeginEdit();
            }
        }

        /// <summary>
        /// 创建一个新的文件夹
        /// </summary>
        public void MenuCreateFolder()
        {
            if (SelectedItems.Count == 0)
            {
                // Works only with no row selected. The folder is created in the folder held in Tag
                // with the resource's default name; if that name is taken, "(2)", "(3)" and so on
                // are tried until one is free.
                string strDefaultFolder = Resource.GetInstance().GetString("FilesForm.Message.NewDocument");
                string strNewName = strDefaultFolder;
                if (DirectoryDevice.Exists(this.Tag.ToString() + strDefaultFolder))
                {
                    int i = 2;
                    while (true)
                    {
                        strNewName = strDefaultFolder + "(" + i.ToString() + ")";
                        if (!DirectoryDevice.Exists(this.Tag.ToString() + strNewName))
                        {
                            break;
                        }
                        i++;
                    }
                }

                DirectoryDevice.Create(this.Tag.ToString() + strNewName);
            }
        }

        private void FileListView_AfterLabelEdit(object sender, LabelEditEventArgs e)
        {
            LabelEdit = false;
            // A null label means the edit ended without a new name, so nothing is renamed.
            if (e.Label == null)
            {
                e.CancelEdit = true;
                return;
            }

            //修改一个文件的名称
            ListView lv = sender as ListView;
            try
            {
                string part = System.IO.Path.GetFileName((lv.Items[e.Item].Tag as string).TrimEnd('\\'));
                FileItem item = FindFileItem(lv.Items[e.Item].Tag as string);
                if (item != null)
                {
                    if (item.IsFolder)
                    {
                        // Folders are renamed by new name only; files are moved to the same parent
                        // folder under the new name.
                        DirectoryDevice.Rename(item.FileFullPath, e.Label);
                    }
                    else
                    {
                        string newname = System.IO.Path.GetDirectoryName(item.FileFullPath.TrimEnd('\\')) + "\\" + e.Label;
                        // Leaves exactly one leading separator. For example, renaming "\a.txt" to
                        // "b.txt" builds "\\b.txt", which becomes "\b.txt".
                        newname = "\\" + newname.TrimStart('\\');
                        FileDevice.Move(item.FileFullPath, newname);
                    }
                }
            }
            catch
            {
            }
            // The edit is always cancelled, so the row keeps its old text after a rename;
            // EventRenameItem replaces the row when the rename notification arrives. Errors from
            // the device calls are ignored.
            e.CancelEdit = true;
        }

        private void MenuProperty()
        {
            List<FileItem> list = GetSelectFileItem();
            // With no row selected, the properties of the shown folder are displayed; with one
            // row, that entry's; with several, the multi-item form is used.
            if (list.Count == 1 || list.Count == 0)
            {
                FileItem item = null;

                if (list.Count == 0)
                {
                    string currentPath = this.Tag as string;
                    if (!string.IsNullOrEmpty(currentPath))
                    {
                        // The root has no parent listing to look it up in, so a folder item is
                        // made for it. A folder missing from the cache also gets an item built
                        // from its path.
                        if (currentPath == "\\")
                        {
                            item = new FileItem();
                            item.IsFolder = true;
                            item.FileFullPath = "\\";
                        }
                        else
                        {
                            item = FindFileItem(currentPath);
                        }

                        if (item == null)
                        {
                            item = new FileItem();
                            item.FileFullPath = currentPath;
                            item.FileName = System.IO.Path.GetFileName(currentPath.TrimEnd('\\'));
                            item.IsFolder = true;
                        }
                    }
                }
                else
                {
                    item = list[0];
                }

                if (item != null)
                {
                    //反向找到父级控件,并修改鼠标状态
                    Control ctrl = GetParentWindow();
                    if (ctrl != null)
                        ctrl.Cursor = Cursors.WaitCursor;

                    FileStructItem directoryItem = null;
                    // A folder's size is shown only when the background size thread has already
                    // cached it; otherwise the form gets null.
                    if (item.IsFolder && fileStructCache.ContainsKey(item.FileFullPath.ToLower()))
                    {
                        directoryItem = fileStructCache[item.FileFullPath.ToLower()];
                    }

                    AttributeForm attribute = new AttributeForm(item, directoryItem);

                    //恢复鼠标状态
                    if (ctrl != null)
                        ctrl.Cursor = Cursors.Default;

                    // The wait cursor is reset before the modal dialog opens, so it does not stay
                    // on while the dialog is shown.
                    attribute.ShowDialog();
                }
            }
            else if (list.Count > 1)
            {
                //反向找到父级控件
                Control ctrl = GetParentWindow();
                if (ctrl != null)
                    ctrl.Cursor = Cursors.WaitCursor;

                MultiAttributeForm multiattribute = new MultiAttributeForm(list);

                //恢复鼠标状态
                if (ctrl != null)
                    ctrl.Cursor = Cursors.Default;

                multiattribute.ShowDialog();
            }
        }
        #endregion
    }
}
