/*
 * Lists local picture files as tickable cards, lets the user pick or create an online album, then
 * uploads the ticked files by FTP and registers them with the service in one call. The caller
 * builds the form with its helpers and a callback, then passes file paths to LoadImage. The upload
 * button runs DoUpload, which collects ticked cards and hands them to UploadToServer; that method
 * takes the folder date from GetAddTime and the album id from the combo. The combo's bound album
 * table is shared state: DoUpload reads its selected value, and GetAddTime reads its rows. Each
 * card keeps its local path in Tag, and the result reaches the caller only through the callback.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;

using selmevio.ndWin32;

using PriviZo.SDK;
using PriviZo.SDK.NetServices;
using PriviZo.SDK.Utility;
using PriviZo.Windows.Controls;

namespace PriviZo.Functions.NetCommunity
{
    /// <summary>
    /// A window that assumes the helpers and callback given to its constructor. The upload and
    /// cancel buttons are the only points that talk back to the caller.
    /// </summary>
    public class ImageCardListForm : GuiBaseForm
    {
        /// <summary>
        /// Raised once when the user finishes: success with the chosen album id as text after an
        /// upload, or false with "-1" on cancel.
        /// </summary>
        public delegate void UploadImageCallBack(ImageCardListForm sender, bool success, string albumId);
        private FtpHelper FTP;
        /// <summary>
        /// The instance created here is replaced by the constructor's argument before any service
        /// call is made.
        /// </summary>
        private ServiceHelper Service = new ServiceHelper();
        /// <summary>
        /// Supplies every user-visible string on the form, the card labels and the message boxes.
        /// </summary>
        private selmevio.ndWin32.Resource ndResource = selmevio.ndWin32.Resource.GetInstance();
        /// <summary>
        /// Holds the album id as text after a successful upload. It stays null until then.
        /// </summary>
        private string selectedId;
        /// <summary>
        /// May be null. Both call sites check it before invoking.
        /// </summary>
        private UploadImageCallBack callback;

        private System.ComponentModel.IContainer components;
        private PriviZo.Windows.Controls.ndButton btn_Upload;
        private System.Windows.Forms.FlowLayoutPanel flp_Content;
        internal PriviZo.Windows.Controls.ndButton btnSelectAll;
        internal PriviZo.Windows.Controls.ndButton btnSelectNone;
        internal PriviZo.Windows.Controls.ndButton btnReSelect;
        private System.Windows.Forms.Label lblWebCategory;
        private System.Windows.Forms.ComboBox cbbWebCategory;
        private PriviZo.Windows.Controls.ndButton ndBtnCreateCategory;
        private PriviZo.Windows.Controls.ndPanel nd_pnl_Bottom;
        private PriviZo.Windows.Controls.ndButton ndBtnCancel;

        /// <summary>
        /// The service and FTP helpers come from the caller. Both must be set before
        /// InitializeComponent, because InitControls loads the album list through Service.
        /// </summary>
        public ImageCardListForm(ServiceHelper service, FtpHelper ftp, UploadImageCallBack callback)
        {
            this.Service = service;
            this.FTP = ftp;
            this.callback = callback;
            InitializeComponent();
        }

        /// <summary>
        /// Base setup runs first, then the album combo is filled without forcing a selection, so
        /// the combo keeps its default first item.
        /// </summary>
        protected override void InitControls()
        {
            base.InitControls();
            LoadWebAlbum();
        }

        /// <summary>
        /// Replaces the "#" texts set in InitializeComponent with resource strings. It also
        /// relabels cards that are already in the panel, since cards added later by LoadImage set
        /// their own labels.
        /// </summary>
        protected override void SetInterface()
        {
            base.SetInterface();
            btnSelectAll.ndText = ndResource.GetString("Common.Button.SelectAll");
            btnSelectNone.ndText = ndResource.GetString("Common.Button.SelectNone");
            btnReSelect.ndText = ndResource.GetString("Common.Button.ReSelect");

            lblWebCategory.Text = ndResource.GetString("Photos.Label.Category");
            ndBtnCreateCategory.ndText = ndResource.GetString("Photos.Form.CreateWebAlbum");
            btn_Upload.ndText = ndResource.GetString("Common.Button.Upload");
            ndBtnCancel.ndText = ndResource.GetString("Common.Button.Cancel");

            // Every child of flp_Content is cast to ImageCard. LoadImage adds nothing else, so any
            // other control placed there would throw here.
            foreach (ImageCard ic in this.flp_Content.Controls)
            {
                ic.LabelName = ndResource.GetString("Photos.Label.Name");
                ic.LabelLocation = ndResource.GetString("Photos.Label.Address");
                ic.LabelInfo = ndResource.GetString("Photos.Label.Label");
            }
        }

        public void LoadImage(List<string> imageFileList)
        {
            // Replaces any earlier list. A null or empty list leaves the panel empty.
            this.flp_Content.Controls.Clear();

            if (imageFileList != null && imageFileList.Count > 0)
            {
                int i = 0;
                foreach (var file in imageFileList)
                {
                    ImageCard ic = new ImageCard();
                    // The width is read from the panel when the card is made. Resizing the panel
                    // later does not resize existing cards.
                    ic.Width = flp_Content.Width - 28;
                    ic.LabelName = ndResource.GetString("Photos.Label.Name");
                    ic.LabelLocation = ndResource.GetString("Photos.Label.Address");
                    ic.LabelInfo = ndResource.GetString("Photos.Label.Label");
                    // The file name without its extension becomes the default picture name. For
                    // example, "C:\pics\beach.jpg" gives "beach", which is sent as the "name"
                    // column unless the user edits it.
                    ic.TextName = Path.GetFileNameWithoutExtension(file);
                    ic.TextLocation = string.Empty;
                    ic.TextInfo = string.Empty;

                    // Tag keeps the full local path. UploadToServer reads Tag, not Name, to find
                    // the file to send.
                    ic.Image = Common.GetImageFormFile(file);
                    ic.Name = file;
                    ic.Tag = file;
                    // New cards start ticked, so all pictures upload unless the user unticks some.
                    ic.Checked = true;

                    flp_Content.Controls.Add(ic);

                    i++;
                }
            }
        }

        private void LoadWebAlbum()
        {
            LoadWebAlbum(false);
        }

        /// <summary>
        /// With refresh false the binding's default selection is kept. With refresh true the last
        /// album is selected.
        /// </summary>
        private void LoadWebAlbum(bool refresh)
        {
            try
            {
                // Any failure, including an exception, keeps the previous combo contents.
                DataTable table = Service.GetPicAlbum();
                if (table != null)
                {
                    // Name is shown to the user, and AlbumId becomes SelectedValue, which DoUpload
                    // converts to the target album id.
                    this.cbbWebCategory.DataSource = table;
                    this.cbbWebCategory.DisplayMember = "Name";
                    this.cbbWebCategory.ValueMember = "AlbumId";
                    // After an album is created, the last row is selected, on the basis that the
                    // new album is listed last.
                    if (refresh && cbbWebCategory.Items.Count > 0)
                    {
                        this.cbbWebCategory.SelectedIndex = cbbWebCategory.Items.Count - 1;
                    }
                }
            }
            catch
            { }
        }

        /// <summary>
        /// Returns true only when UploadToServer registered at least one picture. Every false
        /// result has already shown the user a message before it returns.
        /// </summary>
        private bool DoUpload()
        {
            bool blnSuccess = false;
            List<ImageCard> icList = new List<ImageCard>();
            // Only ticked cards are collected. If none are ticked, the user is told and nothing is
            // sent.
            foreach (Control ctrl in flp_Content.Controls)
            {
                // The type test skips any child that is not a card, so only ImageCard controls can
                // be collected.
                if (ctrl is ImageCard)
                {
                    ImageCard ic = ctrl as ImageCard;
                    if (ic != null && ic.Checked)
                    {
                        icList.Add(ic);
                    }
                }
            }

            if (icList.Count > 0)
            {
                // The upload button already requires at least one album in the combo. A null
                // SelectedValue would convert to 0 here.
                int albumid = Convert.ToInt32(cbbWebCategory.SelectedValue);
                try
                {
                    // An exception during upload or registration is treated the same as a plain
                    // failure.
                    blnSuccess = UploadToServer(icList, albumid);
                }
                catch
                { }

                if (!blnSuccess)
                {
                    MessageBox.Show(ndResource.GetString("Photos.Message.UploadPhotoFail"), ndResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1);
                }
                else
                {
                    // Set only on success. This is the id the callback reports.
                    selectedId = albumid.ToString();
                }
            }
            else
            {
                MessageBox.Show(ndResource.GetString("Photos.Message.NoSelectUploadPhoto"), ndResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1);
            }

            return blnSuccess;
        }

        /// <summary>
        /// Builds one row per picture that uploaded successfully, with all columns typed as string.
        /// The int album id is stored in its string form. Returns false without calling the service
        /// when no picture got through.
        /// </summary>
        private bool UploadToServer(List<ImageCard> icList, int albumid)
        {
            DataTable dt = new DataTable("PhotoInfoTable");
            dt.Columns.Add("albumid", typeof(string));
            dt.Columns.Add("name", typeof(string));
            dt.Columns.Add("position", typeof(string));
            dt.Columns.Add("address", typeof(string));
            dt.Columns.Add("taglist", typeof(string));

            string remoteFile = string.Empty;
            string localFile = string.Empty;
            // Despite the name, this holds the album's creation date from GetAddTime, so later
            // uploads to an older album still go under that album's date folder.
            string today = GetAddTime((DataTable)cbbWebCategory.DataSource, albumid);
            // Integer division buckets albums by hundreds. For example, album 1234 goes under
            // folder "12", and albums 0–99 share folder "0".
            string folderid = (albumid / 100).ToString();

            int count = icList.Count;
            int success = 0;
            int fail = 0;
            // Each ticked picture is uploaded in turn. A failed picture is counted and skipped, so
            // the rest still go out.
            for (int i = 0; i < icList.Count; i++)
            {
                // Tag was set to the full local path by LoadImage.
                localFile = icList[i].Tag.ToString();
                // Example: album 1234 with a .jpg gives upload/<yyyy-MM-dd>/12/1234/<new
                // guid>.jpg. The guid keeps two pictures with the same file name from overwriting
                // each other.
                remoteFile = string.Format("upload/{0}/{1}/{2}/{3}{4}", today, folderid, albumid, Guid.NewGuid(), Path.GetExtension(localFile));

                // The returned code is compared with UploadCode.OK before the loop moves on. Any
                // other code counts as a failure for that picture.
                var ret = FTP.UploadAsync(localFile, remoteFile);
                if (ret == UploadCode.OK)
                {
                    success++;
                    // Only pictures whose FTP upload returned OK are registered. The stored
                    // "address" is the remote path, not the local one.
                    DataRow dr = dt.NewRow();
                    dr["albumid"] = albumid;
                    dr["name"] = icList[i].TextName;
                    dr["position"] = icList[i].TextLocation;
                    dr["address"] = remoteFile;
                    dr["taglist"] = icList[i].TextInfo;

                    dt.Rows.Add(dr);
                }
                else
                {
                    fail++;
                }
            }


            // All successful pictures are registered with a single AddPic call. The method returns
            // true if at least one picture went through, even when others failed.
            if (dt.Rows.Count > 0)
            {
                // The id returned by AddPic fills the {0} slot of the success message.
                int imageid = Service.AddPic(dt);


                // Blocks the calling thread, which is the UI thread here, for two seconds before
                // the success message appears.
                System.Threading.Thread.Sleep(2000);
                MessageBox.Show(string.Format(ndResource.GetString("Photos.Message.UploadPhotoSuccess"), imageid), ndResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Returns the album's AddTime as yyyy-MM-dd, so every picture in an album lands in the
        /// same dated folder. If the album is not found, or its date cannot be read, today's date
        /// is used.
        /// </summary>
        private string GetAddTime(DataTable table, int albumid)
        {
            // Starts from the current date, so a missing album, a null table or an exception all
            // fall through to it.
            string dt = DateTime.Today.ToString("yyyy-MM-dd");
            try
            {
                if (table != null && table.Rows.Count > 0)
                {
                    foreach (DataRow dr in table.Rows)
                    {
                        // The column is read as "AlbumID" while the combo binds "AlbumId".
                        // DataTable column lookup ignores case when the name is unambiguous. A
                        // value that cannot be converted throws and ends the whole scan, so the
                        // current date is kept.
                        if (Convert.ToInt32(dr["AlbumID"]) == albumid)
                        {
                            // On a match the loop stops at once, so the first row with that id
                            // decides the folder.
                            dt = string.Format("{0:yyyy-MM-dd}", Convert.ToDateTime(dr["AddTime"]));
                            break;
                        }
                    }
                }
            }
            catch
            { }

            return dt;
        }

        /// <summary>
        /// If the dialog is not confirmed, nothing is sent and the album list is left as it is.
        /// </summary>
        private void DoCreateWebAlbum()
        {
            string categoryName;
            int categoryId;

            // The dialog returns both the name and the id of the new album. Both are passed on to
            // the service before the list is reloaded.
            if (CreateWebAlbumForm.ShowDialog(this, out categoryName, out categoryId) == DialogResult.OK)
            {
                Service.AddPicAlbum(categoryName, categoryId);

                // Reloads with refresh set so the combo moves to the last listed album.
                LoadWebAlbum(true);
            }
        }

        /// <summary>
        /// The callback fires only after a successful upload. On failure the form stays open with
        /// the cards as they were, so the user can retry.
        /// </summary>
        private void btn_OK_Click(object sender, EventArgs e)
        {
            // An album must exist before uploading. Otherwise the user is asked to create one
            // first.
            if (cbbWebCategory.Items.Count > 0)
            {
                if (DoUpload() && callback != null)
                {
                    callback(this, true, selectedId);
                }
            }
            else
            {
                MessageBox.Show(ndResource.GetString("Photos.Message.CreateAnAlbum"), ndResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1);
            }
        }

        private void ndBtnCreateCategory_Click(object sender, EventArgs e)
        {
            DoCreateWebAlbum();
        }

        private void ndBtnCancel_Click(object sender, EventArgs e)
        {
            if (callback != null)
            {
                // Cancel reports failure with "-1" as the album id. Closing the form is left to
                // the callback.
                callback(this, false, "-1");
            }
        }

        /// <summary>
        /// Ticks every card, so the next upload sends all listed pictures.
        /// </summary>
        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            foreach (Control ctrl in flp_Content.Controls)
            {
                if (ctrl is ImageCard)
                {
                    ImageCard ic = ctrl as ImageCard;
                    ic.Checked = true;
                }
            }
        }

        /// <summary>
        /// Unticks every card. An upload right after this shows the no-selection message instead of
        /// sending anything.
        /// </summary>
        private void btnSelectNone_Click(object sender, EventArgs e)
        {
            foreach (Control ctrl in flp_Content.Controls)
            {
                if (ctrl is ImageCard)
                {
                    ImageCard ic = ctrl as ImageCard;
                    ic.Checked = false;
                }
            }
        }

        private void btnReSelect_Click(object sender, EventArgs e)
        {
            foreach (Control ctrl in flp_Content.Controls)
            {
                if (ctrl is ImageCard)
                {
                    ImageCard ic = ctrl as ImageCard;
                    // Flips each card, so ticked pictures become unticked and the reverse.
                    ic.Checked = !ic.Checked;
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout: the card panel fills the client area above the bottom panel that
        /// holds the buttons and the album combo. The close, maximize and minimize buttons come
        /// from the base form and are only given new images and positions here. The "#" texts are
        /// overwritten in SetInterface, and each button's Click event is wired to its handler
        /// above.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NetCommunity.ImageCardListForm));
            this.flp_Content = new System.Windows.Forms.FlowLayoutPanel();
            this.nd_pnl_Bottom = new PriviZo.Windows.Controls.ndPanel();
            this.ndBtnCancel = new PriviZo.Windows.Controls.ndButton();
            this.cbbWebCategory = new System.Windows.Forms.ComboBox();
            this.btnSelectAll = new PriviZo.Windows.Controls.ndButton();
            this.btn_Upload = new PriviZo.Windows.Controls.ndButton();
            this.ndBtnCreateCategory = new PriviZo.Windows.Controls.ndButton();
            this.btnSelectNone = new PriviZo.Windows.Controls.ndButton();
            this.btnReSelect = new PriviZo.Windows.Controls.ndButton();
            this.lblWebCategory = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).BeginInit();
            this.nd_pnl_Bottom.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ndBtnCancel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectAll)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_Upload)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ndBtnCreateCategory)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectNone)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnReSelect)).BeginInit();
            this.SuspendLayout();
            // 
            // btn_close
            // 
            this.btn_close.Image = ((System.Drawing.Image)(resources.GetObject("btn_close.Image")));
            this.btn_close.Location = new System.Drawing.Point(751, 0);
            this.btn_close.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseDownImage")));
            this.btn_close.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseHoverImage")));
            this.btn_close.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseLeaveImage")));
            this.btn_close.Size = new System.Drawing.Size(39, 21);
            // 
            // btn_maximize
            // 
            this.btn_maximize.Image = ((System.Drawing.Image)(resources.GetObject("btn_maximize.Image")));
            this.btn_maximize.Location = new System.Drawing.Point(722, 0);
            this.btn_maximize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseDownImage")));
            this.btn_maximize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseHoverImage")));
            this.btn_maximize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseLeaveImage")));
            this.btn_maximize.Size = new System.Drawing.Size(29, 21);
            // 
            // btn_minimize
            // 
            this.btn_minimize.Image = ((System.Drawing.Image)(resources.GetObject("btn_minimize.Image")));
            this.btn_minimize.Location = new System.Drawing.Point(691, 0);
            this.btn_minimize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseDownImage")));
            this.btn_minimize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseHoverImage")));
            this.btn_minimize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseLeaveImage")));
            this.btn_minimize.Size = new System.Drawing.Size(31, 21);
            // 
            // flp_Content
            // 
            this.flp_Content.AutoScroll = true;
            this.flp_Content.BackColor = System.Drawing.Color.White;
            this.flp_Content.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.flp_Content.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flp_Content.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.flp_Content.Location = new System.Drawing.Point(0, 0);
            this.flp_Content.Name = "flp_Content";
            this.flp_Content.Size = new System.Drawing.Size(800, 539);
            this.flp_Content.TabIndex = 108;
            // 
            // nd_pnl_Bottom
            // 
            this.nd_pnl_Bottom.BackColor = System.Drawing.Color.White;
            this.nd_pnl_Bottom.Controls.Add(this.ndBtnCancel);
            this.nd_pnl_Bottom.Controls.Add(this.cbbWebCategory);
            this.nd_pnl_Bottom.Controls.Add(this.btnSelectAll);
            this.nd_pnl_Bottom.Controls.Add(this.btn_Upload);
            this.nd_pnl_Bottom.Controls.Add(this.ndBtnCreateCategory);
            this.nd_pnl_Bottom.Controls.Add(this.btnSelectNone);
            this.nd_pnl_Bottom.Controls.Add(this.btnReSelect);
            this.nd_pnl_Bottom.Controls.Add(this.lblWebCategory);
            this.nd_pnl_Bottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.nd_pnl_Bottom.Location = new System.Drawing.Point(0, 539);
            this.nd_pnl_Bottom.Name = "nd_pnl_Bottom";
            this.nd_pnl_Bottom.ndBackgroundImage = global::PriviZo.Functions.NetCommunity.Properties.Resources.BottomPanel_Background;
            this.nd_pnl_Bottom.ndSplit = "1,5,1,1";
            this.nd_pnl_Bottom.Size = new System.Drawing.Size(800, 61);
            this.nd_pnl_Bottom.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.Split;
            this.nd_pnl_Bottom.TabIndex = 115;
            // 
            // ndBtnCancel
            // 
            this.ndBtnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right))));
            this.ndBtnCancel.BackColor = System.Drawing.Color.Transparent;
            this.ndBtnCancel.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.ndBtnCancel.Location = new System.Drawing.Point(386, 20);
            this.ndBtnCancel.Name = "ndBtnCancel";
            this.ndBtnCancel.ndAutoSize = false;
            this.ndBtnCancel.ndIconHoldPlace = true;
            this.ndBtnCancel.ndIconImage = null;
            this.ndBtnCancel.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ndBtnCancel.ndIconMore = false;
            this.ndBtnCancel.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.button2_d;
            this.ndBtnCancel.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.button2_h;
            this.ndBtnCancel.ndImageMouseLeave = global::PriviZo.Functions.NetCommunity.Properties.Resources.button2;
            this.ndBtnCancel.ndShowToolTipOnButton = false;
            this.ndBtnCancel.ndSplit = "3,3,3,3";
            this.ndBtnCancel.ndText = "#取消";
            this.ndBtnCancel.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ndBtnCancel.ndTextColor = System.Drawing.Color.Black;
            this.ndBtnCancel.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.ndBtnCancel.ndToolTip = "";
            this.ndBtnCancel.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.ndBtnCancel.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.ndBtnCancel.Size = new System.Drawing.Size(73, 23);
            this.ndBtnCancel.TabIndex = 115;
            this.ndBtnCancel.TabStop = false;
            this.ndBtnCancel.Click += new System.EventHandler(this.ndBtnCancel_Click);
            // 
            // cbbWebCategory
            // 
            this.cbbWebCategory.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.cbbWebCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbbWebCategory.FormattingEnabled = true;
            this.cbbWebCategory.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.cbbWebCategory.Location = new System.Drawing.Point(75, 22);
            this.cbbWebCategory.Name = "cbbWebCategory";
            this.cbbWebCategory.Size = new System.Drawing.Size(149, 20);
            this.cbbWebCategory.TabIndex = 113;
            // 
            // btnSelectAll
            // 
            this.btnSelectAll.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right))));
            this.btnSelectAll.BackColor = System.Drawing.Color.Transparent;
            this.btnSelectAll.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSelectAll.Location = new System.Drawing.Point(580, 20);
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.ndAutoSize = false;
            this.btnSelectAll.ndIconHoldPlace = true;
            this.btnSelectAll.ndIconImage = ((System.Drawing.Image)(resources.GetObject("btnSelectAll.ndIconImage")));
            this.btnSelectAll.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectAll.ndIconMore = false;
            this.btnSelectAll.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.Item_Selected;
            this.btnSelectAll.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.Item_Selected;
            this.btnSelectAll.ndImageMouseLeave = null;
            this.btnSelectAll.ndShowToolTipOnButton = false;
            this.btnSelectAll.ndSplit = "19,15,19,15";
            this.btnSelectAll.ndText = "#全选";
            this.btnSelectAll.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectAll.ndTextColor = System.Drawing.Color.Black;
            this.btnSelectAll.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSelectAll.ndToolTip = "";
            this.btnSelectAll.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnSelectAll.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnSelectAll.Size = new System.Drawing.Size(68, 24);
            this.btnSelectAll.TabIndex = 109;
            this.btnSelectAll.TabStop = false;
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // btn_Upload
            // 
            this.btn_Upload.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right))));
            this.btn_Upload.BackColor = System.Drawing.Color.Transparent;
            this.btn_Upload.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btn_Upload.Location = new System.Drawing.Point(307, 20);
            this.btn_Upload.Name = "btn_Upload";
            this.btn_Upload.ndAutoSize = false;
            this.btn_Upload.ndIconHoldPlace = true;
            this.btn_Upload.ndIconImage = null;
            this.btn_Upload.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_Upload.ndIconMore = false;
            this.btn_Upload.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.button2_d;
            this.btn_Upload.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.button2_h;
            this.btn_Upload.ndImageMouseLeave = global::PriviZo.Functions.NetCommunity.Properties.Resources.button2;
            this.btn_Upload.ndShowToolTipOnButton = false;
            this.btn_Upload.ndSplit = "3,3,3,3";
            this.btn_Upload.ndText = "#上传";
            this.btn_Upload.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_Upload.ndTextColor = System.Drawing.Color.Black;
            this.btn_Upload.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btn_Upload.ndToolTip = "";
            this.btn_Upload.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btn_Upload.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btn_Upload.Size = new System.Drawing.Size(73, 23);
            this.btn_Upload.TabIndex = 107;
            this.btn_Upload.TabStop = false;
            this.btn_Upload.Click += new System.EventHandler(this.btn_OK_Click);
            // 
            // ndBtnCreateCategory
            // 
            this.ndBtnCreateCategory.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right))));
            this.ndBtnCreateCategory.BackColor = System.Drawing.Color.Transparent;
            this.ndBtnCreateCategory.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.ndBtnCreateCategory.Location = new System.Drawing.Point(230, 20);
            this.ndBtnCreateCategory.Name = "ndBtnCreateCategory";
            this.ndBtnCreateCategory.ndAutoSize = false;
            this.ndBtnCreateCategory.ndIconHoldPlace = true;
            this.ndBtnCreateCategory.ndIconImage = null;
            this.ndBtnCreateCategory.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ndBtnCreateCategory.ndIconMore = false;
            this.ndBtnCreateCategory.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.button2_d;
            this.ndBtnCreateCategory.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.button2_h;
            this.ndBtnCreateCategory.ndImageMouseLeave = global::PriviZo.Functions.NetCommunity.Properties.Resources.button2;
            this.ndBtnCreateCategory.ndShowToolTipOnButton = false;
            this.ndBtnCreateCategory.ndSplit = "3,3,3,3";
            this.ndBtnCreateCategory.ndText = "#创建相册";
            this.ndBtnCreateCategory.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ndBtnCreateCategory.ndTextColor = System.Drawing.Color.Black;
            this.ndBtnCreateCategory.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.ndBtnCreateCategory.ndToolTip = "";
            this.ndBtnCreateCategory.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.ndBtnCreateCategory.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.ndBtnCreateCategory.Size = new System.Drawing.Size(71, 23);
            this.ndBtnCreateCategory.TabIndex = 114;
            this.ndBtnCreateCategory.TabStop = false;
            this.ndBtnCreateCategory.Click += new System.EventHandler(this.ndBtnCreateCategory_Click);
            // 
            // btnSelectNone
            // 
            this.btnSelectNone.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right))));
            this.btnSelectNone.BackColor = System.Drawing.Color.Transparent;
            this.btnSelectNone.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSelectNone.Location = new System.Drawing.Point(649, 20);
            this.btnSelectNone.Name = "btnSelectNone";
            this.btnSelectNone.ndAutoSize = false;
            this.btnSelectNone.ndIconHoldPlace = true;
            this.btnSelectNone.ndIconImage = global::PriviZo.Functions.NetCommunity.Properties.Resources.SelectNone;
            this.btnSelectNone.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectNone.ndIconMore = false;
            this.btnSelectNone.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.Item_Selected;
            this.btnSelectNone.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.Item_Selected;
            this.btnSelectNone.ndImageMouseLeave = null;
            this.btnSelectNone.ndShowToolTipOnButton = false;
            this.btnSelectNone.ndSplit = "19,15,19,15";
            this.btnSelectNone.ndText = "#不选";
            this.btnSelectNone.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectNone.ndTextColor = System.Drawing.Color.Black;
            this.btnSelectNone.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSelectNone.ndToolTip = "";
            this.btnSelectNone.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnSelectNone.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnSelectNone.Size = new System.Drawing.Size(68, 24);
            this.btnSelectNone.TabIndex = 110;
            this.btnSelectNone.TabStop = false;
            this.btnSelectNone.Click += new System.EventHandler(this.btnSelectNone_Click);
            // 
            // btnReSelect
            // 
            this.btnReSelect.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right))));
            this.btnReSelect.BackColor = System.Drawing.Color.Transparent;
            this.btnReSelect.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnReSelect.Location = new System.Drawing.Point(718, 20);
            this.btnReSelect.Name = "btnReSelect";
            this.btnReSelect.ndAutoSize = false;
            this.btnReSelect.ndIconHoldPlace = true;
            this.btnReSelect.ndIconImage = global::PriviZo.Functions.NetCommunity.Properties.Resources.SelectInv;
            this.btnReSelect.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnReSelect.ndIconMore = false;
            this.btnReSelect.ndImageMouseDown = global::PriviZo.Functions.NetCommunity.Properties.Resources.Item_Selected;
            this.btnReSelect.ndImageMouseHover = global::PriviZo.Functions.NetCommunity.Properties.Resources.Item_Selected;
            this.btnReSelect.ndImageMouseLeave = null;
            this.btnReSelect.ndShowToolTipOnButton = false;
            this.btnReSelect.ndSplit = "19,15,19,15";
            this.btnReSelect.ndText = "#反选";
            this.btnReSelect.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnReSelect.ndTextColor = System.Drawing.Color.Black;
            this.btnReSelect.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnReSelect.ndToolTip = "";
            this.btnReSelect.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnReSelect.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnReSelect.Size = new System.Drawing.Size(68, 24);
            this.btnReSelect.TabIndex = 111;
            this.btnReSelect.TabStop = false;
            this.btnReSelect.Click += new System.EventHandler(this.btnReSelect_Click);
            // 
            // lblWebCategory
            // 
            this.lblWebCategory.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left))));
            this.lblWebCategory.BackColor = System.Drawing.Color.Transparent;
            this.lblWebCategory.Location = new System.Drawing.Point(6, 25);
            this.lblWebCategory.Name = "lblWebCategory";
            this.lblWebCategory.Size = new System.Drawing.Size(64, 19);
            this.lblWebCategory.TabIndex = 112;
            this.lblWebCategory.Text = "#分类：";
            this.lblWebCategory.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ImageCardListForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.ClientSize = new System.Drawing.Size(800, 600);
            this.Controls.Add(this.flp_Content);
            this.Controls.Add(this.nd_pnl_Bottom);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.Name = "ImageCardListForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Controls.SetChildIndex(this.nd_pnl_Bottom, 0);
            this.Controls.SetChildIndex(this.flp_Content, 0);
            this.Controls.SetChildIndex(this.btn_minimize, 0);
            this.Controls.SetChildIndex(this.btn_maximize, 0);
            this.Controls.SetChildIndex(this.btn_close, 0);
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).EndInit();
            this.nd_pnl_Bottom.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ndBtnCancel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectAll)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_Upload)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ndBtnCreateCategory)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectNone)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnReSelect)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
