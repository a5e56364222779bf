/*
 * A bookmark manager window for the phone's Favorites folder. InitControls loads every entry once
 * into the BookMarkManage model from the phone path. It then builds a tree of folders only,
 * starting from parent UUID "0", and selecting a folder fills the list with that folder's
 * children, filtered by the search text. Adding, editing, moving, deleting, importing and
 * drag-and-drop all change the model first. Then ReBindTreeView rebuilds the tree without
 * reloading, and bindListView refreshes the list. selectUUID (the current folder) and isBindLv
 * (whether a tree selection refills the list) are the state these paths share.
 */
using System;
using selmevio.ndWin32;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;
using System.Text;
using PriviZo.Windows.Controls;
using System.Threading;
using WindowsMobile;
using selmevio.iPhone.PcSuite.ndBookMark;

namespace selmevio.iPhone.PcSuite
{
    /// <summary>
    /// Form that shows the phone's bookmark folders as a tree and the entries of the selected
    /// folder as a list. All reads and writes go through the shared BookMarkManage instance.
    /// </summary>
    public class BookMarkForm : GuiBaseForm
    {
        /// <summary>
        /// The single model for the form. The add/edit and import/export dialogs get it by ref, and
        /// every rebind reads from this field after they close.
        /// </summary>
        BookMarkManage book = new BookMarkManage();
        /// <summary>
        /// Indexes into imageFolders: 10 is "Folder_Open", 9 "Folder", 8 "iPhone", 3
        /// "Folder-Files". lvBookmarks_DragDrop treats a row as a folder only when its icon equals
        /// colleapsFileIndex, so folder rows must keep that index.
        /// </summary>
        int expandFileIndex = 10;
        int colleapsFileIndex = 9;
        /// <summary>
        /// Used only for top-level nodes, whose label is also replaced by a localized title.
        /// </summary>
        int titleNodeFileIndex = 8;
        /// <summary>
        /// Leaf rows get this icon. Since it differs from colleapsFileIndex, lvBookmarks_DragDrop
        /// never accepts a drop onto a leaf row.
        /// </summary>
        int leafNodeFileIndex = 3;
        /// <summary>
        /// UUID of the folder selected in the tree. It stays empty until the first selection, and
        /// create, edit and import do nothing while it is empty.
        /// </summary>
        string selectUUID = string.Empty;
        /// <summary>
        /// Set in InitControls with exactly one trailing backslash and passed to loadBookMark as
        /// the folder to read.
        /// </summary>
        string strMobileFavoritesPath = string.Empty;
        string favoritesFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.Favorites);//IE收藏路径
        /// <summary>
        /// While false, tree selection changes do not rebuild the list. This lets a caller rebuild
        /// the tree and then bind the list with its own selected row.
        /// </summary>
        bool isBindLv = true;

        /// <summary>
        /// The list's row menu. Its items are added in InitControls, and SetInterface finds them by
        /// name, so they must exist before it runs.
        /// </summary>
        ContextMenuStrip rightMenu = new ContextMenuStrip();

        /// <summary>
        /// Device events are subscribed for the form's lifetime; OnFormClosed removes both
        /// handlers.
        /// </summary>
        public BookMarkForm()
        {
            InitializeComponent();
            // Removing with a new delegate in OnFormClosed works because delegates to the same
            // method on the same instance compare equal.
            Device.Instance.Connected += new WindowsMobile.ActiveHandler(myPhone_Connect);
            Device.Instance.Disconnect += new WindowsMobile.InactiveHandler(myPhone_Disconnect);
        }

        /// <summary>
        /// The device events can arrive off the UI thread, so both handlers marshal onto it before
        /// touching controls.
        /// </summary>
        private delegate void ConnectStateChangeDelegate(bool isConnected);
        private void myPhone_Disconnect()
        {
            if (this.InvokeRequired)
            {
                // Invoke blocks the device thread until ConnectStateChange has finished on the UI
                // thread.
                this.Invoke(new ConnectStateChangeDelegate(ConnectStateChange), false);
            }
            else
            {
                ConnectStateChange(false);
            }
        }

        private void myPhone_Connect()
        {
            if (this.InvokeRequired)
            {
                this.Invoke(new ConnectStateChangeDelegate(ConnectStateChange), true);
            }
            else
            {
                ConnectStateChange(true);
            }
        }

        private void ConnectStateChange(bool isConnected)
        {
            // Disabling the layout container also disables the tree, the list and the select
            // buttons inside it; the search box and the exit button stay enabled.
            this.ndLayout.Enabled = isConnected;
            btnDelete.Enabled = isConnected;
            btnEdit.Enabled = isConnected;
            btnMore.Enabled = isConnected;
            btnAdd.Enabled = isConnected;
        }

        /// <summary>
        /// Order matters: the phone path must be known before FirstBindTreeView loads from it, and
        /// the menus and image list must be set before nodes and rows are created.
        /// </summary>
        protected override void InitControls()
        {
            base.InitControls();

            // Forces exactly one trailing backslash, e.g. "\Favorites" and "\Favorites\" both
            // become "\Favorites\".
            strMobileFavoritesPath = Device.Instance.RAPI.GetDeviceSystemFolderPath(SystemFolders.Favorites).TrimEnd('\\') + "\\";
            WaitForm fm = new WaitForm();
            fm.ShowAndSetText(MyResource.GetString("BookMark.Message.WaiteForConnect"));
            // Cleared first so a repeated InitControls does not add the items twice. The item
            // names are the keys SetInterface uses to localize them.
            rightMenu.Items.Clear();
            rightMenu.Items.Add(new ToolStripMenuItem("NewBookmark", null, this.tsmiCreateBookMarke_Click, "NewBookmark"));
            rightMenu.Items.Add(new ToolStripMenuItem("NewFolder", null, this.tsmiCreateFolder_Click, "NewFolder"));
            rightMenu.Items.Add(new ToolStripSeparator());
            rightMenu.Items.Add(new ToolStripMenuItem("Edit", null, this.btnEdit_Click, "Edit"));
            rightMenu.Items.Add(new ToolStripMenuItem("Delete", null, this.btnDelete_Click, "Delete"));
            // Tree and list share one ImageList, so an icon index means the same image in both.
            tvBookMark.ImageList = imageFolders;
            lvBookmarks.SmallImageList = imageFolders;
            // The form stays hidden behind the wait form while the bookmarks load from the phone.
            this.Visible = false;

            tvBookMark.FullRowSelect = true;
            tvBookMark.LabelEdit = false;
            tvBookMark.ShowLines = true;
            tvBookMark.ShowRootLines = false;
            tvBookMark.ShowPlusMinus = true;
            // Keeps the selected folder highlighted while focus is in the list, since the list
            // always shows that folder's children.
            tvBookMark.HideSelection = false;
            // Selecting the root inside this call raises AfterSelect with isBindLv still true, so
            // the first list is filled here too.
            FirstBindTreeView();
            fm.Close();
            this.Visible = true;
        }

        void rigthMenu_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (lvBookmarks.SelectedItems.Count > 1)
            {
                rightMenu.Items["Edit"].Enabled = false;
            }
            else
            {
                rightMenu.Items["Edit"].Enabled = false;
            }
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            // The background must be assigned before the Resize call below, which cuts the window
            // region from it.
            this.ndGuiBackground = MyResourceDLL.GetImage("bgr_white");
            this.btnAdd.MouseDownImage = MyResourceDLL.GetImage("btnRed_d");
            this.btnAdd.MouseHoverImage = MyResourceDLL.GetImage("btnRed_h");
            this.btnAdd.MouseLeaveImage = MyResourceDLL.GetImage("btnRed");
            this.btnEdit.MouseDownImage = MyResourceDLL.GetImage("button_d");
            this.btnEdit.MouseHoverImage = MyResourceDLL.GetImage("button_h");
            this.btnEdit.MouseLeaveImage = MyResourceDLL.GetImage("button");
            this.btnDelete.MouseDownImage = MyResourceDLL.GetImage("button_d");
            this.btnDelete.MouseHoverImage = MyResourceDLL.GetImage("button_h");
            this.btnDelete.MouseLeaveImage = MyResourceDLL.GetImage("button");
            this.btnMore.MouseDownImage = MyResourceDLL.GetImage("button_d");
            this.btnMore.MouseHoverImage = MyResourceDLL.GetImage("button_h");
            this.btnMore.MouseLeaveImage = MyResourceDLL.GetImage("button");
            this.btn_exit.MouseDownImage = MyResourceDLL.GetImage("button_d");
            this.btn_exit.MouseHoverImage = MyResourceDLL.GetImage("button_h");
            this.btn_exit.MouseLeaveImage = MyResourceDLL.GetImage("button");
            this.btnSelectAll.ndIconImage = MyResourceDLL.GetImage("SelectAll");
            this.btnSelectAll.ndImageMouseDown = MyResourceDLL.GetImage("Item_Selected");
            this.btnSelectAll.ndImageMouseHover = MyResourceDLL.GetImage("Item_Selected");
            this.btnSelectAll.ndImageMouseLeave = null;
            this.btnSelectNone.ndIconImage = MyResourceDLL.GetImage("SelectNone");
            this.btnSelectNone.ndImageMouseDown = MyResourceDLL.GetImage("Item_Selected");
            this.btnSelectNone.ndImageMouseHover = MyResourceDLL.GetImage("Item_Selected");
            this.btnSelectNone.ndImageMouseLeave = null;
            this.btnReSelect.ndIconImage = MyResourceDLL.GetImage("SelectInv");
            this.btnReSelect.ndImageMouseDown = MyResourceDLL.GetImage("Item_Selected");
            this.btnReSelect.ndImageMouseHover = MyResourceDLL.GetImage("Item_Selected");
            this.btnReSelect.ndImageMouseLeave = null;
            // Rebuilds the window region from the background just assigned above.
            BookMarkForm_Resize(null, null);
        }

        /// <summary>
        /// Replaces the "#"-prefixed placeholder texts set in InitializeComponent with localized
        /// strings.
        /// </summary>
        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("BookMark.Text");
            lvBookmarks.Columns[0].Text = MyResource.GetString("Common.Columns.Name");
            btnAdd.LabelText = MyResource.GetString("Common.Button.New");
            btnEdit.LabelText = MyResource.GetString("Common.Button.Edit");
            btnDelete.LabelText = MyResource.GetString("Common.Button.Delete");
            btnMore.LabelText = MyResource.GetString("Common.Button.More");
            btnSelectAll.ndText = MyResource.GetString("Common.Button.SelectAll");
            btnSelectNone.ndText = MyResource.GetString("Common.Button.SelectNone");
            btnReSelect.ndText = MyResource.GetString("Common.Button.ReSelect");
            btn_exit.LabelText = MyResource.GetString("Common.Button.Exit");
            // Menu items are found by the Name set in InitializeComponent, so renaming an item
            // there breaks this lookup.
            cmStripMore.Items["tsmiImport"].Text = MyResource.GetString("BookMark.Button.ImportFromIe");
            cmStripMore.Items["tsmiExport"].Text = MyResource.GetString("BookMark.Button.ExportToIe");

            cmScriptAdd.Items["tsmiCreateBookMarke"].Text = MyResource.GetString("BookMark.Button.CreateBookMark");
            cmScriptAdd.Items["tsmiCreateFolder"].Text = MyResource.GetString("BookMark.Button.CreateFolder");

            rightMenu.Items["NewBookmark"].Text = MyResource.GetString("BookMark.Button.CreateBookMark");
            rightMenu.Items["NewFolder"].Text = MyResource.GetString("Common.Button.NewFolder");
            rightMenu.Items["Edit"].Text = MyResource.GetString("Common.Button.Edit");
            rightMenu.Items["Delete"].Text = MyResource.GetString("Common.Button.Delete");
        }


        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            // A closed window no longer takes the phone's events; Invoke on it would fail.
            Device.Instance.Connected -= new WindowsMobile.ActiveHandler(myPhone_Connect);
            Device.Instance.Disconnect -= new WindowsMobile.InactiveHandler(myPhone_Disconnect);
            base.OnFormClosed(e);
        }
        /// <summary>
        /// Leaves pblnCancelClose unchanged, so this form never cancels its own closing.
        /// </summary>
        protected override void BeforeFormClose(ref bool pblnCancelClose)
        {
        }

        /// <summary>
        /// Lists the children of parentUUID whose title contains searchString, ignoring case; an
        /// empty search lists all of them. Folders get the closed-folder icon and leaves the leaf
        /// icon. A selectIndex at or past the item count leaves nothing selected.
        /// </summary>
        private void bindListView(string parentUUID, int selectIndex, string searchString)
        {

            // Rows are added in the order this list returns, so a MoveBookMarkNode that reorders
            // the model shows up as reordered rows.
            ArrayList listWebBookmarks = book.getChildrenNodes(parentUUID);
            this.lvBookmarks.Items.Clear();
            this.lvBookmarks.BeginUpdate();
            for (int i = 0; i < listWebBookmarks.Count; i++)
            {
                BookMarksNode web = (BookMarksNode)listWebBookmarks[i];
                searchString = searchString.ToLower();
                // A child titled "Daily News" matches the searches "news" and "NEWS"; an empty
                // search matches every child.
                if (searchString == string.Empty || (web.Title.ToLower().Contains(searchString)))
                {
                    //叶子结点
                    if (web.BookmarkType == WebBookmarkType.WebBookmarkTypeLeaf)
                    {
                        ListViewItem item = new ListViewItem(new string[] { web.Title }, leafNodeFileIndex);
                        // The row keeps only the entry's UUID; the handlers that act on rows look
                        // the entry up again through book.getNode.
                        item.Tag = web.WebBookmarkUUID;
                        this.lvBookmarks.Items.Add(item);
                    }
                    else
                    {
                        // Any type other than leaf, not only folder, gets the closed-folder icon
                        // and so also accepts drops in the list.
                        ListViewItem item = new ListViewItem(new string[] { web.Title }, colleapsFileIndex);
                        item.Tag = web.WebBookmarkUUID; ;
                        this.lvBookmarks.Items.Add(item);
                    }
                }

            }
            this.lvBookmarks.EndUpdate();

            // selectIndex counts filtered rows. With 3 visible rows, an index of 2 selects the
            // last row, and 3 selects nothing.
            if (this.lvBookmarks.Items.Count > selectIndex)
            {



                this.lvBookmarks.Items[selectIndex].Selected = true;
            }

        }

        private void tvBookMark_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // Keeps the selected icon equal to the node's own icon, so selecting a node does not
            // switch it to the tree's SelectedImageIndex of 0.
            e.Node.SelectedImageIndex = e.Node.ImageIndex;
            // Tags are the UUID strings set in bindFolderTreeNode.
            string uuid = e.Node.Tag.ToString();
            // Updated even while isBindLv is false, so selections made during a rebuild still set
            // the current folder for later actions.
            selectUUID = uuid;
            if (isBindLv)
            {
                // The current search text stays applied when the user switches folders.
                this.bindListView(uuid, 0, this.ndtxtSearch.Text.Trim());
            }
        }

        private void tvBookMark_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            // A right-click does not select a TreeView node by itself. Selecting it here runs
            // AfterSelect, which updates selectUUID before the menu acts on it.
            this.tvBookMark.SelectedNode = e.Node;
            string uuid = e.Node.Tag.ToString();
            // Looked up on every click, but used only for the right-button case.
            BookMarksNode webBook = book.getNode(uuid);
            if (e.Button == MouseButtons.Right)
            {
                tsmiCreateBookMarke.Enabled = true;
                tsmiCreateFolder.Enabled = true;
                // Below the root, a leaf entry gets both create items disabled.
                if (e.Node.Level != 0 && (webBook.BookmarkType == WebBookmarkType.WebBookmarkTypeLeaf))
                {
                    tsmiCreateFolder.Enabled = false;
                    tsmiCreateBookMarke.Enabled = false;
                }
                // The point is in the tree's own coordinates, which is what Show expects for that
                // control.
                cmScriptAdd.Show(this.tvBookMark, new Point(e.X, e.Y));
            }

        }

        private void tvBookMark_AfterCollapse(object sender, TreeViewEventArgs e)
        {
            string uuid = e.Node.Tag.ToString();
            BookMarksNode web = book.getNode(uuid);
            // The expanded state is stored in the model so that bindFolderTreeNode restores it on
            // every rebuild.
            web.IsExpend = false;
            // Written back before the icon changes, so a later rebuild shows the same open or
            // closed state.
            book.updateNode(web, "", 0);
            // The root keeps its title icon and never swaps to a folder icon.
            if (e.Node.Level != 0)
            {
                e.Node.ImageIndex = colleapsFileIndex;
                e.Node.SelectedImageIndex = colleapsFileIndex;
            }
        }

        private void tvBookMark_AfterExpand(object sender, TreeViewEventArgs e)
        {
            string uuid = e.Node.Tag.ToString();
            BookMarksNode web = book.getNode(uuid);
            web.IsExpend = true;
            book.updateNode(web, "", 0);
            if (e.Node.Level != 0)
            {
                e.Node.ImageIndex = expandFileIndex;
                e.Node.SelectedImageIndex = expandFileIndex;
            }
        }


        /// <summary>
        /// Loads the model from the phone, then builds the tree. It assumes at least one top-level
        /// folder exists, because Nodes[0] is used directly.
        /// </summary>
        private void FirstBindTreeView()
        {
            this.tvBookMark.Nodes.Clear();
            // The only place the model is loaded from the phone; later rebuilds read the model as
            // it is.
            book.loadBookMark(strMobileFavoritesPath);
            this.tvBookMark.BeginUpdate();
            // "0" is the parent UUID of the top-level entries.
            this.tvBookMark.Nodes.AddRange(bindFolderTreeNode("0"));
            this.tvBookMark.EndUpdate();
            // Raises AfterSelect, which sets selectUUID and fills the list with the root's
            // children.
            tvBookMark.SelectedNode = tvBookMark.Nodes[0];
            // Expanding also runs AfterExpand, which stores IsExpend = true for the root entry.
            tvBookMark.SelectedNode.Expand();
        }


        private void ReBindTreeView()
        {
            this.ReBindTreeView(string.Empty, true);
        }

        /// <summary>
        /// Rebuilds the tree from the model without reloading from the phone, then selects the node
        /// for UUID, or the root when UUID is empty. If no node has that UUID, the selection
        /// becomes null.
        /// </summary>
        private void ReBindTreeView(string UUID, bool bindLv)
        {
            // Must be set before Clear, because clearing and reselecting raise AfterSelect, which
            // reads this flag.
            isBindLv = bindLv;
            this.tvBookMark.Nodes.Clear();
            this.tvBookMark.BeginUpdate();
            this.tvBookMark.Nodes.AddRange(bindFolderTreeNode("0"));
            this.tvBookMark.EndUpdate();
            if (UUID != string.Empty)
            {
                // Only the subtree under the first top-level node is searched.
                this.tvBookMark.SelectedNode = selectTreeNode(this.tvBookMark.Nodes[0], UUID);
            }
            else
            {
                tvBookMark.SelectedNode = tvBookMark.Nodes[0];
            }

            // The root is expanded after every rebuild, whatever its stored state.
            this.tvBookMark.Nodes[0].Expand();
            // Lets the selection events raised by the rebuild run while isBindLv is still false,
            // so they do not rebind the list.
            Application.DoEvents();
            isBindLv = true;
        }

        /// <summary>
        /// Depth-first search that returns the first node whose Tag equals UUID, or null.
        /// </summary>
        private TreeNode selectTreeNode(TreeNode treeNode, string UUID)
        {
            TreeNode t = null;
            if (treeNode.Tag.ToString() == UUID)
            {
                t = treeNode;
            }
            else
            {
                foreach (TreeNode node in treeNode.Nodes)
                {
                    // Once a match is found, the remaining siblings are not visited.
                    if (t == null)
                    {
                        t = selectTreeNode(node, UUID);
                    }
                }
            }

            return t;
        }

        /// <summary>
        /// Recursively builds tree nodes for folder entries only, so leaves appear only in the list
        /// view. Top-level nodes (parent "0") always show the localized title and the title icon,
        /// not their stored name. The two branches differ only in whether child nodes are built.
        /// </summary>
        private TreeNode[] bindFolderTreeNode(string parentUUID)
        {
            ArrayList listWebBookmarks = book.getChildrenNodes(parentUUID);
            ArrayList treeNodeList = new ArrayList();
            for (int i = 0; i < listWebBookmarks.Count; i++)
            {
                BookMarksNode web = (BookMarksNode)listWebBookmarks[i];
                // Leaves fail both conditions and are skipped, so the tree holds folders only.
                if (web.BookmarkType == WebBookmarkType.WebBookmarkTypeFolder && book.IsHaveChildren(web.WebBookmarkUUID))
                {
                    string txt = web.Title;
                    if (parentUUID == "0")
                    {
                        txt = MyResource.GetString("BookMark.TreeNode.IeMark");
                    }

                    // The children are built first by recursion and passed to the constructor, so
                    // the whole subtree is ready before it joins the tree.
                    TreeNode treeNode = new TreeNode(txt, bindFolderTreeNode(web.WebBookmarkUUID));
                    treeNode.Tag = web.WebBookmarkUUID;
                    if (parentUUID == "0")
                    {
                        treeNode.ImageIndex = titleNodeFileIndex;
                    }
                    else if (web.IsExpend)
                    {
                        // The stored IsExpend decides the state and icon, so open and closed
                        // folders survive every rebuild.
                        treeNode.Expand();
                        treeNode.ImageIndex = expandFileIndex;
                    }
                    else
                    {
                        treeNode.Collapse();
                        treeNode.ImageIndex = colleapsFileIndex;
                    }
                    treeNodeList.Add(treeNode);
                }
                else if (web.BookmarkType == WebBookmarkType.WebBookmarkTypeFolder && !book.IsHaveChildren(web.WebBookmarkUUID))
                {
                    string txt = web.Title;
                    if (parentUUID == "0")
                    {
                        txt = MyResource.GetString("BookMark.TreeNode.IeMark");
                    }

                    TreeNode treeNode = new TreeNode(txt);
                    treeNode.Tag = web.WebBookmarkUUID;
                    if (parentUUID == "0")
                    {
                        treeNode.ImageIndex = titleNodeFileIndex;
                    }
                    else if (web.IsExpend)
                    {
                        treeNode.Expand();
                        treeNode.ImageIndex = expandFileIndex;
                    }
                    else
                    {
                        treeNode.Collapse();
                        treeNode.ImageIndex = colleapsFileIndex;
                    }
                    treeNodeList.Add(treeNode);
                }
            }
            // Copies into an array because Nodes.AddRange takes TreeNode[].
            TreeNode[] treeNodes = new TreeNode[treeNodeList.Count];
            for (int i = 0; i < treeNodeList.Count; i++)
            {
                treeNodes[i] = (TreeNode)treeNodeList[i];
            }
            return treeNodes;
        }

        private void tsmiCreateFolder_Click(object sender, EventArgs e)
        {
            CreateFolder();
        }

        private void tsmiCreateBookMarke_Click(object sender, EventArgs e)
        {
            CreateBookMarke();
        }

        /// <summary>
        /// Swaps the selected entry with the row above it. Indexes are positions in the filtered
        /// list, so under a search the neighbour is the adjacent visible row. The list is rebound
        /// at index - 1 so the moved entry stays selected.
        /// </summary>
        private void btnMoveup_Click(object sender, EventArgs e)
        {
            if (lvBookmarks.SelectedItems.Count == 0)
            {
                return;
            }
            // The first selected row decides; other selected rows are ignored.
            int index = lvBookmarks.SelectedItems[0].Index;
            if (index == 0)
            {
                return;
            }
            // The Tags of both rows go to the model, which swaps the two entries.
            book.MoveBookMarkNode(lvBookmarks.Items[index].Tag.ToString(), lvBookmarks.Items[index - 1].Tag.ToString(), true);
            // List binding is off, so the rebuild does not refill the list at row 0 before the
            // next line picks the moved row.
            this.ReBindTreeView(selectUUID, false);
            this.bindListView(selectUUID, index - 1, ndtxtSearch.Text.Trim());
        }

        private void btnMoveDown_Click(object sender, EventArgs e)
        {
            if (lvBookmarks.SelectedItems.Count == 0)
            {
                return;
            }
            int index = lvBookmarks.SelectedItems[0].Index;
            // The last row has nothing below it to swap with.
            if (index == lvBookmarks.Items.Count - 1)
            {
                return;
            }
            // Moving down passes false where moving up passes true.
            book.MoveBookMarkNode(lvBookmarks.Items[index].Tag.ToString(), lvBookmarks.Items[index + 1].Tag.ToString(), false);
            this.ReBindTreeView(selectUUID, false);
            // Selecting index + 1 keeps the moved entry highlighted at its new position.
            this.bindListView(selectUUID, index + 1, ndtxtSearch.Text.Trim());
        }

        private void ndLayout_Button1_Click(object sender, EventArgs e)
        {
            Control btn = (Control)sender;
            // A Y of Height - 1 puts the menu's top edge on the button's last pixel row, so it
            // opens just below the button.
            this.cmScriptAdd.Show(btn, 0, btn.Height - 1);
        }

        private void ndLayout_Button2_Click(object sender, EventArgs e)
        {
            // The layout's second button runs the same confirmation and delete as btnDelete.
            Delete();
        }

        /// <summary>
        /// Returns false when uuid is this node or anywhere below it, and true otherwise.
        /// </summary>
        private bool checkIsChildren(TreeNode treeNode, string uuid)
        {
            bool rst = true;

            if (treeNode.Tag.ToString() == uuid)
            {
                rst = false;
            }
            else
            {
                foreach (TreeNode node in treeNode.Nodes)
                {
                    // Once a match is found, later siblings are skipped and false is passed up.
                    if (rst)
                    {
                        rst = checkIsChildren(node, uuid);
                    }
                }
            }

            return rst;
        }

        /// <summary>
        /// Walks parent links upward from sunUuid. It returns true when parentUuid is a proper
        /// ancestor, and false once getNode returns null for a UUID on the chain.
        /// </summary>
        private bool checkIsChildren(string parentUuid, string sunUuid)
        {
            BookMarksNode sunNode = book.getNode(sunUuid);
            if (sunNode != null)
            {
                if (sunNode.ParentWebBookmarkUUID == parentUuid)
                {
                    return true;
                }
                else
                {
                    // For the chain C → B → A, checkIsChildren("A", "C") first sees parent B, then
                    // recurses on B and sees parent A, so it returns true.
                    return checkIsChildren(parentUuid, sunNode.ParentWebBookmarkUUID);
                }
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Needs a selected tree folder. The tree is rebuilt because the new folder appears there,
        /// whereas CreateBookMarke rebinds only the list because leaves never appear in the tree.
        /// </summary>
        private void CreateFolder()
        {
            if (selectUUID != string.Empty)
            {
                // The selected tree folder is passed as the parent of the new folder.
                BookmarkAddEdit folder = new BookmarkAddEdit(ref book, selectUUID, ShowMode.FolderAdd);
                if (folder.ShowDialog() == DialogResult.OK)
                {
                    this.ReBindTreeView(selectUUID, false);
                    // Passing the count taken before the dialog selects the row at that position
                    // after rebinding, and nothing if the list did not grow.
                    this.bindListView(selectUUID, lvBookmarks.Items.Count, ndtxtSearch.Text.Trim());
                }
            }
        }

        private void CreateBookMarke()
        {
            if (selectUUID != string.Empty)
            {
                BookmarkAddEdit folder = new BookmarkAddEdit(ref book, selectUUID, ShowMode.BookmarkAdd);
                if (folder.ShowDialog() == DialogResult.OK)
                {
                    // If the list had 4 rows, the new bookmark usually makes 5, and index 4
                    // selects the last row. If a search hides the new title, the count stays 4 and
                    // nothing is selected.
                    this.bindListView(selectUUID, lvBookmarks.Items.Count, ndtxtSearch.Text.Trim());
                }
            }
        }

        private void btnReSelect_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < lvBookmarks.Items.Count; i++)
            {
                // Inverts the selection of every row.
                lvBookmarks.Items[i].Selected = !lvBookmarks.Items[i].Selected;
            }
        }

        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < lvBookmarks.Items.Count; i++)
            {
                lvBookmarks.Items[i].Selected = true;
            }
        }

        private void btnSelectNone_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < lvBookmarks.Items.Count; i++)
            {
                lvBookmarks.Items[i].Selected = false;
            }
        }

        private void nd_btn_Add_Click(object sender, EventArgs e)
        {
            Control btn = (Control)sender;
            // Opens the same add menu below the button as the layout's first button.
            this.cmScriptAdd.Show(btn, 0, btn.Height - 1);
        }

        /// <summary>
        /// Edits only the first selected entry. The dialog mode follows the entry's type, and the
        /// tree is rebuilt because folder names also show there.
        /// </summary>
        private void btnEdit_Click(object sender, EventArgs e)
        {
            if (lvBookmarks.SelectedItems.Count == 0)
            {
                return;
            }
            // Captured before the dialog, so the row at the same position is selected again after
            // the rebind.
            int index = lvBookmarks.SelectedItems[0].Index;
            if (selectUUID != string.Empty)
            {
                string itemUUID = lvBookmarks.SelectedItems[0].Tag.ToString();
                BookMarksNode web = book.getNode(itemUUID);
                // Any type other than leaf is edited in folder mode.
                ShowMode showMode = ShowMode.FolderEdit;
                if (web.BookmarkType == WebBookmarkType.WebBookmarkTypeLeaf)
                {
                    showMode = ShowMode.BookmarkEdit;
                }
                BookmarkAddEdit folder = new BookmarkAddEdit(ref book, itemUUID, showMode);
                if (folder.ShowDialog() == DialogResult.OK)
                {
                    this.ReBindTreeView(selectUUID, false);
                    this.bindListView(selectUUID, index, ndtxtSearch.Text.Trim());
                }

            }
        }

        private void btnMore_Click(object sender, EventArgs e)
        {
            Control btn = (Control)sender;
            this.cmStripMore.Show(btn, 0, btn.Height - 1);
        }

        private void tsmiImport_Click(object sender, EventArgs e)
        {
            if (selectUUID != string.Empty)
            {
                // The third argument is false for import and true for export. Only import changes
                // the model, so only import rebuilds the view.
                BookMarkInOut form = new BookMarkInOut(ref book, selectUUID, false);
                if (DialogResult.OK == form.ShowDialog())
                {
                    // List binding is on, so the list follows the folder selected after the
                    // rebuild.
                    this.ReBindTreeView(selectUUID, true);
                }
            }
        }

        private void tsmiExport_Click(object sender, EventArgs e)
        {
            if (selectUUID != null)
            {
                BookMarkInOut form = new BookMarkInOut(ref book, selectUUID, true);
                form.ShowDialog();
            }
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            Delete();
        }

        /// <summary>
        /// Asks for confirmation first, and the dialog defaults to No.
        /// </summary>
        private void Delete()
        {
            if (lvBookmarks.SelectedItems.Count == 0)
            {
                return;
            }
            // Button2 makes No the default answer, so pressing Enter does not delete.
            if (System.Windows.Forms.MessageBox.Show(MyResource.GetString("Common.Message.DeleteConfirm"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.Yes)
            {
                foreach (ListViewItem  item in  lvBookmarks.SelectedItems)
                {
                    // Each selected row's Tag is the UUID of the entry passed to the model.
                    book.deleteNode(item.Tag.ToString());

                    this.ReBindTreeView(selectUUID, false);
                    this.bindListView(selectUUID, 0, ndtxtSearch.Text.Trim());
                }
            }
        }

        private void lvBookmarks_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                if (this.lvBookmarks.SelectedItems.Count == 0)
                {
                    return;
                }
                int selectIndex = this.lvBookmarks.SelectedItems[0].Index;
                if (selectUUID != string.Empty)
                {
                    string itemUUID = lvBookmarks.SelectedItems[0].Tag.ToString();
                    BookMarksNode web = book.getNode(itemUUID);
                    // A folder opens by selecting it in the tree with list binding on. A leaf
                    // opens by reading the URL from its shortcut file on the phone.
                    if (web.BookmarkType == WebBookmarkType.WebBookmarkTypeFolder)
                    {
                        // Selecting the folder with list binding on raises AfterSelect, which
                        // shows the folder's children in the list.
                        this.ReBindTreeView(web.WebBookmarkUUID, true);
                    }
                    else
                    {
                        // The URL is not kept from the load; it is read from the phone each time
                        // and stored on the entry.
                        web.URLString = book.GetMobileShortCutUrl(web.FilePath);
                        if (!string.IsNullOrEmpty(web.URLString))
                        {
                            try
                            {
                                // Opens the URL with the system's default handler. Any failure to
                                // launch is ignored.
                                PriviZo.SDK.Utility.Common.OpenUrl(web.URLString);
                            }
                            catch { }
                        }
                    }

                }
            }
        }

        private void lvBookmarks_MouseClick(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                // The context menu opens only when at least one row is selected.
                if (this.lvBookmarks.SelectedItems.Count > 0)
                {

                    rightMenu.Show(this.lvBookmarks, e.Location);
                }
            }
        }

        /// <summary>
        /// The payload holds one or more UUIDs separated by backticks. Each entry is skipped if the
        /// target is the entry itself or one of its descendants. On a same-type name clash in the
        /// target, a message is shown and the method returns, and entries earlier in the same drop
        /// have already been moved by then.
        /// </summary>
        private void tvBookMark_DragDrop(object sender, DragEventArgs e)
        {
            // Drop coordinates arrive in screen space and must be converted before hit-testing.
            Point point = tvBookMark.PointToClient(new Point(e.X, e.Y));
            // A drop on empty space finds no node and changes nothing.
            TreeNode pNode = tvBookMark.GetNodeAt(point);
            if (pNode != null)
            {
                string s = string.Empty;

                string flag = string.Empty;
                // Reads the payload as a string, because flag.GetType() is typeof(string).
                flag = (string)e.Data.GetData(flag.GetType());

                // A tree drag sends one UUID and a list drag sends several ending in a backtick.
                // Both split into plain UUIDs.
                string[] ss = flag.Split(new char[] { '`' }, StringSplitOptions.RemoveEmptyEntries);
                foreach (string str in ss)
                {
                    s = str;

                    if (!checkIsChildren(s, pNode.Tag.ToString()) && s != pNode.Tag.ToString())
                    {
                        BookMarksNode bmNode = book.getNode(s);
                        // A clash means an entry with the same title and type already exists in
                        // the target.
                        if (book.checkChildrenExist(pNode.Tag.ToString(), bmNode.Title, bmNode.BookmarkType))
                        {
                            if (bmNode.BookmarkType == WebBookmarkType.WebBookmarkTypeLeaf)
                            {
                                System.Windows.Forms.MessageBox.Show(MyResource.GetString("BookMark.Message.SameBookMark") + bmNode.Title, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }
                            else
                            {
                                System.Windows.Forms.MessageBox.Show(MyResource.GetString("BookMark.Message.SameFolders") + bmNode.Title, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

                            }
                            return;
                        }
                        // The parent must be set first, because the new path below is read from
                        // the new parent. Example: parent path "\Fav\News", title "Daily" gives
                        // "\Fav\News\Daily.url", while a folder gives "\Fav\News\".
                        bmNode.ParentWebBookmarkUUID = pNode.Tag.ToString();
                        string newFile = string.Empty;
                        if (bmNode.BookmarkType == WebBookmarkType.WebBookmarkTypeFolder)
                        {
                            newFile = book.getNode(bmNode.ParentWebBookmarkUUID).FilePath.TrimEnd('\\') + "\\";
                        }
                        else
                        {
                            newFile = book.getNode(bmNode.ParentWebBookmarkUUID).FilePath.TrimEnd('\\') + "\\" + bmNode.Title + ".url";
                        }
                        // The new parent and the new path are passed together so the model can
                        // move the entry.
                        book.updateNode(bmNode, newFile, 2, book);

                    }
                }
                // The tree is rebuilt once after all entries, with list binding on so the list
                // refreshes for the current folder.
                ReBindTreeView(selectUUID, true);
            }
        }

        /// <summary>
        /// Only text payloads are accepted, and the effect shown is Copy even though the drop moves
        /// entries.
        /// </summary>
        private void tvBookMark_DragEnter(object sender, DragEventArgs e)
        {
            // A string passed to DoDragDrop is offered as text, so drags started from either
            // control are accepted.
            if (e.Data.GetDataPresent(System.Windows.Forms.DataFormats.Text))
            {
                e.Effect = DragDropEffects.Copy;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }

        private void tvBookMark_ItemDrag(object sender, ItemDragEventArgs e)
        {
            TreeNode node = (TreeNode)e.Item;
            string nodeValue = node.Tag.ToString();
            // Sends a single UUID with no separator, which the drop handlers split into one entry.
            DoDragDrop(nodeValue, DragDropEffects.Copy | DragDropEffects.Move);
        }

        private void tvBookMark_NodeMouseHover(object sender, TreeNodeMouseHoverEventArgs e)
        {
        }

        private void lvBookmarks_ItemDrag(object sender, ItemDragEventArgs e)
        {
            string nodeValue = string.Empty;
            for (int i = 0; i < lvBookmarks.SelectedItems.Count; i++)
            {
                // Leaves a trailing backtick. RemoveEmptyEntries drops the empty last piece, e.g.
                // "a`b`" gives "a" and "b".
                nodeValue += lvBookmarks.SelectedItems[i].Tag.ToString() + "`";
            }
            DoDragDrop(nodeValue, DragDropEffects.Copy | DragDropEffects.Move);
        }

        private void lvBookmarks_DragEnter(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(System.Windows.Forms.DataFormats.Text))
            {
                e.Effect = DragDropEffects.Copy;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }

        private void lvBookmarks_DragDrop(object sender, DragEventArgs e)
        {
            Point pnt = lvBookmarks.PointToClient(new Point(e.X, e.Y));
            // Dropping on empty space in the list returns no item and changes nothing.
            ListViewItem item = lvBookmarks.GetItemAt(pnt.X, pnt.Y);
            // Only folder rows accept drops, and those rows are recognised by their closed-folder
            // icon.
            if (item != null && item.ImageIndex == colleapsFileIndex)
            {
                string s = string.Empty;

                string flag = string.Empty;
                flag = (string)e.Data.GetData(flag.GetType());

                string[] ss = flag.Split(new char[] { '`' }, StringSplitOptions.RemoveEmptyEntries);
                foreach (string str in ss)
                {
                    s = str;

                    if (!checkIsChildren(s, item.Tag.ToString()) && s != item.Tag.ToString())
                    {
                        BookMarksNode bmNode = book.getNode(s);
                        if (book.checkChildrenExist(item.Tag.ToString(), bmNode.Title, bmNode.BookmarkType))
                        {
                            if (bmNode.BookmarkType == WebBookmarkType.WebBookmarkTypeLeaf)
                            {
                                // Unlike the tree's handler, these messages come from
                                // Resource.GetInstance() and use different resource keys.
                                System.Windows.Forms.MessageBox.Show(Resource.GetInstance().GetString("BookMark.Message.BookMarkExsit") + bmNode.Title, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }
                            else
                            {
                                System.Windows.Forms.MessageBox.Show(Resource.GetInstance().GetString("BookMark.Message.ExistFolder") + bmNode.Title, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

                            }
                            return;
                        }
                        bmNode.ParentWebBookmarkUUID = item.Tag.ToString();
                        string newFile = string.Empty;
                        if (bmNode.BookmarkType == WebBookmarkType.WebBookmarkTypeFolder)
                        {
                            // The same path rule as the tree's drop handler, with the target row's
                            // folder as the new parent.
                            newFile = book.getNode(bmNode.ParentWebBookmarkUUID).FilePath.TrimEnd('\\') + "\\";
                        }
                        else
                        {
                            newFile = book.getNode(bmNode.ParentWebBookmarkUUID).FilePath.TrimEnd('\\') + "\\" + bmNode.Title + ".url";
                        }
                        book.updateNode(bmNode, newFile, 2, book);

                    }
                }
                // The list is refreshed through the rebuilt tree selection, so the moved entries
                // leave the current folder's list.
                ReBindTreeView(selectUUID, true);
            }
        }

        private void ndtxtSearch_TextChangedByTimer(object sender, EventArgs e)
        {
            // Raised by the search box's timer 0.5 after typing stops. The list is rebound with
            // the first row selected.
            this.bindListView(selectUUID, 0, ndtxtSearch.Text.Trim());
        }

        private void btn_exit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void BookMarkForm_Resize(object sender, EventArgs e)
        {
            // Clips the window to the shape of the background bitmap.
            BitmapRegion.CreateControlRegion(this, this.ndGuiBackground);
        }

        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// This menu opens from the add button, layout button 1 and a tree right-click. The Enabled
        /// states set by a right-click stay when the menu is later opened from a button.
        /// </summary>
        private System.Windows.Forms.ContextMenuStrip cmScriptAdd;
        private System.Windows.Forms.ToolStripMenuItem tsmiCreateFolder;
        private System.Windows.Forms.ToolStripMenuItem tsmiCreateBookMarke;
        /// <summary>
        /// Its index order (0 to 11) is what the icon index fields at the top of the class depend
        /// on.
        /// </summary>
        private System.Windows.Forms.ImageList imageFolders;
        internal PriviZo.Windows.Controls.ndLayoutContainer ndLayout;
        private System.Windows.Forms.TreeView tvBookMark;
        private System.Windows.Forms.ListView lvBookmarks;
        private System.Windows.Forms.ColumnHeader chTitle;
        internal PriviZo.Windows.Controls.ndButton btnReSelect;
        internal PriviZo.Windows.Controls.ndButton btnSelectAll;
        internal PriviZo.Windows.Controls.ndButton btnSelectNone;
        private System.Windows.Forms.ContextMenuStrip cmStripMore;
        private System.Windows.Forms.ToolStripMenuItem tsmiImport;
        private System.Windows.Forms.ToolStripMenuItem tsmiExport;
        private System.Windows.Forms.ToolStripSeparator tss_1;
        /// <summary>
        /// Raises TextChangedByTimer after its 0.5 interval rather than on every keystroke.
        /// </summary>
        private PriviZo.Windows.Controls.ndSearch ndtxtSearch;
        private System.Windows.Forms.ToolStripSeparator tss_2;
        private selmevio.ndWin32.ndPictureButton btnAdd;
        private selmevio.ndWin32.ndPictureButton btnEdit;
        private selmevio.ndWin32.ndPictureButton btnMore;
        private selmevio.ndWin32.ndPictureButton btnDelete;
        private selmevio.ndWin32.ndPictureButton btn_exit;

        /// <summary>
        /// Disposes the components container, which holds the image list, the menus and the picture
        /// buttons created with it.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates every control, sets its layout, and connects every event handler above.
        /// AllowDrop on the tree and the list is set here, which is what lets their drag handlers
        /// run.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BookMarkForm));
            this.imageFolders = new System.Windows.Forms.ImageList(this.components);
            this.cmScriptAdd = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiCreateBookMarke = new System.Windows.Forms.ToolStripMenuItem();
            this.tss_1 = new System.Windows.Forms.ToolStripSeparator();
            this.tsmiCreateFolder = new System.Windows.Forms.ToolStripMenuItem();
            this.ndLayout = new PriviZo.Windows.Controls.ndLayoutContainer();
            this.tvBookMark = new System.Windows.Forms.TreeView();
            this.lvBookmarks = new System.Windows.Forms.ListView();
            this.chTitle = new System.Windows.Forms.ColumnHeader();
            this.btnReSelect = new PriviZo.Windows.Controls.ndButton();
            this.btnSelectNone = new PriviZo.Windows.Controls.ndButton();
            this.btnSelectAll = new PriviZo.Windows.Controls.ndButton();
            this.cmStripMore = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmiImport = new System.Windows.Forms.ToolStripMenuItem();
            this.tss_2 = new System.Windows.Forms.ToolStripSeparator();
            this.tsmiExport = new System.Windows.Forms.ToolStripMenuItem();
            this.ndtxtSearch = new PriviZo.Windows.Controls.ndSearch();
            this.btnAdd = new selmevio.ndWin32.ndPictureButton(this.components);
            this.btnEdit = new selmevio.ndWin32.ndPictureButton(this.components);
            this.btnDelete = new selmevio.ndWin32.ndPictureButton(this.components);
            this.btnMore = new selmevio.ndWin32.ndPictureButton(this.components);
            this.btn_exit = new selmevio.ndWin32.ndPictureButton(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).BeginInit();
            this.cmScriptAdd.SuspendLayout();
            this.ndLayout.Panel1.SuspendLayout();
            this.ndLayout.Panel2.SuspendLayout();
            this.ndLayout.PanelStatus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btnReSelect)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectNone)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectAll)).BeginInit();
            this.cmStripMore.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btnAdd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnDelete)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnMore)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).BeginInit();
            this.SuspendLayout();
            // 
            // btn_close
            // 
            this.btn_close.Image = ((System.Drawing.Image)(resources.GetObject("btn_close.Image")));
            this.btn_close.Location = new System.Drawing.Point(769, 0);
            this.btn_close.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseDownImage")));
            this.btn_close.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseHoverImage")));
            this.btn_close.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseLeaveImage")));
            this.btn_close.Size = new System.Drawing.Size(21, 21);
            // 
            // btn_maximize
            // 
            this.btn_maximize.Image = ((System.Drawing.Image)(resources.GetObject("btn_maximize.Image")));
            this.btn_maximize.Location = new System.Drawing.Point(748, 0);
            this.btn_maximize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseDownImage")));
            this.btn_maximize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseHoverImage")));
            this.btn_maximize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseLeaveImage")));
            this.btn_maximize.Size = new System.Drawing.Size(21, 21);
            // 
            // btn_minimize
            // 
            this.btn_minimize.Image = ((System.Drawing.Image)(resources.GetObject("btn_minimize.Image")));
            this.btn_minimize.Location = new System.Drawing.Point(727, 0);
            this.btn_minimize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseDownImage")));
            this.btn_minimize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseHoverImage")));
            this.btn_minimize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseLeaveImage")));
            this.btn_minimize.Size = new System.Drawing.Size(21, 21);
            // 
            // imageFolders
            // 
            this.imageFolders.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageFolders.ImageStream")));
            this.imageFolders.TransparentColor = System.Drawing.Color.Transparent;
            this.imageFolders.Images.SetKeyName(0, "Folder-App");
            this.imageFolders.Images.SetKeyName(1, "Folder-Audio");
            this.imageFolders.Images.SetKeyName(2, "Folder-Empty");
            this.imageFolders.Images.SetKeyName(3, "Folder-Files");
            this.imageFolders.Images.SetKeyName(4, "Folder-Image");
            this.imageFolders.Images.SetKeyName(5, "Folder-New");
            this.imageFolders.Images.SetKeyName(6, "Folder-Settings");
            this.imageFolders.Images.SetKeyName(7, "Folder-Video");
            this.imageFolders.Images.SetKeyName(8, "iPhone");
            this.imageFolders.Images.SetKeyName(9, "Folder");
            this.imageFolders.Images.SetKeyName(10, "Folder_Open");
            this.imageFolders.Images.SetKeyName(11, "up_folder");
            // 
            // cmScriptAdd
            // 
            this.cmScriptAdd.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiCreateBookMarke,
            this.tss_1,
            this.tsmiCreateFolder});
            this.cmScriptAdd.Name = "cmScriptTreeview";
            this.cmScriptAdd.Size = new System.Drawing.Size(145, 54);
            // 
            // tsmiCreateBookMarke
            // 
            this.tsmiCreateBookMarke.Name = "tsmiCreateBookMarke";
            this.tsmiCreateBookMarke.Size = new System.Drawing.Size(144, 22);
            this.tsmiCreateBookMarke.Text = "#新建书签";
            this.tsmiCreateBookMarke.Click += new System.EventHandler(this.tsmiCreateBookMarke_Click);
            // 
            // tss_1
            // 
            this.tss_1.Name = "tss_1";
            this.tss_1.Size = new System.Drawing.Size(141, 6);
            // 
            // tsmiCreateFolder
            // 
            this.tsmiCreateFolder.Name = "tsmiCreateFolder";
            this.tsmiCreateFolder.Size = new System.Drawing.Size(144, 22);
            this.tsmiCreateFolder.Text = "#新建文件夹";
            this.tsmiCreateFolder.Click += new System.EventHandler(this.tsmiCreateFolder_Click);
            // 
            // ndLayout
            // 
            this.ndLayout.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ndLayout.BackColor = System.Drawing.Color.FromArgb(165, 165, 165);
            this.ndLayout.Button1 = true;
            this.ndLayout.Button1Enabled = true;
            this.ndLayout.Button2 = true;
            this.ndLayout.Button2Enabled = true;
            this.ndLayout.Button3 = false;
            this.ndLayout.Button3Enabled = true;
            this.ndLayout.Button4 = false;
            this.ndLayout.Button4Enabled = true;
            this.ndLayout.InfoPanelVisible = false;
            this.ndLayout.Location = new System.Drawing.Point(20, 88);
            this.ndLayout.Name = "ndLayout";
            this.ndLayout.ndInfoTitle = "#程序管理";
            this.ndLayout.ndStatusLeft = "";
            this.ndLayout.ndStatusRight = "";
            this.ndLayout.ndStatusRightIcon = null;
            this.ndLayout.ndStatusRightVisible = true;
            this.ndLayout.Padding = new System.Windows.Forms.Padding(1);
            // 
            // ndLayout.Panel1
            // 
            this.ndLayout.Panel1.BackColor = System.Drawing.Color.FromArgb(212, 221, 229);
            this.ndLayout.Panel1.Controls.Add(this.tvBookMark);
            this.ndLayout.Panel1.Location = new System.Drawing.Point(0, 0);
            this.ndLayout.Panel1.Margin = new System.Windows.Forms.Padding(0);
            this.ndLayout.Panel1.Name = "Panel1";
            this.ndLayout.Panel1.Size = new System.Drawing.Size(200, 424);
            this.ndLayout.Panel1.TabIndex = 0;
            this.ndLayout.Panel1Width = 200;
            // 
            // ndLayout.Panel2
            // 
            this.ndLayout.Panel2.BackColor = System.Drawing.Color.White;
            this.ndLayout.Panel2.Controls.Add(this.lvBookmarks);
            this.ndLayout.Panel2.Location = new System.Drawing.Point(1, 0);
            this.ndLayout.Panel2.Margin = new System.Windows.Forms.Padding(1, 0, 0, 0);
            this.ndLayout.Panel2.Name = "Panel2";
            this.ndLayout.Panel2.Size = new System.Drawing.Size(559, 424);
            this.ndLayout.Panel2.TabIndex = 0;
            // 
            // ndLayout.Panel3
            // 
            this.ndLayout.Panel3.BackColor = System.Drawing.Color.FromArgb(226, 234, 241);
            this.ndLayout.Panel3.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.ndLayout.Panel3.Location = new System.Drawing.Point(0, 425);
            this.ndLayout.Panel3.Margin = new System.Windows.Forms.Padding(0, 1, 0, 0);
            this.ndLayout.Panel3.Name = "Panel3";
            this.ndLayout.Panel3.Size = new System.Drawing.Size(200, 1);
            this.ndLayout.Panel3.TabIndex = 4;
            // 
            // ndLayout.PanelStatus
            // 
            this.ndLayout.PanelStatus.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("ndLayout.PanelStatus.BackgroundImage")));
            this.ndLayout.PanelStatus.Controls.Add(this.btnReSelect);
            this.ndLayout.PanelStatus.Controls.Add(this.btnSelectNone);
            this.ndLayout.PanelStatus.Controls.Add(this.btnSelectAll);
            this.ndLayout.PanelStatus.Location = new System.Drawing.Point(1, 424);
            this.ndLayout.PanelStatus.Margin = new System.Windows.Forms.Padding(1, 0, 0, 0);
            this.ndLayout.PanelStatus.Name = "PanelStatus";
            this.ndLayout.PanelStatus.Size = new System.Drawing.Size(559, 23);
            this.ndLayout.PanelStatus.TabIndex = 6;
            this.ndLayout.Size = new System.Drawing.Size(762, 449);
            this.ndLayout.TabIndex = 88;
            this.ndLayout.Button2_Click += new PriviZo.Windows.Controls.ndLayoutContainer.Button2_ClickEventHandler(this.ndLayout_Button2_Click);
            this.ndLayout.Button1_Click += new PriviZo.Windows.Controls.ndLayoutContainer.Button1_ClickEventHandler(this.ndLayout_Button1_Click);
            // 
            // tvBookMark
            // 
            this.tvBookMark.AllowDrop = true;
            this.tvBookMark.BackColor = System.Drawing.Color.FromArgb(226, 234, 241);
            this.tvBookMark.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.tvBookMark.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tvBookMark.HideSelection = false;
            this.tvBookMark.ImageIndex = 0;
            this.tvBookMark.ImageList = this.imageFolders;
            this.tvBookMark.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.tvBookMark.Location = new System.Drawing.Point(0, 0);
            this.tvBookMark.Name = "tvBookMark";
            this.tvBookMark.SelectedImageIndex = 0;
            this.tvBookMark.Size = new System.Drawing.Size(200, 424);
            this.tvBookMark.TabIndex = 56;
            this.tvBookMark.AfterCollapse += new System.Windows.Forms.TreeViewEventHandler(this.tvBookMark_AfterCollapse);
            this.tvBookMark.NodeMouseHover += new System.Windows.Forms.TreeNodeMouseHoverEventHandler(this.tvBookMark_NodeMouseHover);
            this.tvBookMark.DragDrop += new System.Windows.Forms.DragEventHandler(this.tvBookMark_DragDrop);
            this.tvBookMark.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvBookMark_AfterSelect);
            this.tvBookMark.DragEnter += new System.Windows.Forms.DragEventHandler(this.tvBookMark_DragEnter);
            this.tvBookMark.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.tvBookMark_NodeMouseClick);
            this.tvBookMark.AfterExpand += new System.Windows.Forms.TreeViewEventHandler(this.tvBookMark_AfterExpand);
            this.tvBookMark.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.tvBookMark_ItemDrag);
            // 
            // lvBookmarks
            // 
            this.lvBookmarks.AllowDrop = true;
            this.lvBookmarks.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.lvBookmarks.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.chTitle});
            this.lvBookmarks.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvBookmarks.FullRowSelect = true;
            this.lvBookmarks.GridLines = true;
            this.lvBookmarks.HideSelection = false;
            this.lvBookmarks.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.lvBookmarks.Location = new System.Drawing.Point(0, 0);
            this.lvBookmarks.Name = "lvBookmarks";
            this.lvBookmarks.Size = new System.Drawing.Size(559, 424);
            this.lvBookmarks.TabIndex = 6;
            this.lvBookmarks.UseCompatibleStateImageBehavior = false;
            this.lvBookmarks.View = System.Windows.Forms.View.Details;
            this.lvBookmarks.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.lvBookmarks_MouseDoubleClick);
            this.lvBookmarks.MouseClick += new System.Windows.Forms.MouseEventHandler(this.lvBookmarks_MouseClick);
            this.lvBookmarks.DragDrop += new System.Windows.Forms.DragEventHandler(this.lvBookmarks_DragDrop);
            this.lvBookmarks.DragEnter += new System.Windows.Forms.DragEventHandler(this.lvBookmarks_DragEnter);
            this.lvBookmarks.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.lvBookmarks_ItemDrag);
            // 
            // chTitle
            // 
            this.chTitle.Text = "#名称";
            this.chTitle.Width = 546;
            // 
            // btnReSelect
            // 
            this.btnReSelect.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnReSelect.BackColor = System.Drawing.Color.Transparent;
            this.btnReSelect.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnReSelect.Location = new System.Drawing.Point(483, 0);
            this.btnReSelect.Name = "btnReSelect";
            this.btnReSelect.ndAutoSize = false;
            this.btnReSelect.ndIconHoldPlace = true;
            this.btnReSelect.ndIconImage = null;
            this.btnReSelect.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnReSelect.ndIconMore = false;
            this.btnReSelect.ndImageMouseDown = ((System.Drawing.Image)(resources.GetObject("btnReSelect.ndImageMouseDown")));
            this.btnReSelect.ndImageMouseHover = ((System.Drawing.Image)(resources.GetObject("btnReSelect.ndImageMouseHover")));
            this.btnReSelect.ndImageMouseLeave = null;
            this.btnReSelect.ndShowToolTipOnButton = false;
            this.btnReSelect.ndSplit = "19,15,19,15";
            this.btnReSelect.ndText = "#反选";
            this.btnReSelect.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnReSelect.ndTextColor = System.Drawing.Color.Black;
            this.btnReSelect.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnReSelect.ndToolTip = "";
            this.btnReSelect.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
            this.btnReSelect.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnReSelect.Size = new System.Drawing.Size(68, 24);
            this.btnReSelect.TabIndex = 91;
            this.btnReSelect.TabStop = false;
            this.btnReSelect.Click += new System.EventHandler(this.btnReSelect_Click);
            // 
            // btnSelectNone
            // 
            this.btnSelectNone.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSelectNone.BackColor = System.Drawing.Color.Transparent;
            this.btnSelectNone.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSelectNone.Location = new System.Drawing.Point(407, 0);
            this.btnSelectNone.Name = "btnSelectNone";
            this.btnSelectNone.ndAutoSize = false;
            this.btnSelectNone.ndIconHoldPlace = true;
            this.btnSelectNone.ndIconImage = null;
            this.btnSelectNone.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectNone.ndIconMore = false;
            this.btnSelectNone.ndImageMouseDown = ((System.Drawing.Image)(resources.GetObject("btnSelectNone.ndImageMouseDown")));
            this.btnSelectNone.ndImageMouseHover = ((System.Drawing.Image)(resources.GetObject("btnSelectNone.ndImageMouseHover")));
            this.btnSelectNone.ndImageMouseLeave = null;
            this.btnSelectNone.ndShowToolTipOnButton = false;
            this.btnSelectNone.ndSplit = "19,15,19,15";
            this.btnSelectNone.ndText = "#不选";
            this.btnSelectNone.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectNone.ndTextColor = System.Drawing.Color.Black;
            this.btnSelectNone.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSelectNone.ndToolTip = "";
            this.btnSelectNone.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
            this.btnSelectNone.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnSelectNone.Size = new System.Drawing.Size(68, 24);
            this.btnSelectNone.TabIndex = 90;
            this.btnSelectNone.TabStop = false;
            this.btnSelectNone.Click += new System.EventHandler(this.btnSelectNone_Click);
            // 
            // btnSelectAll
            // 
            this.btnSelectAll.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSelectAll.BackColor = System.Drawing.Color.Transparent;
            this.btnSelectAll.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSelectAll.Location = new System.Drawing.Point(331, 0);
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.ndAutoSize = false;
            this.btnSelectAll.ndIconHoldPlace = true;
            this.btnSelectAll.ndIconImage = null;
            this.btnSelectAll.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectAll.ndIconMore = false;
            this.btnSelectAll.ndImageMouseDown = ((System.Drawing.Image)(resources.GetObject("btnSelectAll.ndImageMouseDown")));
            this.btnSelectAll.ndImageMouseHover = ((System.Drawing.Image)(resources.GetObject("btnSelectAll.ndImageMouseHover")));
            this.btnSelectAll.ndImageMouseLeave = null;
            this.btnSelectAll.ndShowToolTipOnButton = false;
            this.btnSelectAll.ndSplit = "19,15,19,15";
            this.btnSelectAll.ndText = "#全选";
            this.btnSelectAll.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectAll.ndTextColor = System.Drawing.Color.Black;
            this.btnSelectAll.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSelectAll.ndToolTip = "";
            this.btnSelectAll.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
            this.btnSelectAll.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnSelectAll.Size = new System.Drawing.Size(68, 24);
            this.btnSelectAll.TabIndex = 89;
            this.btnSelectAll.TabStop = false;
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // cmStripMore
            // 
            this.cmStripMore.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiImport,
            this.tss_2,
            this.tsmiExport});
            this.cmStripMore.Name = "cmStripMore";
            this.cmStripMore.Size = new System.Drawing.Size(156, 54);
            // 
            // tsmiImport
            // 
            this.tsmiImport.Name = "tsmiImport";
            this.tsmiImport.Size = new System.Drawing.Size(155, 22);
            this.tsmiImport.Text = "#导入IE收藏夹";
            this.tsmiImport.Click += new System.EventHandler(this.tsmiImport_Click);
            // 
            // tss_2
            // 
            this.tss_2.Name = "tss_2";
            this.tss_2.Size = new System.Drawing.Size(152, 6);
            // 
            // tsmiExport
            // 
            this.tsmiExport.Name = "tsmiExport";
            this.tsmiExport.Size = new System.Drawing.Size(155, 22);
            this.tsmiExport.Text = "#导出IE收藏夹";
            this.tsmiExport.Click += new System.EventHandler(this.tsmiExport_Click);
            // 
            // ndtxtSearch
            // 
            this.ndtxtSearch.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ndtxtSearch.BackColor = System.Drawing.Color.Transparent;
            this.ndtxtSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.ndtxtSearch.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.ndtxtSearch.Location = new System.Drawing.Point(595, 54);
            this.ndtxtSearch.Name = "ndtxtSearch";
            this.ndtxtSearch.SearchMore = false;
            this.ndtxtSearch.SearchText = "";
            this.ndtxtSearch.SearchTipText = "Search";
            this.ndtxtSearch.Size = new System.Drawing.Size(186, 30);
            this.ndtxtSearch.TabIndex = 90;
            this.ndtxtSearch.Timer = true;
            this.ndtxtSearch.TimerInterval = 0.5;
            this.ndtxtSearch.TextChangedByTimer += new PriviZo.Windows.Controls.ndSearch.TextChangedByTimerEventHandler(this.ndtxtSearch_TextChangedByTimer);
            // 
            // btnAdd
            // 
            this.btnAdd.BackColor = System.Drawing.Color.FromArgb(167, 199, 211);
            this.btnAdd.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btnAdd.Image = null;
            this.btnAdd.LabelFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnAdd.LabelText = "#新建";
            this.btnAdd.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnAdd.LabelTextColor = System.Drawing.Color.White;
            this.btnAdd.Location = new System.Drawing.Point(20, 57);
            this.btnAdd.MouseDownImage = null;
            this.btnAdd.MouseHoverImage = null;
            this.btnAdd.MouseLeaveImage = null;
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.ndAutoSize = true;
            this.btnAdd.ndGuiPositionData = "0,0,0,0";
            this.btnAdd.Size = new System.Drawing.Size(95, 25);
            this.btnAdd.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.btnAdd.TabIndex = 91;
            this.btnAdd.TabStop = false;
            this.btnAdd.Click += new System.EventHandler(this.nd_btn_Add_Click);
            // 
            // btnEdit
            // 
            this.btnEdit.BackColor = System.Drawing.Color.FromArgb(167, 199, 211);
            this.btnEdit.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btnEdit.Image = null;
            this.btnEdit.LabelFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnEdit.LabelText = "#编辑";
            this.btnEdit.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnEdit.LabelTextColor = System.Drawing.Color.White;
            this.btnEdit.Location = new System.Drawing.Point(222, 57);
            this.btnEdit.MouseDownImage = null;
            this.btnEdit.MouseHoverImage = null;
            this.btnEdit.MouseLeaveImage = null;
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.ndAutoSize = true;
            this.btnEdit.ndGuiPositionData = "0,0,0,0";
            this.btnEdit.Size = new System.Drawing.Size(95, 25);
            this.btnEdit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.btnEdit.TabIndex = 92;
            this.btnEdit.TabStop = false;
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.BackColor = System.Drawing.Color.FromArgb(167, 199, 211);
            this.btnDelete.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btnDelete.Image = null;
            this.btnDelete.LabelFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnDelete.LabelText = "#删除";
            this.btnDelete.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnDelete.LabelTextColor = System.Drawing.Color.White;
            this.btnDelete.Location = new System.Drawing.Point(323, 57);
            this.btnDelete.MouseDownImage = null;
            this.btnDelete.MouseHoverImage = null;
            this.btnDelete.MouseLeaveImage = null;
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.ndAutoSize = true;
            this.btnDelete.ndGuiPositionData = "0,0,0,0";
            this.btnDelete.Size = new System.Drawing.Size(95, 25);
            this.btnDelete.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.btnDelete.TabIndex = 7;
            this.btnDelete.TabStop = false;
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnMore
            // 
            this.btnMore.BackColor = System.Drawing.Color.FromArgb(167, 199, 211);
            this.btnMore.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btnMore.Image = null;
            this.btnMore.LabelFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnMore.LabelText = "#更多";
            this.btnMore.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnMore.LabelTextColor = System.Drawing.Color.White;
            this.btnMore.Location = new System.Drawing.Point(424, 57);
            this.btnMore.MouseDownImage = null;
            this.btnMore.MouseHoverImage = null;
            this.btnMore.MouseLeaveImage = null;
            this.btnMore.Name = "btnMore";
            this.btnMore.ndAutoSize = true;
            this.btnMore.ndGuiPositionData = "0,0,0,0";
            this.btnMore.Size = new System.Drawing.Size(95, 25);
            this.btnMore.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.btnMore.TabIndex = 7;
            this.btnMore.TabStop = false;
            this.btnMore.Click += new System.EventHandler(this.btnMore_Click);
            // 
            // btn_exit
            // 
            this.btn_exit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btn_exit.BackColor = System.Drawing.Color.Transparent;
            this.btn_exit.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btn_exit.Image = null;
            this.btn_exit.LabelFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btn_exit.LabelText = "#关闭";
            this.btn_exit.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_exit.LabelTextColor = System.Drawing.Color.White;
            this.btn_exit.Location = new System.Drawing.Point(711, 564);
            this.btn_exit.MouseDownImage = null;
            this.btn_exit.MouseHoverImage = null;
            this.btn_exit.MouseLeaveImage = null;
            this.btn_exit.Name = "btn_exit";
            this.btn_exit.ndAutoSize = false;
            this.btn_exit.ndGuiPositionData = "0,0,0,0";
            this.btn_exit.Size = new System.Drawing.Size(73, 26);
            this.btn_exit.TabIndex = 93;
            this.btn_exit.TabStop = false;
            this.btn_exit.Click += new System.EventHandler(this.btn_exit_Click);
            // 
            // BookMarkForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.ClientSize = new System.Drawing.Size(800, 600);
            this.Controls.Add(this.ndtxtSearch);
            this.Controls.Add(this.btnMore);
            this.Controls.Add(this.btnDelete);
            this.Controls.Add(this.btnEdit);
            this.Controls.Add(this.btn_exit);
            this.Controls.Add(this.ndLayout);
            this.Controls.Add(this.btnAdd);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(160, 115);
            this.Name = "BookMarkForm";
            this.ndGuiPositionData = "185,70,39,73";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "#书签管理";
            this.Resize += new System.EventHandler(this.BookMarkForm_Resize);
            this.Controls.SetChildIndex(this.btnAdd, 0);
            this.Controls.SetChildIndex(this.ndLayout, 0);
            this.Controls.SetChildIndex(this.btn_exit, 0);
            this.Controls.SetChildIndex(this.btnEdit, 0);
            this.Controls.SetChildIndex(this.btnDelete, 0);
            this.Controls.SetChildIndex(this.btnMore, 0);
            this.Controls.SetChildIndex(this.ndtxtSearch, 0);
            this.Controls.SetChildIndex(this.btn_maximize, 0);
            this.Controls.SetChildIndex(this.btn_close, 0);
            this.Controls.SetChildIndex(this.btn_minimize, 0);
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).EndInit();
            this.cmScriptAdd.ResumeLayout(false);
            this.ndLayout.Panel1.ResumeLayout(false);
            this.ndLayout.Panel2.ResumeLayout(false);
            this.ndLayout.PanelStatus.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.btnReSelect)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectNone)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectAll)).EndInit();
            this.cmStripMore.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.btnAdd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnDelete)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnMore)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
