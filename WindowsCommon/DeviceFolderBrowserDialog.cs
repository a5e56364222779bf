/*
 * A modal dialog for picking a folder on the phone from a tree that is filled lazily. The
 * constructor builds a single root node, stores the normalized root path in its Tag and loads its
 * direct children. Each child that has subfolders gets an empty placeholder node so it shows an
 * expand marker. BeforeExpand swaps that placeholder for the real children on the first expansion.
 * OK normalizes the selected node's Tag again and stores it as SelectedPath.
 */
using System;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsMobile;

namespace WindowsCommon
{
    /// <summary>
    /// 选择手机上的文件夹：树的根是 rootPath（显示为 rootName），SelectedPath 以 "\" 结尾
    /// </summary>
    public class DeviceFolderBrowserDialog : GuiBaseForm
    {
        private TreeView treeView;
        private Button btnOK;
        private Button btnCancel;
        /// <summary>
        /// Stays empty unless OK was pressed while a node was selected.
        /// </summary>
        private string selectedPath = string.Empty;

        public DeviceFolderBrowserDialog(string rootPath, string rootName)
        {
            InitializeComponent();
            this.btnOK.Text = Resource.GetInstance().GetString("Common.Button.OK");
            this.btnCancel.Text = Resource.GetInstance().GetString("Common.Button.Cancel");

            string root = DirectoryDevice.UnifiedPath(rootPath);
            // The root's key is its lower-cased path, while children use item.Key. Every node's
            // Tag holds the path that AddSubFolders and btnOK_Click read back.
            TreeNode node = this.treeView.Nodes.Add(root.ToLower(), rootName);
            node.Tag = root;
            AddSubFolders(node);
            node.Expand();
            this.treeView.SelectedNode = node;
        }

        /// <summary>
        /// 选中的手机文件夹，如 "\My Documents\"
        /// </summary>
        public string SelectedPath
        {
            get { return selectedPath; }
        }

        /// <summary>
        /// 读出文件夹的子文件夹；有子文件夹的节点先放一个空节点，展开时再读
        /// </summary>
        private void AddSubFolders(TreeNode node)
        {
            // Clearing first removes the placeholder, so calling this again does not add the
            // children twice.
            node.Nodes.Clear();
            foreach (FileItem item in DirectoryDevice.GetDirectorys(node.Tag as string))
            {
                TreeNode child = node.Nodes.Add(item.Key, item.FileName);
                child.Tag = item.FileFullPath;
                if (item.SubDirectoryExist)
                {
                    child.Nodes.Add(string.Empty);
                }
            }
        }

        private void treeView_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            // A placeholder is recognized as a single child with no Tag. Loaded children carry
            // path Tags, so a folder is read only on its first expansion.
            if (e.Node.Nodes.Count == 1 && e.Node.Nodes[0].Tag == null)
            {
                AddSubFolders(e.Node);
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // With nothing selected, the click does nothing and the dialog stays open.
            if (this.treeView.SelectedNode == null)
            {
                return;
            }
            this.selectedPath = DirectoryDevice.UnifiedPath(this.treeView.SelectedNode.Tag as string);
            this.DialogResult = DialogResult.OK;
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin();
        }

        private void InitializeComponent()
        {
            this.treeView = new TreeView();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            // 
            // treeView
            // 
            this.treeView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.treeView.HideSelection = false;
            this.treeView.Location = new System.Drawing.Point(30, 52);
            this.treeView.Name = "treeView";
            this.treeView.Size = new System.Drawing.Size(310, 300);
            this.treeView.TabIndex = 0;
            this.treeView.BeforeExpand += new TreeViewCancelEventHandler(this.treeView_BeforeExpand);
            // 
            // btnOK
            // 
            this.btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnOK.Location = new System.Drawing.Point(184, 362);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 1;
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(265, 362);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 2;
            // 
            // DeviceFolderBrowserDialog
            // 
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(370, 405);
            this.Controls.Add(this.treeView);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DeviceFolderBrowserDialog";
            this.ndGuiPositionData = "180,60,20,55";
            this.Resizeable = true;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }
    }
}
