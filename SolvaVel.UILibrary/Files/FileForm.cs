/*
 * Opens a two-pane browser of the phone's files, with a folder tree docked left and, filling the
 * rest, a file list that does the browsing itself. The constructor translates the list's columns
 * and menu items, binds the tree to the list and sets the root, and loading waits for OnLoad. The
 * form listens for the device's disconnect event only while it is open and closes itself when that
 * event fires.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsCommon;
using WindowsMobile;

namespace SolvaVel.UILibrary.Files
{
    /// <summary>
    /// 手机文件管理：左边文件夹树，右边 WindowsCommon.FileListView（右键菜单、拖放、改名等都在它里面）。
    /// FileForm() 从手机根目录开始；FileForm(true) 只看手机的“我的文档”。手机断开时关闭。
    /// </summary>
    public class FileForm : GuiBaseForm
    {
        /// <summary>
        /// FileListView 右键菜单项的 Tag 对应的语言键（菜单项自带的是 "#打开" 这类占位文字）
        /// </summary>
        private static readonly Dictionary<string, string> MenuKeys = new Dictionary<string, string>
        {
            { "open", "FileManage.Menu.Open" },
            { "deviceopen", "FileManage.Menu.DeviceOpen" },
            { "copyfromdevice", "FileManage.Menu.CopyFromDevice" },
            { "copytodevice", "FileManage.Menu.CopyToDevice" },
            { "cut", "FileManage.Menu.Cut" },
            { "copy", "FileManage.Menu.Copy" },
            { "paste", "FileManage.Menu.Paste" },
            { "shortcut", "FileManage.Menu.Shortcut" },
            { "delete", "Common.Button.Delete" },
            { "rename", "Common.Button.Rename" },
            { "createfolder", "Common.Button.NewFolder" },
            { "property", "FileManage.Menu.Atttribute" }
        };

        private TreeView tvwFolder;
        private Splitter splitter;
        private FileListView lvwFile;

        /// <summary>
        /// 手机上的全部文件
        /// </summary>
        public FileForm()
            : this(false)
        {
        }

        /// <summary>
        /// isDocument 为 true 时根目录是手机的“我的文档”
        /// </summary>
        public FileForm(bool isDocument)
        {
            InitializeComponent();
            Resource res = Resource.GetInstance();
            this.lvwFile.Columns["name"].Text = res.GetString("Common.Columns.Name");
            this.lvwFile.Columns["size"].Text = res.GetString("Common.Columns.Size");
            this.lvwFile.Columns["type"].Text = res.GetString("Common.Columns.Type");
            this.lvwFile.Columns["time"].Text = res.GetString("FileManage.Columns.Time");
            foreach (ToolStripItem item in this.lvwFile.BindingMenuStrip.Items)
            {
                // Items without a string Tag, or with a Tag not in MenuKeys, keep the text they
                // came with.
                string tag = item.Tag as string;
                if (tag != null && MenuKeys.ContainsKey(tag))
                {
                    item.Text = res.GetString(MenuKeys[tag]);
                }
            }

            this.lvwFile.BindingTreeView = this.tvwFolder;
            if (isDocument)
            {
                this.Text = res.GetString("Main.Item0.Button3");
                this.lvwFile.SetDefaultPath(new DeviceFolder().Documents, this.Text);
            }
            else
            {
                this.Text = res.GetString("Main.Button.FileManage");
                // The single backslash is the root of the phone's file system.
                this.lvwFile.SetDefaultPath("\\", res.GetString("MobileFolderBrowserDialog.Mobile"));
            }
        }

        /// <summary>
        /// 显示时读出根目录，并开始接收手机断开的事件（关闭时停止）
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            Device.Instance.Disconnect += new InactiveHandler(Instance_Disconnect);
            this.lvwFile.LoadListItem();
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetListSkin(true);
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            // A new delegate with the same target and method removes the one added in OnLoad, so
            // the closed form is no longer called.
            Device.Instance.Disconnect -= new InactiveHandler(Instance_Disconnect);
            base.OnFormClosed(e);
        }

        /// <summary>
        /// 断开事件来自其他线程，转到界面线程关闭窗口
        /// </summary>
        private void Instance_Disconnect()
        {
            if (this.InvokeRequired)
            {
                // BeginInvoke queues the close on the UI thread without blocking the thread that
                // raised the event.
                this.BeginInvoke(new InactiveHandler(Instance_Disconnect));
                return;
            }
            this.Close();
        }

        /// <summary>
        /// Controls are added fill-first because WinForms docks the last-added control first: the
        /// tree takes the left edge, the splitter sits beside it, and the list fills the rest. The
        /// form's Padding keeps all three inside a 17-pixel margin and a 60-pixel top band.
        /// </summary>
        private void InitializeComponent()
        {
            this.tvwFolder = new TreeView();
            this.splitter = new Splitter();
            this.lvwFile = new FileListView();
            this.SuspendLayout();
            // 
            // tvwFolder
            // 
            this.tvwFolder.Dock = DockStyle.Left;
            this.tvwFolder.HideSelection = false;
            this.tvwFolder.Name = "tvwFolder";
            this.tvwFolder.Width = 200;
            // 
            // splitter
            // 
            this.splitter.Dock = DockStyle.Left;
            this.splitter.Name = "splitter";
            // 
            // lvwFile
            // 
            this.lvwFile.Dock = DockStyle.Fill;
            this.lvwFile.FullRowSelect = true;
            this.lvwFile.HideSelection = false;
            this.lvwFile.Name = "lvwFile";
            this.lvwFile.SmallImageList = new ImageList();
            this.lvwFile.AllowDrop = true;
            this.lvwFile.View = View.Details;
            // 
            // FileForm
            // 
            this.ClientSize = new Size(794, 557);
            this.Padding = new Padding(17, 60, 17, 17);
            this.Controls.Add(this.lvwFile);
            this.Controls.Add(this.splitter);
            this.Controls.Add(this.tvwFolder);
            this.Name = "FileForm";
            this.ndGuiPositionData = "185,70,39,73";
            // Esc 留给列表和树的改名
            this.PressEscCanClose = false;
            this.Resizeable = true;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }
    }
}
