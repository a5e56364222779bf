/*
 * Fills a properties dialog for one file or folder item. The constructor builds the designer
 * controls, replaces the placeholder captions with strings from the Resource singleton, then
 * copies the item's name, location, type, size, content counts, timestamps and attribute flags
 * into the labels. Folder totals come from a FileStructItem, which is passed in or fetched by path
 * when missing. The root path "\" gets its own name and location and blank times. ShowText catches
 * every exception, so a failure partway leaves the later controls with their designer text.
 */
using System;
using System.Text;
using System.Windows.Forms;
using selmevio.ndWin32;

namespace WindowsCommon
{
    public partial class AttributeForm : Form
    { 
        /// <summary>
        /// Passing null lets ShowText look up folder totals itself when the item is a folder.
        /// </summary>
        public AttributeForm(WindowsMobile.FileItem item):this(item,null)
        { 
        }

        public AttributeForm(WindowsMobile.FileItem item, WindowsMobile.FileStructItem folderitem)
        {
            // Must run first, because it creates every control that the next two calls write to.
            InitializeComponent();
            this.SetInterface();
            this.ShowText(item, folderitem); 
        }

        private void SetInterface()
        {
            tabPage1.Text = Resource.GetInstance().GetString("Attribute.TabPage.text");
            labelTitleType.Text = Resource.GetInstance().GetString("Attribute.Label.Type");
            labelTitleBewrite.Text = Resource.GetInstance().GetString("Attribute.Label.Bewrite");
            labelTitleLocation.Text = Resource.GetInstance().GetString("Attribute.Label.Location");
            labelTitleSize.Text = Resource.GetInstance().GetString("Attribute.Label.Size");
            labelTitleInclude.Text = Resource.GetInstance().GetString("Attribute.Label.Include");
            labelTitleCreateTime.Text = Resource.GetInstance().GetString("Attribute.Label.CreateTime");
            labelTitleWriteTime.Text = Resource.GetInstance().GetString("Attribute.Label.WriteTime");
            labelTitleAccessTime.Text = Resource.GetInstance().GetString("Attribute.Label.AccessTime");
            labelTitleAttribute.Text = Resource.GetInstance().GetString("Attribute.Label.Attribute");
            checkBoxReadOnly.Text = Resource.GetInstance().GetString("Attribute.CheckBox.ReadOnly");
            checkBoxHide.Text = Resource.GetInstance().GetString("Attribute.CheckBox.Hide");
            btnOK.Text = Resource.GetInstance().GetString("Common.Button.OK");
            btnCancel.Text = Resource.GetInstance().GetString("Common.Button.Cancel");
        }

        private void ShowText(WindowsMobile.FileItem item, WindowsMobile.FileStructItem folderitem)
        {
            try
            {
                // Only a folder with no supplied totals triggers the lookup, so callers that
                // already hold the totals avoid querying the path again.
                if (item.IsFolder && folderitem == null)
                {
                    folderitem = WindowsMobile.FileHelper.GetPathInfo(item.FileFullPath);
                }
             
                // The root has no name or parent directory of its own, so it is handled
                // separately.
                if (item.FileFullPath != "\\")
                {
                    this.Text = item.FileName + " " + Resource.GetInstance().GetString("FileManage.Menu.Atttribute");
                    this.textBoxName.Text = item.FileName;
                    this.labelBewrite.Text = item.FileName;
                    // Trimming the trailing backslash first makes GetDirectoryName return the
                    // folder's parent: "\Storage Card\Docs\" becomes "\Storage Card\Docs", giving
                    // "\Storage Card".
                    this.labelLocation.Text = System.IO.Path.GetDirectoryName(item.FileFullPath.TrimEnd('\\'));
                    this.labelCreateTime.Text = item.CreationTime.ToString("yyyy-MM-dd，HH:mm:ss");
                    this.labelWriteTime.Text = item.LastWriteTime.ToString("yyyy-MM-dd，HH:mm:ss");
                    this.labelAccessTime.Text = item.LastAccessTime.ToString("yyyy-MM-dd，HH:mm:ss");
                }
                else
                {
                    this.Text = "\\ " + Resource.GetInstance().GetString("FileManage.Menu.Atttribute");
                    this.textBoxName.Text = "\\";
                    this.labelBewrite.Text = string.Empty;
                    this.labelLocation.Text = "\\";
                    this.labelCreateTime.Text = string.Empty;
                    this.labelWriteTime.Text = string.Empty;
                    this.labelAccessTime.Text = string.Empty;
                }

                // A file gets its type name plus the extension in brackets, so "a.txt" ends with
                // "(.txt)".
                this.labelType.Text = item.IsFolder ? Resource.GetInstance().GetString("FileManage.FolderSubItem.Folder") : WindowsMobile.FileInfomation.GetFileTypeName(item.FileName) + string.Format("({0})", System.IO.Path.GetExtension(item.FileName));         
                string strFormat = Resource.GetInstance().GetString("Attribute.Label.NumInclude");
                 
                if (item.IsFolder)
                {
                    this.pictureBoxIcon.Image = this.images.Images["system.Folder"];

                    if (folderitem != null)
                    {
                        // The "#,##0" format groups thousands, so 2539520 bytes shows as
                        // "2,539,520" after the size from FileUnify.GetSize.
                        this.labelSize.Text = FileUnify.GetSize(folderitem.FilesSize) + string.Format(Resource.GetInstance().GetString("Attribute.Label.Byte"), folderitem.FilesSize.ToString("#,##0"));
                        this.labelInclude.Text = string.Format(strFormat, folderitem.FilesCount.ToString("#,##0"), folderitem.FoldersCount.ToString("#,##0"));
                    }else
                    {
                        // Without folder totals, the item's own FileSize is shown and both counts
                        // are reported as zero.
                        this.labelSize.Text = FileUnify.GetSize(item.FileSize) + string.Format(Resource.GetInstance().GetString("Attribute.Label.Byte"), item.FileSize.ToString("#,##0")); 
                        this.labelInclude.Text = string.Format(strFormat, "0", "0");
                    }
                }
                else
                {
                    this.pictureBoxIcon.Image = (WindowsMobile.FileInfomation.GetFileIcon(item.FileName).ToBitmap());
                    this.labelSize.Text = FileUnify.GetSize(item.FileSize) + string.Format(Resource.GetInstance().GetString("Attribute.Label.Byte"), item.FileSize.ToString("#,##0"));
                    // A file always counts as one file and no folders.
                    this.labelInclude.Text = string.Format(strFormat, "1", "0");
                }

                // Bit 1 is the read-only flag and bit 2 the hidden flag, as in Win32 file
                // attributes; the check boxes are disabled, so they only display these bits.
                this.checkBoxReadOnly.Checked = (item.FileAttributes & 1) == 1;
                this.checkBoxHide.Checked = (item.FileAttributes & 2) == 2;   
                // The window icon is made from the picture box image, so it matches the folder
                // image or the file's icon chosen above.
                this.Icon = System.Drawing.Icon.FromHandle(new System.Drawing.Bitmap(this.pictureBoxIcon.Image).GetHicon());
            }
            catch { }
        }
    }
}
