/*
 * Builds a display-only properties dialog summarizing several selected files and folders. The
 * constructor first creates the controls, then replaces the designer's placeholder captions with
 * localized strings from Resource. It then walks the item list once, counting files and folders
 * and collecting distinct type names and parent directories. FileHelper supplies the per-path
 * sizes, which are summed into the size label. Any exception during that summary is caught, so
 * labels set before the failure keep their values. Dispose releases the component container, which
 * owns the image list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Text;
using System.Windows.Forms;
using WindowsMobile;
using selmevio.ndWin32;

namespace WindowsCommon
{
    public class MultiAttributeForm : Form
    {
        // Fields
        private Button btnCancel;
        private Button btnOK;
        /// <summary>
        /// Both attribute check boxes are disabled in the designer and never checked here, so only
        /// their captions are shown.
        /// </summary>
        private CheckBox checkBoxHide;
        private CheckBox checkBoxReadOnly;
        private IContainer components;
        /// <summary>
        /// This list is created with the components container, so Dispose frees it. Its single
        /// image is keyed System.Files, the key the constructor uses to pick the icon.
        /// </summary>
        internal ImageList images;
        private Label labelInclude;
        private Label labelLocation;
        private Label labelSize;
        private Label labelTitleAttribute;
        private Label labelTitleLocation;
        private Label labelTitleSize;
        private Label labelTitleType;
        private Label labelType;
        private PictureBox pictureBoxIcon;
        private StraightLine straightLine1;
        private StraightLine straightLine4;
        private TabControl tabControl;
        private TabPage tabPage1;

        // Methods
        public MultiAttributeForm(List<FileItem> itemList)
        {
            // This call must come first. Every control field stays null until InitializeComponent
            // creates it, so the caption assignments below would throw without it.
            this.InitializeComponent();
            this.Text = Resource.GetInstance().GetString("MultiAttribute.Text");
            this.tabPage1.Text = Resource.GetInstance().GetString("Attribute.TabPage.text");
            this.labelTitleType.Text = Resource.GetInstance().GetString("MultiAttribute.Label.Type");
            this.labelTitleLocation.Text = Resource.GetInstance().GetString("Attribute.Label.Location");
            this.labelTitleSize.Text = Resource.GetInstance().GetString("Attribute.Label.Size");
            this.labelTitleAttribute.Text = Resource.GetInstance().GetString("Attribute.Label.Attribute");
            this.checkBoxReadOnly.Text = Resource.GetInstance().GetString("Attribute.CheckBox.ReadOnly");
            this.checkBoxHide.Text = Resource.GetInstance().GetString("Attribute.CheckBox.Hide");
            this.btnOK.Text = Resource.GetInstance().GetString("Common.Button.OK");
            this.btnCancel.Text = Resource.GetInstance().GetString("Common.Button.Cancel");
            try
            {
                StringCollection path = new StringCollection();
                int fileCount = 0;
                int folderCount = 0;
                List<string> typeNames = new List<string>();
                List<string> directories = new List<string>();
                string typeName = string.Empty;
                string directory = string.Empty;

                foreach (FileItem item in itemList)
                {
                    path.Add(item.FileFullPath);
                    if (item.IsFolder)
                    {
                        folderCount++;
                    }
                    else
                    {
                        fileCount++;
                    }
                    typeName = FileInfomation.GetFileTypeName(item.FileName);
                    if ((typeName != null) && (!typeNames.Contains(typeName)))
                    {
                        typeNames.Add(typeName);
                    }
                    // Trailing backslashes are trimmed so that a folder reports its parent:
                    // "\Docs\Sub\" becomes "\Docs\Sub" and yields "\Docs" rather than "\Docs\Sub".
                    // Directories are compared lowercased, so "\A" and "\a" count as one location.
                    directory = Path.GetDirectoryName(item.FileFullPath.TrimEnd(new char[] { '\\' }));
                    if (!directories.Contains(directory.ToLower()))
                    {
                        directories.Add(directory.ToLower());
                    }
                }
                string format = Resource.GetInstance().GetString("Attribute.Label.NumInclude");
                // Both counts are grouped with separators, so 1234 files is shown as "1,234".
                this.labelInclude.Text = string.Format(format, fileCount.ToString("#,##0"), folderCount.ToString("#,##0"));

                if (typeNames.Count == 1)
                {
                    // This uses the name looked up for the last item in the list, not an entry
                    // taken from typeNames.
                    this.labelType.Text = typeName;
                }
                else
                {
                    this.labelType.Text = Resource.GetInstance().GetString("MultiAttribute.Label.MultiType");
                }
                if (directories.Count == 1)
                {
                    // This shows the last item's directory in its original casing, even though
                    // uniqueness was checked on the lowercased forms.
                    this.labelLocation.Text = Resource.GetInstance().GetString("MultiAttribute.Label.AllLocation") + " " + directory;
                }
                else
                {
                    this.labelLocation.Text = Resource.GetInstance().GetString("MultiAttribute.Label.MultiLocation");
                }
                List<FileStructItem> pathInfo = FileHelper.GetPathInfo(path);
                long totalSize = 0L;
                foreach (FileStructItem item2 in pathInfo)
                {
                    totalSize += item2.FilesSize;
                }
                // The label joins the unit-scaled size from FileUnify.GetSize with the exact byte
                // count, formatted with separators and placed into the localized Byte pattern.
                this.labelSize.Text = FileUnify.GetSize(totalSize) + string.Format(Resource.GetInstance().GetString("Attribute.Label.Byte"), (totalSize.ToString("#,##0")));
                this.pictureBoxIcon.Image = this.images.Images["System.Files"];
                // The window icon is converted from the same bitmap shown in the picture box.
                base.Icon = System.Drawing.Icon.FromHandle(new System.Drawing.Bitmap(this.pictureBoxIcon.Image).GetHicon());
            }
            catch
            {
            }
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MultiAttributeForm));
            this.tabControl = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.checkBoxHide = new System.Windows.Forms.CheckBox();
            this.checkBoxReadOnly = new System.Windows.Forms.CheckBox();
            this.labelInclude = new System.Windows.Forms.Label();
            this.labelSize = new System.Windows.Forms.Label();
            this.labelTitleAttribute = new System.Windows.Forms.Label();
            this.labelTitleSize = new System.Windows.Forms.Label();
            this.labelLocation = new System.Windows.Forms.Label();
            this.labelType = new System.Windows.Forms.Label();
            this.labelTitleLocation = new System.Windows.Forms.Label();
            this.labelTitleType = new System.Windows.Forms.Label();
            this.pictureBoxIcon = new System.Windows.Forms.PictureBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.images = new System.Windows.Forms.ImageList(this.components);
            this.straightLine4 = new WindowsCommon.StraightLine();
            this.straightLine1 = new WindowsCommon.StraightLine();
            this.tabControl.SuspendLayout();
            this.tabPage1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).BeginInit();
            this.SuspendLayout();
            // 
            // tabControl
            // 
            this.tabControl.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.tabControl.Controls.Add(this.tabPage1);
            this.tabControl.Location = new System.Drawing.Point(12, 12);
            this.tabControl.Name = "tabControl";
            this.tabControl.SelectedIndex = 0;
            this.tabControl.Size = new System.Drawing.Size(310, 352);
            this.tabControl.TabIndex = 1;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.checkBoxHide);
            this.tabPage1.Controls.Add(this.checkBoxReadOnly);
            this.tabPage1.Controls.Add(this.labelInclude);
            this.tabPage1.Controls.Add(this.labelSize);
            this.tabPage1.Controls.Add(this.labelTitleAttribute);
            this.tabPage1.Controls.Add(this.labelTitleSize);
            this.tabPage1.Controls.Add(this.labelLocation);
            this.tabPage1.Controls.Add(this.labelType);
            this.tabPage1.Controls.Add(this.labelTitleLocation);
            this.tabPage1.Controls.Add(this.labelTitleType);
            this.tabPage1.Controls.Add(this.straightLine4);
            this.tabPage1.Controls.Add(this.straightLine1);
            this.tabPage1.Controls.Add(this.pictureBoxIcon);
            this.tabPage1.Location = new System.Drawing.Point(4, 21);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(302, 327);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "#常规";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // checkBoxHide
            // 
            this.checkBoxHide.AutoSize = true;
            this.checkBoxHide.Enabled = false;
            this.checkBoxHide.Location = new System.Drawing.Point(89, 164);
            this.checkBoxHide.Name = "checkBoxHide";
            this.checkBoxHide.Size = new System.Drawing.Size(54, 16);
            this.checkBoxHide.TabIndex = 16;
            this.checkBoxHide.Text = "#隐藏";
            this.checkBoxHide.UseVisualStyleBackColor = true;
            // 
            // checkBoxReadOnly
            // 
            this.checkBoxReadOnly.AutoSize = true;
            this.checkBoxReadOnly.Enabled = false;
            this.checkBoxReadOnly.Location = new System.Drawing.Point(89, 142);
            this.checkBoxReadOnly.Name = "checkBoxReadOnly";
            this.checkBoxReadOnly.Size = new System.Drawing.Size(54, 16);
            this.checkBoxReadOnly.TabIndex = 16;
            this.checkBoxReadOnly.Text = "#只读";
            this.checkBoxReadOnly.UseVisualStyleBackColor = true;
            // 
            // labelInclude
            // 
            this.labelInclude.AutoSize = true;
            this.labelInclude.Location = new System.Drawing.Point(87, 28);
            this.labelInclude.Name = "labelInclude";
            this.labelInclude.Size = new System.Drawing.Size(143, 12);
            this.labelInclude.TabIndex = 15;
            this.labelInclude.Text = "1024 个文件，13个文件夹";
            // 
            // labelSize
            // 
            this.labelSize.AutoSize = true;
            this.labelSize.Location = new System.Drawing.Point(87, 111);
            this.labelSize.Name = "labelSize";
            this.labelSize.Size = new System.Drawing.Size(149, 12);
            this.labelSize.TabIndex = 15;
            this.labelSize.Text = "2.42 MB (2,539,520 字节)";
            // 
            // labelTitleAttribute
            // 
            this.labelTitleAttribute.AutoSize = true;
            this.labelTitleAttribute.Location = new System.Drawing.Point(6, 143);
            this.labelTitleAttribute.Name = "labelTitleAttribute";
            this.labelTitleAttribute.Size = new System.Drawing.Size(41, 12);
            this.labelTitleAttribute.TabIndex = 15;
            this.labelTitleAttribute.Text = "#属性:";
            // 
            // labelTitleSize
            // 
            this.labelTitleSize.AutoSize = true;
            this.labelTitleSize.Location = new System.Drawing.Point(6, 111);
            this.labelTitleSize.Name = "labelTitleSize";
            this.labelTitleSize.Size = new System.Drawing.Size(41, 12);
            this.labelTitleSize.TabIndex = 15;
            this.labelTitleSize.Text = "#大小:";
            // 
            // labelLocation
            // 
            this.labelLocation.AutoSize = true;
            this.labelLocation.Location = new System.Drawing.Point(87, 86);
            this.labelLocation.Name = "labelLocation";
            this.labelLocation.Size = new System.Drawing.Size(179, 12);
            this.labelLocation.TabIndex = 15;
            this.labelLocation.Text = "\\Storage Card\\Panda PC Suite\\";
            // 
            // labelType
            // 
            this.labelType.AutoSize = true;
            this.labelType.Location = new System.Drawing.Point(87, 61);
            this.labelType.Name = "labelType";
            this.labelType.Size = new System.Drawing.Size(95, 12);
            this.labelType.TabIndex = 15;
            this.labelType.Text = "应用程序 (.exe)";
            // 
            // labelTitleLocation
            // 
            this.labelTitleLocation.AutoSize = true;
            this.labelTitleLocation.Location = new System.Drawing.Point(6, 86);
            this.labelTitleLocation.Name = "labelTitleLocation";
            this.labelTitleLocation.Size = new System.Drawing.Size(41, 12);
            this.labelTitleLocation.TabIndex = 15;
            this.labelTitleLocation.Text = "#位置:";
            // 
            // labelTitleType
            // 
            this.labelTitleType.AutoSize = true;
            this.labelTitleType.Location = new System.Drawing.Point(6, 61);
            this.labelTitleType.Name = "labelTitleType";
            this.labelTitleType.Size = new System.Drawing.Size(41, 12);
            this.labelTitleType.TabIndex = 15;
            this.labelTitleType.Text = "#类型:";
            // 
            // pictureBoxIcon
            // 
            this.pictureBoxIcon.Location = new System.Drawing.Point(6, 12);
            this.pictureBoxIcon.Name = "pictureBoxIcon";
            this.pictureBoxIcon.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxIcon.TabIndex = 0;
            this.pictureBoxIcon.TabStop = false;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(247, 366);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "#取消";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(166, 366);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "#确定";
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // images
            // 
            this.images.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("images.ImageStream")));
            this.images.TransparentColor = System.Drawing.Color.Transparent;
            this.images.Images.SetKeyName(0, "System.Files");
            // 
            // straightLine4
            // 
            this.straightLine4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.straightLine4.BackColor = System.Drawing.Color.Transparent;
            this.straightLine4.ForeColor = System.Drawing.Color.DarkGray;
            this.straightLine4.LineStyle = WindowsCommon.StraightLine.StraightLineStyle.Horizontal;
            this.straightLine4.LineWidth = 1;
            this.straightLine4.Location = new System.Drawing.Point(6, 126);
            this.straightLine4.Name = "straightLine4";
            this.straightLine4.Size = new System.Drawing.Size(290, 14);
            this.straightLine4.TabIndex = 14;
            this.straightLine4.Text = "straightLine1";
            // 
            // straightLine1
            // 
            this.straightLine1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.straightLine1.BackColor = System.Drawing.Color.Transparent;
            this.straightLine1.ForeColor = System.Drawing.Color.DarkGray;
            this.straightLine1.LineStyle = WindowsCommon.StraightLine.StraightLineStyle.Horizontal;
            this.straightLine1.LineWidth = 1;
            this.straightLine1.Location = new System.Drawing.Point(6, 44);
            this.straightLine1.Name = "straightLine1";
            this.straightLine1.Size = new System.Drawing.Size(290, 14);
            this.straightLine1.TabIndex = 14;
            this.straightLine1.Text = "straightLine1";
            // 
            // MultiAttributeForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(334, 394);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.tabControl);
            this.Name = "MultiAttributeForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "#多个项目 属性";
            this.tabControl.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).EndInit();
            this.ResumeLayout(false);

        }

        protected override void Dispose(bool disposing)
        {
            // Disposing the container also frees the image list registered with it. This is
            // skipped when disposing is false, as on finalizer calls.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
