/*
 * Shows a dialog with a tree of a device's folders and files, rooted at a given path and display
 * name, and exposes the path of the node last selected. The tree loads lazily: a folder with
 * contents gets one empty-text placeholder child so it can be expanded, and BeforeExpand swaps
 * that placeholder for the real listing the first time. Every node's Tag holds its full device
 * path. AfterSelect copies that path into selectedPath, and AfterLabelEdit renames the item on the
 * device and rewrites the Tag.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.IO;

namespace WebBackup
{
    public partial class SelectFileForm : Form
    {
        private const String dPath = @"\";
        private const String dName = "移动设备";

        public bool StructureChange;
        /// <summary>
        /// Starts empty, so SelectedPath stays empty until AfterSelect has run at least once.
        /// </summary>
        private String selectedPath = String.Empty;

        public String SelectedPath
        {
            get
            {
                // The path of the last selected node, kept by AfterSelect: under Mono the tree has
                // no selected node once the dialog has closed.
                return selectedPath;
            }
        }

        public SelectFileForm()
            :this(dPath,dName)
        {
        }
        public SelectFileForm(String strPath)
        : this(strPath, dName)
        {
        }
        String DefaultPath = dPath;
        String DefaultName = dName;
        public SelectFileForm(String strPath, String strName)
        {
            InitializeComponent();
            DefaultName = strName;
            // The path is normalized by UnifiedPath before it becomes the root node's Tag.
            DefaultPath = WindowsMobile.DirectoryDevice.UnifiedPath(strPath);
        }

        private void SelectFileForm_Load(object sender, EventArgs e)
        {
            LoadTree();
            // Captions are read from resources after the tree is built, replacing the texts set by
            // the designer.
            this.Text = selmevio.ndWin32.Resource.GetInstance().GetString("WebBackup.SelectFile.FormText");
            this.btnConfirm.Text = selmevio.ndWin32.Resource.GetInstance().GetString("Common.Button.OK");
            this.btnCancel.Text = selmevio.ndWin32.Resource.GetInstance().GetString("Common.Button.Cancel");
        }

        private void LoadTree()
        {
            this.tvwTree.Nodes.Clear();
            string strRootText = DefaultName;
            TreeNode tnNode = this.tvwTree.Nodes.Add(strRootText, strRootText, "nd.Mobile");
            tnNode.Tag = DefaultPath;
            // BeforeExpand is called directly with a made-up event so the root's children are
            // loaded before it is selected and expanded; the root never gets a placeholder child
            // of its own.
            TreeViewCancelEventArgs e = new TreeViewCancelEventArgs(tnNode, false, TreeViewAction.Unknown);
            tvwTree_BeforeExpand(this.tvwTree, e);
            this.tvwTree.SelectedNode = tnNode;
            tnNode.Expand();
        }

        private void LoadFolder(TreeNode ParentNode, string strpath)
        {
            
            // Proceeds only when the node has no children or just the empty placeholder; a node
            // already filled returns at once, so expanding it again does not list the device
            // again.
            if (!(ParentNode.Nodes.Count == 0 || ParentNode.Nodes.Count == 1 && ParentNode.Nodes[0].Text == String.Empty))
            {
                return;
            }
            ParentNode.Nodes.Clear();

            List<WindowsMobile.FileItem> FSList = WindowsMobile.DirectoryDevice.GetDirectorysAndFiles(strpath);

            // Folders and files go into separate lists keyed by name, so folders are added before
            // files and each group comes out sorted by name. Add throws if one group holds two
            // items with the same name.
            SortedList<String, WindowsMobile.FileItem> SortedFolderList = new SortedList<string, WindowsMobile.FileItem>();
            SortedList<String, WindowsMobile.FileItem> SortedFileList = new SortedList<string, WindowsMobile.FileItem>();

            foreach (WindowsMobile.FileItem FS in FSList)
            {
                if (FS.IsFolder)
                {
                    SortedFolderList.Add(FS.FileName, FS);
                }
                else
                {
                    SortedFileList.Add(FS.FileName, FS);
                }
            }

            TreeNode NewNode;
            foreach (KeyValuePair<String, WindowsMobile.FileItem> fs in SortedFolderList)
            {
                NewNode = ParentNode.Nodes.Add(fs.Value.FileName, fs.Value.FileName, "nd.Folder");
                NewNode.Tag = fs.Value.FileFullPath;
                NewNode.SelectedImageKey = "nd.Folder_Open";
                if (fs.Value.SubFileOrDirectoryExist)
                {
                    // This empty-text child is the placeholder that the check at the top of
                    // LoadFolder recognizes and clears.
                    NewNode.Nodes.Add("");
                }
            }

            TreeNode tnSubNode;
            foreach (KeyValuePair<String, WindowsMobile.FileItem> fs in SortedFileList)
            {
                tnSubNode = ParentNode.Nodes.Add(fs.Value.FileName, fs.Value.FileName, "File");
                tnSubNode.Tag = fs.Value.FileFullPath;
                // Files also get a placeholder when the item reports sub-items, which makes them
                // expandable too.
                if (fs.Value.SubFileOrDirectoryExist)
                {
                    tnSubNode.Nodes.Add("");
                }
            }
            return;
        }

        private void LoadFile(TreeNode ParentNode,string strpath)
        {
            if (!(ParentNode.Nodes.Count == 0 || ParentNode.Nodes.Count == 1 && ParentNode.Nodes[0].Text == String.Empty))
            {
                return;
            }
            ParentNode.Nodes.Clear();
            List<WindowsMobile.FileItem> FSList = WindowsMobile.DirectoryDevice.GetFiles(ParentNode.Tag as String);
            TreeNode tnSubNode;
            foreach (WindowsMobile.FileItem fs in FSList)
            {
                if (fs.SubDirectoryExist == false)
                {
                    tnSubNode = ParentNode.Nodes.Add(fs.FileName, fs.FileName, "File");
                    tnSubNode.Tag = fs.FileFullPath;
                }
            }
         }

        private void tvwTree_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            TreeNode tnParNode = (TreeNode)e.Node;
            LoadFolder(tnParNode, tnParNode.Tag.ToString());
        }

        private void tvwTree_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // Tag is read with as, so a node whose Tag is not a string sets selectedPath to null.
            selectedPath = e.Node.Tag as String;
        }

        private void tvwTree_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            // Any mouse click, right clicks included, selects the clicked node, so AfterSelect
            // sees it.
            this.tvwTree.SelectedNode = e.Node;
        }

        private void tvwTree_BeforeLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            if (e.Node.Level == 0)
            {
                // The root node's label cannot be edited.
                e.CancelEdit = true;
            }
        }

        private void tvwTree_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            try
            {
                if (e.Label == null)
                {
                    // Label is null when the edit is cancelled or the text is left unchanged.
                    return;
                }
                TreeNode tnNode = e.Node;
                String OldPath = tnNode.Tag as String;

                String NewPath = OldPath.TrimEnd('\\');

                // Example: Tag "\Storage\Docs\" with label "Work" trims to "\Storage\Docs", whose
                // directory is "\Storage", giving "\Storage\Work\"; the new Tag always ends in a
                // backslash.
                NewPath = Path.GetDirectoryName(NewPath).TrimEnd('\\') + @"\" + e.Label + @"\";

                if (e.Label == null || WindowsMobile.DirectoryDevice.Rename(OldPath, e.Label) == false)
                {
                    // When the rename fails, cancelling the edit restores the old label and the
                    // Tag is left unchanged.
                    e.CancelEdit = true;
                }
                else
                {
                    e.Node.Tag = NewPath;
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
