namespace WebBackup
{
    partial class SelectFileForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SelectFileForm));
            this.tvwTree = new System.Windows.Forms.TreeView();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.btnConfirm = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.imageFolders = new System.Windows.Forms.ImageList(this.components);
            this.SuspendLayout();
            // 
            // tvwTree
            // 
            this.tvwTree.ImageIndex = 0;
            this.tvwTree.ImageList = this.imageList1;
            this.tvwTree.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.tvwTree.Location = new System.Drawing.Point(12, 12);
            this.tvwTree.Name = "tvwTree";
            this.tvwTree.SelectedImageIndex = 0;
            this.tvwTree.Size = new System.Drawing.Size(288, 276);
            this.tvwTree.TabIndex = 0;
            this.tvwTree.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.tvwTree_AfterLabelEdit);
            this.tvwTree.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvwTree_BeforeExpand);
            this.tvwTree.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvwTree_AfterSelect);
            this.tvwTree.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.tvwTree_NodeMouseClick);
            this.tvwTree.BeforeLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.tvwTree_BeforeLabelEdit);
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "nd.Mobile");
            this.imageList1.Images.SetKeyName(1, "nd.Folder");
            this.imageList1.Images.SetKeyName(2, "nd.Folder_Open");
            this.imageList1.Images.SetKeyName(3, "Mobile");
            this.imageList1.Images.SetKeyName(4, "nd.Card");
            this.imageList1.Images.SetKeyName(5, "File");
            // 
            // btnConfirm
            // 
            this.btnConfirm.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnConfirm.Location = new System.Drawing.Point(142, 302);
            this.btnConfirm.Name = "btnConfirm";
            this.btnConfirm.Size = new System.Drawing.Size(75, 23);
            this.btnConfirm.TabIndex = 1;
            this.btnConfirm.Text = "#确定";
            this.btnConfirm.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(225, 302);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "#取消";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // imageFolders
            // 
            this.imageFolders.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageFolders.ImageStream")));
            this.imageFolders.TransparentColor = System.Drawing.Color.Transparent;
            this.imageFolders.Images.SetKeyName(0, "nd.Mobile");
            this.imageFolders.Images.SetKeyName(1, "system.Folder");
            this.imageFolders.Images.SetKeyName(2, "system.Folder.Transparent");
            // 
            // SelectFileForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(312, 337);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnConfirm);
            this.Controls.Add(this.tvwTree);
            this.Name = "SelectFileForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "#文件目录";
            this.Load += new System.EventHandler(this.SelectFileForm_Load);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.TreeView tvwTree;
        private System.Windows.Forms.Button btnConfirm;
        private System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.ImageList imageFolders;
        internal System.Windows.Forms.ImageList imageList1;
    }
}
