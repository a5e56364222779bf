/*
 * A dialog for adding or editing either a single bookmark or a bookmark folder in a shared
 * BookMarkManage tree; ShowMode picks which of the four jobs it does. The constructor stores the
 * manager, a selected UUID and the mode. InitControls then shows only the fields that mode needs
 * and, in edit modes, fills them from the selected node. btnOK_Click checks the text, rejects a
 * name that already exists among the siblings, builds the node's file path, and inserts or updates
 * the node through the manager before closing with DialogResult.OK. The close buttons end with
 * Cancel, and each resize reshapes the window to its background image.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Text; 

using selmevio.ndWin32;


namespace selmevio.iPhone.PcSuite {
    public class BookmarkAddEdit : GuiBaseForm {
        /// <summary>
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components;
        private PriviZo.Windows.Controls.ndButton btn_exit;
        private PriviZo.Windows.Controls.ndButton btnOK;
        private System.Windows.Forms.ImageList imageFolders;
        private PriviZo.Windows.Controls.ndLabel lblFolderName;
        private PriviZo.Windows.Controls.ndTextc txtFolderName;
        private PriviZo.Windows.Controls.ndTextc txtTitle;
        private PriviZo.Windows.Controls.ndLabel lblTitle;
        private PriviZo.Windows.Controls.ndTextc txtUrl;
        private PriviZo.Windows.Controls.ndLabel lblUrl;
        /// <summary>
        /// In the add modes this is the UUID of the parent under which the new node is created; in
        /// the edit modes it is the UUID of the node being changed.
        /// </summary>
        private String selectUUID = String.Empty;
        /// <summary>
        /// Every lookup, duplicate check, insert and update in this form goes through this manager,
        /// so the caller sees changes in the same instance it passed in.
        /// </summary>
        private ndBookMark.BookMarkManage book;

        /// <summary>
        /// Decides which fields InitControls hides or fills, which boxes checkTextBox requires, and
        /// which branch btnOK_Click runs.
        /// </summary>
        private ShowMode showmode;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows 窗体设计器生成的代码
        /// <summary>
        /// 设计器支持所需的方法 - 不要使用代码编辑器修改
        /// 此方法的内容。
        /// </summary>

        private void InitializeComponent() 
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BookmarkAddEdit));
            this.btn_exit = new PriviZo.Windows.Controls.ndButton();
            this.btnOK = new PriviZo.Windows.Controls.ndButton();
            this.imageFolders = new System.Windows.Forms.ImageList(this.components);
            this.lblFolderName = new PriviZo.Windows.Controls.ndLabel();
            this.txtFolderName = new PriviZo.Windows.Controls.ndTextc();
            this.txtTitle = new PriviZo.Windows.Controls.ndTextc();
            this.lblTitle = new PriviZo.Windows.Controls.ndLabel();
            this.txtUrl = new PriviZo.Windows.Controls.ndTextc();
            this.lblUrl = new PriviZo.Windows.Controls.ndLabel();
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnOK)).BeginInit();
            this.SuspendLayout();
            // 
            // btn_close
            // 
            this.btn_close.Image = ((System.Drawing.Image)(resources.GetObject("btn_close.Image")));
            this.btn_close.Location = new System.Drawing.Point(330, 0);
            this.btn_close.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseDownImage")));
            this.btn_close.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseHoverImage")));
            this.btn_close.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseLeaveImage")));
            this.btn_close.Size = new System.Drawing.Size(39, 21);
            // 
            // btn_maximize
            // 
            this.btn_maximize.Image = ((System.Drawing.Image)(resources.GetObject("btn_maximize.Image")));
            this.btn_maximize.Location = new System.Drawing.Point(299, 0);
            this.btn_maximize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseDownImage")));
            this.btn_maximize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseHoverImage")));
            this.btn_maximize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseLeaveImage")));
            this.btn_maximize.Size = new System.Drawing.Size(31, 21);
            // 
            // btn_minimize
            // 
            this.btn_minimize.Image = ((System.Drawing.Image)(resources.GetObject("btn_minimize.Image")));
            this.btn_minimize.Location = new System.Drawing.Point(268, 0);
            this.btn_minimize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseDownImage")));
            this.btn_minimize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseHoverImage")));
            this.btn_minimize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseLeaveImage")));
            this.btn_minimize.Size = new System.Drawing.Size(31, 21);
            // 
            // btn_exit
            // 
            this.btn_exit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btn_exit.BackColor = System.Drawing.Color.Transparent;
            this.btn_exit.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btn_exit.Location = new System.Drawing.Point(287, 180);
            this.btn_exit.Name = "btn_exit";
            this.btn_exit.ndAutoSize = false;
            this.btn_exit.ndIconHoldPlace = true;
            this.btn_exit.ndIconImage = null;
            this.btn_exit.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_exit.ndIconMore = false;
            this.btn_exit.ndImageMouseDown = ((System.Drawing.Image)(resources.GetObject("btn_exit.ndImageMouseDown")));
            this.btn_exit.ndImageMouseHover = ((System.Drawing.Image)(resources.GetObject("btn_exit.ndImageMouseHover")));
            this.btn_exit.ndImageMouseLeave = ((System.Drawing.Image)(resources.GetObject("btn_exit.ndImageMouseLeave")));
            this.btn_exit.ndShowToolTipOnButton = false;
            this.btn_exit.ndSplit = "3,3,3,3";
            this.btn_exit.ndText = "#关闭";
            this.btn_exit.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_exit.ndTextColor = System.Drawing.Color.White;
            this.btn_exit.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btn_exit.ndToolTip = "";
            this.btn_exit.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btn_exit.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btn_exit.Size = new System.Drawing.Size(73, 26);
            this.btn_exit.TabIndex = 0;
            this.btn_exit.TabStop = false;
            this.btn_exit.Click += new System.EventHandler(this.btn_exit_Click);
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.BackColor = System.Drawing.Color.Transparent;
            this.btnOK.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnOK.Location = new System.Drawing.Point(208, 180);
            this.btnOK.Name = "btnOK";
            this.btnOK.ndAutoSize = false;
            this.btnOK.ndIconHoldPlace = true;
            this.btnOK.ndIconImage = null;
            this.btnOK.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnOK.ndIconMore = false;
            this.btnOK.ndImageMouseDown = ((System.Drawing.Image)(resources.GetObject("btnOK.ndImageMouseDown")));
            this.btnOK.ndImageMouseHover = ((System.Drawing.Image)(resources.GetObject("btnOK.ndImageMouseHover")));
            this.btnOK.ndImageMouseLeave = ((System.Drawing.Image)(resources.GetObject("btnOK.ndImageMouseLeave")));
            this.btnOK.ndShowToolTipOnButton = false;
            this.btnOK.ndSplit = "3,3,3,3";
            this.btnOK.ndText = "#确定";
            this.btnOK.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnOK.ndTextColor = System.Drawing.Color.White;
            this.btnOK.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnOK.ndToolTip = "";
            this.btnOK.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnOK.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnOK.Size = new System.Drawing.Size(73, 26);
            this.btnOK.TabIndex = 84;
            this.btnOK.TabStop = false;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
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
            // lblFolderName
            // 
            this.lblFolderName.BackColor = System.Drawing.Color.Transparent;
            this.lblFolderName.Location = new System.Drawing.Point(51, 107);
            this.lblFolderName.Name = "lblFolderName";
            this.lblFolderName.ndAutoSize = true;
            this.lblFolderName.ndHideImage = false;
            this.lblFolderName.ndIconImage = null;
            this.lblFolderName.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblFolderName.ndShadow = false;
            this.lblFolderName.Size = new System.Drawing.Size(49, 17);
            this.lblFolderName.TabIndex = 85;
            this.lblFolderName.Text = "#文件夹";
            // 
            // txtFolderName
            // 
            this.txtFolderName.BackColor = System.Drawing.Color.White;
            this.txtFolderName.BorderStyle = PriviZo.Windows.Controls.ndTextBase.ndBorderStyle.FixedSingle;
            this.txtFolderName.ForeColor = System.Drawing.Color.Blue;
            this.txtFolderName.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.txtFolderName.Location = new System.Drawing.Point(128, 102);
            this.txtFolderName.Name = "txtFolderName";
            this.txtFolderName.ndAutoTab = PriviZo.Windows.Controls.ndTextc.AutoTabType.ndAutoTab_None;
            this.txtFolderName.ndButtonImg1 = null;
            this.txtFolderName.ndButtonImg2 = null;
            this.txtFolderName.ndButtonImg3 = null;
            this.txtFolderName.ndMaxLength = 256;
            this.txtFolderName.ndReadOnly = PriviZo.Windows.Controls.ndTextc.ReadOnlyType.NoReadOnly;
            this.txtFolderName.ndReadOnlyHideButton = true;
            this.txtFolderName.ndSelMark = true;
            this.txtFolderName.ndTextBind = "";
            this.txtFolderName.ScrollBars = System.Windows.Forms.ScrollBars.None;
            this.txtFolderName.Size = new System.Drawing.Size(219, 22);
            this.txtFolderName.TabIndex = 86;
            this.txtFolderName.Tag = null;
            this.txtFolderName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left;
            // 
            // txtTitle
            // 
            this.txtTitle.BackColor = System.Drawing.Color.White;
            this.txtTitle.BorderStyle = PriviZo.Windows.Controls.ndTextBase.ndBorderStyle.FixedSingle;
            this.txtTitle.ForeColor = System.Drawing.Color.Blue;
            this.txtTitle.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.txtTitle.Location = new System.Drawing.Point(128, 74);
            this.txtTitle.Name = "txtTitle";
            this.txtTitle.ndAutoTab = PriviZo.Windows.Controls.ndTextc.AutoTabType.ndAutoTab_None;
            this.txtTitle.ndButtonImg1 = null;
            this.txtTitle.ndButtonImg2 = null;
            this.txtTitle.ndButtonImg3 = null;
            this.txtTitle.ndMaxLength = 256;
            this.txtTitle.ndReadOnly = PriviZo.Windows.Controls.ndTextc.ReadOnlyType.NoReadOnly;
            this.txtTitle.ndReadOnlyHideButton = true;
            this.txtTitle.ndSelMark = true;
            this.txtTitle.ndTextBind = "";
            this.txtTitle.ScrollBars = System.Windows.Forms.ScrollBars.None;
            this.txtTitle.Size = new System.Drawing.Size(219, 22);
            this.txtTitle.TabIndex = 88;
            this.txtTitle.Tag = null;
            this.txtTitle.TextAlign = System.Windows.Forms.HorizontalAlignment.Left;
            // 
            // lblTitle
            // 
            this.lblTitle.BackColor = System.Drawing.Color.Transparent;
            this.lblTitle.Location = new System.Drawing.Point(51, 74);
            this.lblTitle.Name = "lblTitle";
            this.lblTitle.ndAutoSize = true;
            this.lblTitle.ndHideImage = false;
            this.lblTitle.ndIconImage = null;
            this.lblTitle.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblTitle.ndShadow = false;
            this.lblTitle.Size = new System.Drawing.Size(37, 17);
            this.lblTitle.TabIndex = 87;
            this.lblTitle.Text = "#名称";
            // 
            // txtUrl
            // 
            this.txtUrl.BackColor = System.Drawing.Color.White;
            this.txtUrl.BorderStyle = PriviZo.Windows.Controls.ndTextBase.ndBorderStyle.FixedSingle;
            this.txtUrl.ForeColor = System.Drawing.Color.Blue;
            this.txtUrl.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.txtUrl.Location = new System.Drawing.Point(128, 121);
            this.txtUrl.Name = "txtUrl";
            this.txtUrl.ndAutoTab = PriviZo.Windows.Controls.ndTextc.AutoTabType.ndAutoTab_None;
            this.txtUrl.ndButtonImg1 = null;
            this.txtUrl.ndButtonImg2 = null;
            this.txtUrl.ndButtonImg3 = null;
            this.txtUrl.ndMaxLength = 256;
            this.txtUrl.ndReadOnly = PriviZo.Windows.Controls.ndTextc.ReadOnlyType.NoReadOnly;
            this.txtUrl.ndReadOnlyHideButton = true;
            this.txtUrl.ndSelMark = true;
            this.txtUrl.ndTextBind = "";
            this.txtUrl.ScrollBars = System.Windows.Forms.ScrollBars.None;
            this.txtUrl.Size = new System.Drawing.Size(219, 22);
            this.txtUrl.TabIndex = 90;
            this.txtUrl.Tag = null;
            this.txtUrl.TextAlign = System.Windows.Forms.HorizontalAlignment.Left;
            // 
            // lblUrl
            // 
            this.lblUrl.BackColor = System.Drawing.Color.Transparent;
            this.lblUrl.Location = new System.Drawing.Point(51, 126);
            this.lblUrl.Name = "lblUrl";
            this.lblUrl.ndAutoSize = true;
            this.lblUrl.ndHideImage = false;
            this.lblUrl.ndIconImage = null;
            this.lblUrl.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblUrl.ndShadow = false;
            this.lblUrl.Size = new System.Drawing.Size(55, 17);
            this.lblUrl.TabIndex = 89;
            this.lblUrl.Text = "#Url地址";
            // 
            // BookmarkAddEdit
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.ClientSize = new System.Drawing.Size(379, 218);
            this.Controls.Add(this.txtUrl);
            this.Controls.Add(this.lblUrl);
            this.Controls.Add(this.txtTitle);
            this.Controls.Add(this.lblTitle);
            this.Controls.Add(this.txtFolderName);
            this.Controls.Add(this.lblFolderName);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btn_exit);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.ImeMode = System.Windows.Forms.ImeMode.Off;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimumSize = new System.Drawing.Size(160, 115);
            this.Name = "BookmarkAddEdit";
            this.ndGuiPositionData = "185,70,39,73";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "#编辑";
            this.Resize += new System.EventHandler(this.BookmarkAddEdit_Resize);
            this.Controls.SetChildIndex(this.btn_maximize, 0);
            this.Controls.SetChildIndex(this.btn_exit, 0);
            this.Controls.SetChildIndex(this.btn_close, 0);
            this.Controls.SetChildIndex(this.btn_minimize, 0);
            this.Controls.SetChildIndex(this.btnOK, 0);
            this.Controls.SetChildIndex(this.lblFolderName, 0);
            this.Controls.SetChildIndex(this.txtFolderName, 0);
            this.Controls.SetChildIndex(this.lblTitle, 0);
            this.Controls.SetChildIndex(this.txtTitle, 0);
            this.Controls.SetChildIndex(this.lblUrl, 0);
            this.Controls.SetChildIndex(this.txtUrl, 0);
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnOK)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
        /// <summary>
        /// The ref parameter is only read; the manager reference is copied into book, and
        /// reassigning the local here would not change the caller's variable.
        /// </summary>
        public BookmarkAddEdit(ref ndBookMark.BookMarkManage bookMark, String selectuuid, ShowMode showmode)
            : base() 
        {
            InitializeComponent();
            this.showmode = showmode;
            book = bookMark;
            selectUUID = selectuuid;
            // btn_close is inherited from the base form, so its handler is wired here by hand to
            // make the title-bar close act like btn_exit and return Cancel.
            btn_close.Click += delegate(object sender, EventArgs e) 
                {
                    this.DialogResult = DialogResult.Cancel;
                    this.Close();
                };

        }


        /// <summary>
        /// Replaces the designer images with skin images from MyResourceDLL; btnOK and btn_exit
        /// share the same three button images.
        /// </summary>
        protected override void  SetSkinInterface()
        {
            base.SetSkinInterface();
            this.ndGuiBackground = MyResourceDLL.GetImage("background_white_small");
            btn_minimize.MouseDownImage = MyResourceDLL.GetImage("minimize_d");
            btn_minimize.MouseHoverImage = MyResourceDLL.GetImage("minimize_h");
            btn_minimize.MouseLeaveImage = MyResourceDLL.GetImage("minimize");
            btn_maximize.MouseDownImage = MyResourceDLL.GetImage("maximize_d");
            btn_maximize.MouseHoverImage = MyResourceDLL.GetImage("maximize_h");
            btn_maximize.MouseLeaveImage = MyResourceDLL.GetImage("maximize");
            btn_close.MouseDownImage = MyResourceDLL.GetImage("close_d");
            btn_close.MouseHoverImage = MyResourceDLL.GetImage("close_h");
            btn_close.MouseLeaveImage = MyResourceDLL.GetImage("close");
            btnOK.ndImageMouseDown = MyResourceDLL.GetImage("button_d");
            btnOK.ndImageMouseHover = MyResourceDLL.GetImage("button_h");
            btnOK.ndImageMouseLeave = MyResourceDLL.GetImage("button");
            btn_exit.ndImageMouseDown = MyResourceDLL.GetImage("button_d");
            btn_exit.ndImageMouseHover = MyResourceDLL.GetImage("button_h");
            btn_exit.ndImageMouseLeave = MyResourceDLL.GetImage("button");

            // The window region is shaped from ndGuiBackground, so it must be rebuilt after that
            // image is replaced above, not only on later resizes.
            BookmarkAddEdit_Resize(this, new EventArgs());
        }


        protected override void InitControls()
        {
            base.InitControls();
            // Bookmark modes hide the folder row and folder modes hide the title and URL rows;
            // hidden boxes stay empty in add modes, which matters because btnOK_Click checks them
            // all.
            switch (showmode) 
            {
                case ShowMode.BookmarkAdd:
                    lblFolderName.Visible = false;
                    txtFolderName.Visible = false;
                    break;
                case ShowMode.BookmarkEdit:
                    lblFolderName.Visible = false;
                    txtFolderName.Visible = false;
                    // In edit modes selectUUID names the node itself, and its current title and
                    // URL are loaded into the boxes.
                    ndBookMark.BookMarksNode node = book.getNode(selectUUID);
                    txtTitle.Text = node.Title;
                    // The URL comes from GetMobileShortCutUrl applied to the node's FilePath, not
                    // from its URLString field.
                    txtUrl.Text = book.GetMobileShortCutUrl(node.FilePath);
                    break;
                case ShowMode.FolderAdd:
                    lblTitle.Visible = false;
                    txtTitle.Visible = false;
                    lblUrl.Visible = false;
                    txtUrl.Visible = false;
                    break;
                case ShowMode.FolderEdit:
                    lblTitle.Visible = false;
                    txtTitle.Visible = false;
                    lblUrl.Visible = false;
                    txtUrl.Visible = false;
                    ndBookMark.BookMarksNode node1 = book.getNode(selectUUID);
                    txtFolderName.Text = node1.Title;
                    break;
            }

        }

        protected override void SetInterface()
        {
            base.SetInterface();
            // The designer's "#" placeholder texts are swapped for resource strings here; the
            // caption is the edit string in every mode.
            this.Text = MyResource.GetString("Common.Button.Edit");
            btnOK.ndText = MyResource.GetString("Common.Button.OK");
            btn_exit.ndText = MyResource.GetString("Common.Button.Exit");
            lblTitle.Text = MyResource.GetString("Common.Columns.Name");
            lblFolderName.Text = MyResource.GetString("Bookmark.Label.Folder");
            lblUrl.Text = MyResource.GetString("Bookmark.Columns.URL");
        }


        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            base.OnFormClosed(e);
        }

        private void btn_exit_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Both name boxes are checked in every mode, and the URL box is never passed to the
            // character check; if either check fails, a message has already been shown and the
            // dialog stays open.
            if (checkTextIsExistSign(txtFolderName.Text)) return;
            if (checkTextIsExistSign(txtTitle.Text)) return;

            // A required box that is empty or only spaces shows the not-full message and keeps the
            // dialog open.
            if (!checkTextBox(showmode)) 
            {
                MessageBox.Show(MyResource.GetString("BookMark.Message.NotFull")
                    , MyResource.GetString("Common.Message.Info")
                    , MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
            }
            // Declared once because C# gives all switch sections one scope; newtitle, declared in
            // the BookmarkEdit section, is likewise reused by FolderEdit.
            ndBookMark.BookMarksNode node, newnode;
            String oldpath;
            switch(showmode) 
            {
                case ShowMode.BookmarkAdd:
                    node = new ndBookMark.BookMarksNode();
                    node.BookmarkType = ndBookMark.WebBookmarkType.WebBookmarkTypeLeaf;
                    node.Title = txtTitle.Text.Trim();
                    node.URLString = txtUrl.Text.Trim();
                    node.ParentWebBookmarkUUID = selectUUID;
                    // Trimming the parent's trailing backslash avoids a doubled separator; parent
                    // path "C:\Marks\News\" with title "Daily" gives "C:\Marks\News\Daily.url".
                    node.FilePath = book.getNode(selectUUID).FilePath.TrimEnd('\\') + "\\" + node.Title + ".url";
                    // Siblings are matched by parent UUID, title and type; on a match a message is
                    // shown and the method returns without closing.
                    if (!book.checkChildrenExist(node.ParentWebBookmarkUUID, node.Title, node.BookmarkType))
                    {
                        book.InsertBookMarkNode(node, "", false);
                    }
                    else
                    {
                        MessageBox.Show(MyResource.GetString("BookMark.Message.SameMark")
                            , MyResource.GetString("Common.Message.Info")
                            , MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }
                    break;
                case ShowMode.BookmarkEdit:
                    newnode = book.getNode(selectUUID);
                    String newtitle = txtTitle.Text.Trim();
                    // The title-equality test lets an unchanged title pass whatever the duplicate
                    // check returns, so an edit that only changes the URL still saves.
                    if (!book.checkChildrenExist(newnode.ParentWebBookmarkUUID, newtitle, newnode.BookmarkType) 
                        || newnode.Title == newtitle)
                    {
                        newnode.Title = txtTitle.Text.Trim();
                        newnode.URLString = txtUrl.Text.Trim();
                        // The old path is kept before FilePath is overwritten so updateNode gets
                        // both the former and the new location.
                        oldpath = newnode.FilePath;
                        // The new path is rebuilt from the parent node's path plus the trimmed
                        // title, so a rename also moves the node's .url file name.
                        newnode.FilePath = book.getNode(newnode.ParentWebBookmarkUUID).FilePath.TrimEnd('\\') + "\\" + newnode.Title + ".url";
                        book.updateNode(newnode, oldpath, 1);
                    }
                    else
                    {
                        MessageBox.Show(MyResource.GetString("BookMark.Message.SameMark")
                            , MyResource.GetString("Common.Message.Info")
                            , MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }
                    break;
                case ShowMode.FolderAdd:
                    node = new ndBookMark.BookMarksNode();
                    node.BookmarkType = ndBookMark.WebBookmarkType.WebBookmarkTypeList;
                    node.Title = txtFolderName.Text.Trim();
                    node.ParentWebBookmarkUUID = selectUUID;
                    // A folder path gets no extension and, unlike the one built in FolderEdit, no
                    // trailing backslash.
                    node.FilePath = book.getNode(selectUUID).FilePath.TrimEnd('\\') + "\\" + node.Title;
                    if (!book.checkChildrenExist(node.ParentWebBookmarkUUID, node.Title, node.BookmarkType))
                    {
                        book.InsertBookMarkNode(node, "", false);
                    }
                    else
                    {
                        MessageBox.Show(MyResource.GetString("BookMark.Message.SameFolder")
                            , MyResource.GetString("Common.Message.Info")
                            , MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }
                    break;
                case ShowMode.FolderEdit:
                    newnode = book.getNode(selectUUID);
                    newtitle = txtFolderName.Text.Trim();
                    // An unchanged folder name returns at once without setting DialogResult or
                    // closing, so the dialog stays open.
                    if (newnode.Title == newtitle)
                    {
                        return;
                    }
                    if(!book.checkChildrenExist(newnode.ParentWebBookmarkUUID, newtitle, newnode.BookmarkType))
                    {
                        newnode.Title = newtitle;
                        oldpath = newnode.FilePath;
                        // Same construction as the bookmark edit but without ".url" and with a
                        // trailing backslash; a parent "C:\Marks\" with name "Work" gives
                        // "C:\Marks\Work\".
                        newnode.FilePath = book.getNode(newnode.ParentWebBookmarkUUID).FilePath.TrimEnd('\\') + "\\" + newnode.Title + "\\";
                        book.updateNode(newnode, oldpath, 1);
                    }
                    else
                    {
                        MessageBox.Show(MyResource.GetString("BookMark.Message.SameFolder")
                            , MyResource.GetString("Common.Message.Info")
                            , MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }
                    break;
            }

            // Reached only after an insert or update has run; every rejection above returns
            // earlier.
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Returns true, after showing a message, if the text holds any of the nine characters that
        /// Windows does not allow in file names; titles become file or folder names in the paths
        /// built above, and an empty string returns false.
        /// </summary>
        private bool checkTextIsExistSign(String text)
        {
            if(text.Contains("\\")
                    || text.Contains("/")
                    || text.Contains("*")
                    || text.Contains(":")
                    || text.Contains("?")
                    || text.Contains("\"")
                    || text.Contains("<")
                    || text.Contains(">")
                    || text.Contains("|"))
            {
                MessageBox.Show(selmevio.ndWin32.Resource.GetInstance().GetString("BookMark.Message.Char"),
                    MyResource.GetString("Common.Message.Info"),
                    MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Trims before comparing, so "   " counts as empty; bookmark modes need both title and
        /// URL, folder modes need only the folder name, and any other mode returns true.
        /// </summary>
        private bool checkTextBox(ShowMode showmode)
        {
            if (showmode == ShowMode.BookmarkAdd || showmode == ShowMode.BookmarkEdit) 
            {
                if (txtTitle.Text.Trim() == String.Empty || txtUrl.Text.Trim() == String.Empty)
                {
                    return false;
                }
            }

            if (showmode == ShowMode.FolderAdd || showmode == ShowMode.FolderEdit)
            {
                if (txtFolderName.Text.Trim() == String.Empty)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Recomputes the window's region from the current background image each time the form is
        /// resized, keeping the shaped outline in step with the new size.
        /// </summary>
        private void BookmarkAddEdit_Resize(object sender, EventArgs e)
        {
            ndWin32.BitmapRegion.CreateControlRegion(this, this.ndGuiBackground);
        }

    }
}
