/*
 * Shows the pictures in the phone's My Pictures folder as thumbnails. Each picture is copied to a
 * PC cache folder, and its list item is keyed by the phone path, with the local copy in Tag.
 * Adding copies chosen PC files to the phone under unused names, then reloads the whole list.
 * Uploading needs an earlier successful LoginService call; the selected local copies are then
 * handed, with a connected FtpHelper, to ImageCardListForm.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using selmevio.ndWin32;
using PriviZo.Functions.NetCommunity;
using PriviZo.SDK.NetServices;
using PriviZo.SDK.Utility;
using WindowsMobile;
using Common = PriviZo.SDK.Utility.Common;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 照片：手机“我的图片”（My Documents\My Pictures）中的照片。添加把电脑上的图片放进手机相册，
    /// 网站的“存到相册”命令经 UpdaLoadFiles 放入；上传把选中的照片经 009 的 ImageCardListForm 传到
    /// 网络相册。上传须先经网站命令 LoginService 登录社区。
    /// </summary>
    public class PhotoForm : GuiBaseForm
    {
        /// <summary>
        /// 列出和添加的图片类型
        /// </summary>
        private static readonly string[] PictureTypes = { ".jpg", ".jpeg", ".png", ".gif", ".bmp" };

        private readonly Resource ndResource;
        private readonly ServiceHelper Service = new ServiceHelper();
        private readonly FileHelper fileHelper = new FileHelper();
        /// <summary>
        /// 手机照片在电脑上的副本：缩略图和上传都用它
        /// </summary>
        private readonly string cacheFolder = Folder.TempFolder + "Photos\\";
        /// <summary>
        /// Set only by LoginService; btnUpload_Click refuses to upload while it is false.
        /// </summary>
        private bool isLogin;

        private ListView lvwPhoto;
        private ImageList imlPhoto;
        private ndPictureButton btnAdd;
        private ndPictureButton btnUpload;
        private ndPictureButton btn_exit;

        public PhotoForm(Resource resource)
        {
            this.ndResource = resource;
            InitializeComponent();
            this.AddToControl(this.btn_exit);
        }

        private void InitializeComponent()
        {
            this.lvwPhoto = new ListView();
            this.imlPhoto = new ImageList();
            this.btnAdd = new ndPictureButton();
            this.btnUpload = new ndPictureButton();
            this.btn_exit = new ndPictureButton();
            this.SuspendLayout();
            // 
            // imlPhoto
            // 
            this.imlPhoto.ColorDepth = ColorDepth.Depth32Bit;
            this.imlPhoto.ImageSize = new Size(80, 80);
            // 
            // lvwPhoto
            // 
            this.lvwPhoto.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lvwPhoto.LargeImageList = this.imlPhoto;
            this.lvwPhoto.Location = new Point(17, 88);
            this.lvwPhoto.Name = "lvwPhoto";
            this.lvwPhoto.Size = new Size(606, 340);
            this.lvwPhoto.TabIndex = 1;
            this.lvwPhoto.View = View.LargeIcon;
            this.InitButton(this.btnAdd, "btnAdd", new Point(17, 60), new Size(73, 23));
            this.btnAdd.Click += new EventHandler(this.btnAdd_Click);
            this.InitButton(this.btnUpload, "btnUpload", new Point(96, 60), new Size(73, 23));
            this.btnUpload.Click += new EventHandler(this.btnUpload_Click);
            this.InitButton(this.btn_exit, "btn_exit", new Point(550, 440), new Size(73, 26));
            this.btn_exit.Click += delegate { this.Close(); };
            // 
            // PhotoForm
            // 
            this.ClientSize = new Size(640, 480);
            this.Controls.Add(this.lvwPhoto);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.btnUpload);
            this.Controls.Add(this.btn_exit);
            this.MaximizeBox = false;
            this.Name = "PhotoForm";
            this.ndGuiPositionData = "185,70,39,73";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void InitControls()
        {
            base.InitControls();
            // Photos are loaded here, after the base form's own initialisation, not in the
            // constructor.
            LoadPhotos();
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = ndResource.GetString("Main.Button.Photo");
            this.btnAdd.LabelText = ndResource.GetString("Common.Button.Add");
            this.btnUpload.LabelText = ndResource.GetString("Common.Button.Upload");
            this.btn_exit.LabelText = ndResource.GetString("Common.Button.Close");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetListSkin(false, btnAdd, btnUpload, btn_exit);
        }

        /// <summary>
        /// 用网站命令带来的令牌登录社区；没有登录上时提示并停止。autoUpload 时登录后马上把手机上的
        /// 照片交给 ImageUploadListForm（上传后它打开网站上的相册）。
        /// </summary>
        public void LoginService(string target, bool autoUpload)
        {
            // The login result is stored so later upload clicks can check it; a failed login also
            // sets it back to false.
            isLogin = Service.Login(target);
            if (!isLogin)
            {
                ShowMessage(ndResource.GetString("Main.Message.NoLogin"));
                return;
            }
            if (autoUpload)
            {
                // With autoUpload, the local copy of every listed photo is passed, not only the
                // selected ones.
                new ImageUploadListForm(Service, LocalPhotos(false)).Show();
            }
        }

        /// <summary>
        /// 把电脑上的图片放进手机的“我的图片”（同名时改为 name_1、name_2…），再重新列出照片；
        /// showMessage 时告诉用户放进了几张（网站“存到相册”命令这样调用）。
        /// </summary>
        public void UpdaLoadFiles(bool showMessage, List<string> paths)
        {
            int count = 0;
            string folder = PhotoFolder;
            // An empty folder means nothing is copied, but the list is still reloaded and the
            // message reports 0.
            if (folder.Length > 0)
            {
                foreach (string path in paths)
                {
                    // The target is the phone folder plus the source file name, made unique by
                    // GetFileName; only copies that succeed are counted.
                    if (fileHelper.CopyToDevice(path, GetFileName(folder + Path.GetFileName(path))))
                    {
                        count++;
                    }
                }
            }
            // Reloads even when nothing was copied, so the list matches the phone's current
            // contents.
            LoadPhotos();
            if (showMessage)
            {
                ShowMessage(string.Format(ndResource.GetString("Photos.Message.SavePhotoSuccess"), count));
            }
        }

        /// <summary>
        /// 手机的“我的图片”；没有连接手机时为空
        /// </summary>
        private static string PhotoFolder
        {
            get
            {
                string documents = new DeviceFolder().Documents;
                // An empty Documents path gives an empty result, which callers treat as no phone
                // folder.
                return documents.Length > 0 ? documents + "My Pictures\\" : string.Empty;
            }
        }

        /// <summary>
        /// 把手机“我的图片”中的图片复制到电脑上的副本目录并列出；项的 Name 是手机路径，Tag 是副本
        /// </summary>
        private void LoadPhotos()
        {
            // Both lists are cleared together, because each item's image index must match its
            // position in imlPhoto.
            this.lvwPhoto.Items.Clear();
            this.imlPhoto.Images.Clear();
            string folder = PhotoFolder;
            // When the folder is not on the device (this includes an empty path), the list stays
            // empty.
            if (!new DeviceFolder().Contains(folder))
            {
                return;
            }
            Folder.CheckFolder(cacheFolder);
            foreach (FileItem item in DirectoryDevice.GetFiles(folder))
            {
                string local = cacheFolder + item.FileName;
                // The extension check ignores case. A file whose copy fails is skipped, so every
                // listed item has a local copy in Tag.
                if (Array.IndexOf(PictureTypes, Path.GetExtension(item.FileName).ToLower()) < 0 || !fileHelper.CopyFromDevice(item.FileFullPath, local))
                {
                    continue;
                }
                this.imlPhoto.Images.Add(Thumbnail(local));
                // The image index is Count - 1, the thumbnail just added, which keeps items and
                // thumbnails in step.
                ListViewItem lvi = this.lvwPhoto.Items.Add(item.FileFullPath, item.FileName, this.imlPhoto.Images.Count - 1);
                lvi.Tag = local;
            }
        }

        /// <summary>
        /// 照片按比例缩放到缩略图框中间；读不出的图片为空白
        /// </summary>
        private Image Thumbnail(string file)
        {
            Bitmap thumb = new Bitmap(this.imlPhoto.ImageSize.Width, this.imlPhoto.ImageSize.Height);
            using (Image image = Common.GetImageFormFile(file))
            using (Graphics g = Graphics.FromImage(thumb))
            {
                if (image != null)
                {
                    // The smaller of the two ratios keeps the aspect: a 160x120 image gives scale
                    // min(0.5, 0.667) = 0.5 and size 80x60, drawn at (0, 10) inside the 80x80 box.
                    float scale = Math.Min((float)thumb.Width / image.Width, (float)thumb.Height / image.Height);
                    int width = (int)(image.Width * scale);
                    int height = (int)(image.Height * scale);
                    g.DrawImage(image, (thumb.Width - width) / 2, (thumb.Height - height) / 2, width, height);
                }
            }
            return thumb;
        }

        /// <summary>
        /// 照片在电脑上的副本：selectedOnly 时只要选中的
        /// </summary>
        private List<string> LocalPhotos(bool selectedOnly)
        {
            List<string> files = new List<string>();
            foreach (ListViewItem lvi in this.lvwPhoto.Items)
            {
                if (!selectedOnly || lvi.Selected)
                {
                    // Tag always holds the local copy path set by LoadPhotos.
                    files.Add((string)lvi.Tag);
                }
            }
            return files;
        }

        /// <summary>
        /// 手机上已有同名文件时依次试 name_1、name_2…
        /// </summary>
        private static string GetFileName(string fileName)
        {
            int i = 1;
            // name is the directory prefix plus the base name. If "...\a.jpg" exists,
            // "...\a_1.jpg" is tried, then "...\a_2.jpg", until a name is free on the phone.
            string name = fileName.Substring(0, fileName.LastIndexOf('\\') + 1) + Path.GetFileNameWithoutExtension(fileName);
            string ext = Path.GetExtension(fileName);
            while (FileDevice.Exists(fileName))
            {
                fileName = name + "_" + i.ToString() + ext;
                i++;
            }
            return fileName;
        }

        private void ShowMessage(string text)
        {
            MessageBox.Show(text, ndResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            // Gives "*.jpg;*.jpeg;*.png;*.gif;*.bmp", used both inside the filter description and
            // as the filter pattern.
            string types = "*" + string.Join(";*", PictureTypes);
            using (OpenFileDialog ofd = new OpenFileDialog())
            {
                ofd.Filter = string.Format(ndResource.GetString("Common.Type.SupportFileType"), "(" + types + ")") + "|" + types;
                ofd.Multiselect = true;
                if (ofd.ShowDialog(this) == DialogResult.OK)
                {
                    // Manual adds pass false, so no count message is shown.
                    UpdaLoadFiles(false, new List<string>(ofd.FileNames));
                }
            }
        }

        /// <summary>
        /// 选中的照片交给 ImageCardListForm 上传（FTP 地址取 Settings.ini 的设置）；它报告结束时关掉它
        /// </summary>
        private void btnUpload_Click(object sender, EventArgs e)
        {
            if (!isLogin)
            {
                ShowMessage(ndResource.GetString("Main.Message.NoLogin"));
                return;
            }
            List<string> files = LocalPhotos(true);
            if (files.Count == 0)
            {
                ShowMessage(ndResource.GetString("Photos.Message.NoSelectUploadPhoto"));
                return;
            }
            FtpHelper ftp = new FtpHelper();
            // Server, user name and password are read with NetUtility.GetQueryValue by key.
            ftp.Connect(NetUtility.GetQueryValue("FtpServer"), NetUtility.GetQueryValue("FtpName"), NetUtility.GetQueryValue("FtpPws"));
            // The completion callback closes the card form whether or not the upload succeeded;
            // albumId is not used here.
            ImageCardListForm cards = new ImageCardListForm(Service, ftp, delegate(ImageCardListForm form, bool success, string albumId)
            {
                form.Close();
            });
            cards.Show();
            // Images are loaded after the form is shown.
            cards.LoadImage(files);
        }
    }
}
