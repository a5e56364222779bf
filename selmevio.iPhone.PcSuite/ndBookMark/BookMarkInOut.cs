/*
 * Shows device bookmarks or the PC favourites folder as a checkbox tree, then copies the checked
 * items one way. Export writes checked device bookmarks into the favourites folder as .url files.
 * Import adds checked favourites folders and shortcuts to the shared BookMarkManage under a chosen
 * parent. InitControls builds the tree with bindTreeNode for export or bindIeTreeNode for import.
 * In both trees a node's ImageIndex tells bookmark from folder, and its Tag holds a UUID or a URL.
 * OK walks the subtree of the first top-level node with ExportIeShortCut or ImportIeShortCut, and
 * the select buttons and AfterCheck mark nodes through SelectNodes, which they coordinate with the
 * IsSelectByMouse flag.
 */
#region Using directives

using System;
using System.IO;
using System.IO.Compression;
using System.Web;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using selmevio.ndWin32;
using WindowsMobile;

#endregion

namespace selmevio.iPhone.PcSuite.ndBookMark
{
    /// <summary>
    /// A dialog whose direction is fixed by the constructor's state flag. The skinned window region
    /// comes from the background image set in SetSkinInterface.
    /// </summary>
    public class BookMarkInOut : GuiBaseForm
    {
        #region Windows Form Designer generated code

        private System.ComponentModel.IContainer components;
        private PriviZo.Windows.Controls.ndButton btn_exit;
        private PriviZo.Windows.Controls.ndButton btnOK;
        private System.Windows.Forms.ImageList imageFolders;
        private PriviZo.Windows.Controls.ndPanel ndRightBar;
        private PriviZo.Windows.Controls.ndPanel ndPanel1;
        private System.Windows.Forms.TreeView tvFolder;
        internal PriviZo.Windows.Controls.ndButton btnReSelect;
        internal PriviZo.Windows.Controls.ndButton btnSelectNone;
        internal PriviZo.Windows.Controls.ndButton btnSelectAll;
        private PriviZo.Windows.Controls.ndLabel lblInfo;
        /// <summary>
        /// The bookmark store that bindTreeNode, export and import all read, and that import adds
        /// to. It is null until the constructor assigns it.
        /// </summary>
        private BookMarkManage book;

        /// <summary>
        /// The designer container owns imageFolders, because that ImageList was created with it, so
        /// disposing the container releases the images before the base form cleans up.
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
        /// Designer layout. The '#' captions and the "Form1" title set here are replaced in
        /// SetInterface, and the button images in SetSkinInterface. btnOK's location is set again
        /// in InitControls. The tree's AfterCheck and AfterSelect handlers are wired here.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BookMarkInOut));
            this.btn_exit = new PriviZo.Windows.Controls.ndButton();
            this.btnOK = new PriviZo.Windows.Controls.ndButton();
            this.imageFolders = new System.Windows.Forms.ImageList(this.components);
            this.ndRightBar = new PriviZo.Windows.Controls.ndPanel();
            this.tvFolder = new System.Windows.Forms.TreeView();
            this.ndPanel1 = new PriviZo.Windows.Controls.ndPanel();
            this.btnReSelect = new PriviZo.Windows.Controls.ndButton();
            this.btnSelectAll = new PriviZo.Windows.Controls.ndButton();
            this.btnSelectNone = new PriviZo.Windows.Controls.ndButton();
            this.lblInfo = new PriviZo.Windows.Controls.ndLabel();
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnOK)).BeginInit();
            this.ndRightBar.SuspendLayout();
            this.ndPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btnReSelect)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectAll)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectNone)).BeginInit();
            this.SuspendLayout();
            // 
            // btn_close
            // 
            this.btn_close.Image = ((System.Drawing.Image)(resources.GetObject("btn_close.Image")));
            this.btn_close.Location = new System.Drawing.Point(551, 0);
            this.btn_close.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseDownImage")));
            this.btn_close.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseHoverImage")));
            this.btn_close.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseLeaveImage")));
            this.btn_close.Size = new System.Drawing.Size(39, 21);
            // 
            // btn_maximize
            // 
            this.btn_maximize.Image = ((System.Drawing.Image)(resources.GetObject("btn_maximize.Image")));
            this.btn_maximize.Location = new System.Drawing.Point(520, 0);
            this.btn_maximize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseDownImage")));
            this.btn_maximize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseHoverImage")));
            this.btn_maximize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseLeaveImage")));
            this.btn_maximize.Size = new System.Drawing.Size(31, 21);
            // 
            // btn_minimize
            // 
            this.btn_minimize.Image = ((System.Drawing.Image)(resources.GetObject("btn_minimize.Image")));
            this.btn_minimize.Location = new System.Drawing.Point(489, 0);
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
            this.btn_exit.Location = new System.Drawing.Point(511, 464);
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
            this.btn_exit.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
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
            this.btnOK.Location = new System.Drawing.Point(432, 464);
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
            this.btnOK.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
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
            // ndRightBar
            // 
            this.ndRightBar.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ndRightBar.BackColor = System.Drawing.Color.FromArgb(165, 165, 165);
            this.ndRightBar.Controls.Add(this.tvFolder);
            this.ndRightBar.Controls.Add(this.ndPanel1);
            this.ndRightBar.Location = new System.Drawing.Point(16, 87);
            this.ndRightBar.Name = "ndRightBar";
            this.ndRightBar.ndBackgroundImage = null;
            this.ndRightBar.ndSplit = "0,0,0,0";
            this.ndRightBar.Padding = new System.Windows.Forms.Padding(1);
            this.ndRightBar.Size = new System.Drawing.Size(569, 349);
            this.ndRightBar.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.Stretch;
            this.ndRightBar.TabIndex = 86;
            // 
            // tvFolder
            // 
            this.tvFolder.BackColor = System.Drawing.Color.White;
            this.tvFolder.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.tvFolder.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tvFolder.ImageIndex = 0;
            this.tvFolder.ImageList = this.imageFolders;
            this.tvFolder.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.tvFolder.Location = new System.Drawing.Point(1, 1);
            this.tvFolder.Name = "tvFolder";
            this.tvFolder.SelectedImageIndex = 0;
            this.tvFolder.ShowRootLines = false;
            this.tvFolder.Size = new System.Drawing.Size(567, 318);
            this.tvFolder.TabIndex = 53;
            this.tvFolder.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.tvFolder_AfterCheck);
            this.tvFolder.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvFolder_AfterSelect);
            // 
            // ndPanel1
            // 
            this.ndPanel1.Controls.Add(this.btnReSelect);
            this.ndPanel1.Controls.Add(this.btnSelectAll);
            this.ndPanel1.Controls.Add(this.btnSelectNone);
            this.ndPanel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.ndPanel1.Location = new System.Drawing.Point(1, 319);
            this.ndPanel1.Name = "ndPanel1";
            this.ndPanel1.ndBackgroundImage = null;
            this.ndPanel1.ndSplit = "1,1,1,1";
            this.ndPanel1.Size = new System.Drawing.Size(567, 29);
            this.ndPanel1.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.Stretch;
            this.ndPanel1.TabIndex = 54;
            // 
            // btnReSelect
            // 
            this.btnReSelect.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnReSelect.BackColor = System.Drawing.Color.Transparent;
            this.btnReSelect.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnReSelect.Location = new System.Drawing.Point(484, 2);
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
            this.btnReSelect.Size = new System.Drawing.Size(68, 26);
            this.btnReSelect.TabIndex = 88;
            this.btnReSelect.TabStop = false;
            this.btnReSelect.Click += new System.EventHandler(this.btnReSelect_Click);
            // 
            // btnSelectAll
            // 
            this.btnSelectAll.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSelectAll.BackColor = System.Drawing.Color.Transparent;
            this.btnSelectAll.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSelectAll.Location = new System.Drawing.Point(332, 2);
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
            this.btnSelectAll.Size = new System.Drawing.Size(68, 26);
            this.btnSelectAll.TabIndex = 85;
            this.btnSelectAll.TabStop = false;
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // btnSelectNone
            // 
            this.btnSelectNone.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSelectNone.BackColor = System.Drawing.Color.Transparent;
            this.btnSelectNone.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSelectNone.Location = new System.Drawing.Point(408, 2);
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
            this.btnSelectNone.Size = new System.Drawing.Size(68, 26);
            this.btnSelectNone.TabIndex = 87;
            this.btnSelectNone.TabStop = false;
            this.btnSelectNone.Click += new System.EventHandler(this.btnSelectNone_Click);
            // 
            // lblInfo
            // 
            this.lblInfo.BackColor = System.Drawing.Color.Transparent;
            this.lblInfo.Location = new System.Drawing.Point(22, 62);
            this.lblInfo.Name = "lblInfo";
            this.lblInfo.ndAutoSize = true;
            this.lblInfo.ndHideImage = false;
            this.lblInfo.ndIconImage = null;
            this.lblInfo.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblInfo.ndShadow = false;
            this.lblInfo.Size = new System.Drawing.Size(86, 17);
            this.lblInfo.TabIndex = 87;
            this.lblInfo.Text = "#请选择项目：";
            // 
            // BookMarkInOut
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.ClientSize = new System.Drawing.Size(600, 500);
            this.Controls.Add(this.lblInfo);
            this.Controls.Add(this.ndRightBar);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btn_exit);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(160, 115);
            this.Name = "BookMarkInOut";
            this.ndGuiPositionData = "185,70,39,73";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Form1";
            this.Resize += new System.EventHandler(this.BookMarkInOut_Resize);
            this.Controls.SetChildIndex(this.btn_maximize, 0);
            this.Controls.SetChildIndex(this.btn_exit, 0);
            this.Controls.SetChildIndex(this.btn_close, 0);
            this.Controls.SetChildIndex(this.btn_minimize, 0);
            this.Controls.SetChildIndex(this.btnOK, 0);
            this.Controls.SetChildIndex(this.ndRightBar, 0);
            this.Controls.SetChildIndex(this.lblInfo, 0);
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnOK)).EndInit();
            this.ndRightBar.ResumeLayout(false);
            this.ndPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.btnReSelect)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectAll)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectNone)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        #region Variables Declaration

        /// <summary>
        /// The parent bookmark UUID that import puts the checked favourites under. Export never
        /// reads it.
        /// </summary>
        private string selectUUID = string.Empty;

        /// <summary>
        /// True exports phone bookmarks to favourites. False imports favourites into the phone list
        /// under selectUUID.
        /// </summary>
        private bool IsExoprtState = true;

        /// <summary>
        /// While true, tvFolder_AfterCheck spreads a check to the whole subtree. SelectNodes clears
        /// it while it sets checks itself, so its own changes do not start a second cascade.
        /// </summary>
        private bool IsSelectByMouse = true;

        /// <summary>
        /// These index into imageFolders (10 Folder_Open, 9 Folder, 8 iPhone, 3 Folder-Files).
        /// leafNodeFileIndex must stay different from every folder index, or folders will be
        /// handled as bookmarks.
        /// </summary>
        private int expandFileIndex = 10;
        private int colleapsFileIndex = 9;
        private int titleNodeFileIndex = 8;
        private int leafNodeFileIndex = 3;

        /// <summary>
        /// Used only by export, to copy bookmark files off the device.
        /// </summary>
        private FileHelper fileHelper = new FileHelper();
        /// <summary>
        /// Computed once per form instance. Export writes into this folder and opens it, and import
        /// builds its tree from it.
        /// </summary>
        private string favoritesFolder = FavoritesFolder();

        /// <summary>
        /// The PC's favourites folder. Mono has none: there it is the folder PCSUITE_FAVORITES names,
        /// else Favorites in the home folder, where Windows keeps it.
        /// </summary>
        private static string FavoritesFolder()
        {
            string folder = Environment.GetFolderPath(Environment.SpecialFolder.Favorites);
            // GetFolderPath returns an empty string when the platform has no such special folder,
            // and that is what selects the fallback.
            if (folder == string.Empty)
            {
                folder = Environment.GetEnvironmentVariable("PCSUITE_FAVORITES") ?? Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Favorites");
                // CreateDirectory does nothing for a folder that already exists, so the fallback
                // can safely be created on every call.
                Directory.CreateDirectory(folder);
            }
            return folder;
        }

        #endregion

        #region Constructors

        /// <summary>
        /// The state flag picks export (true) or import (false), and selectuuid matters only for
        /// import. The manager passed by ref is kept in book.
        /// </summary>
        public BookMarkInOut(ref BookMarkManage bookMark, string selectuuid, bool state)
        {
            InitializeComponent();
            // The dialog shares the caller's BookMarkManage, so imports add to its bookMarkAl
            // directly.
            book = bookMark;
            IsExoprtState = state;
            selectUUID = selectuuid;
        }

        #endregion

        #region 方法

        protected override void InitControls()
        {
            base.InitControls();
            // Beside Exit as the designer puts it (432 = 511 - 79), also where the form was scaled.
            btnOK.Location = new Point(btn_exit.Left - 79, btn_exit.Top);
            // Clearing first makes a repeat call rebuild the tree instead of adding a second copy.
            tvFolder.Nodes.Clear();
            // The check boxes hold the selection that OK and the three select buttons read.
            tvFolder.CheckBoxes = true;
            // Batches node insertion so the tree repaints once.
            tvFolder.BeginUpdate();
            if (IsExoprtState)
            {
                // Export starts from the UUID "0", whose children become the top-level nodes.
                tvFolder.Nodes.AddRange(bindTreeNode("0"));
            }
            else
            {
                // Import shows a single root for the favourites folder. If the root is checked, it
                // is imported as a folder named by its caption.
                tvFolder.Nodes.Add(new TreeNode(selmevio.ndWin32.MyResource.GetString("Bookmark.IEfolder"), bindIeTreeNode(new DirectoryInfo(favoritesFolder))));
            }
            tvFolder.EndUpdate();
            // ExpandAll runs after binding, so every node ends up expanded. IsExpend in
            // bindTreeNode only affects the icon.
            tvFolder.ExpandAll();
        }

        /// <summary>
        /// Replaces the designer images with skin images. All three select buttons share one hover
        /// and pressed image and each gets its own icon.
        /// </summary>
        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            ndGuiBackground = selmevio.ndWin32.MyResourceDLL.GetImage("background_white_small");
            ndPanel1.ndBackgroundImage = selmevio.ndWin32.MyResourceDLL.GetImage("tsmi");
            btn_minimize.MouseDownImage = selmevio.ndWin32.MyResourceDLL.GetImage("minimize_d");
            btn_minimize.MouseHoverImage = selmevio.ndWin32.MyResourceDLL.GetImage("minimize_h");
            btn_minimize.MouseLeaveImage = selmevio.ndWin32.MyResourceDLL.GetImage("minimize");
            btn_maximize.MouseDownImage = selmevio.ndWin32.MyResourceDLL.GetImage("maximize_d");
            btn_maximize.MouseHoverImage = selmevio.ndWin32.MyResourceDLL.GetImage("maximize_h");
            btn_maximize.MouseLeaveImage = selmevio.ndWin32.MyResourceDLL.GetImage("maximize");
            btn_close.MouseDownImage = selmevio.ndWin32.MyResourceDLL.GetImage("close_d");
            btn_close.MouseHoverImage = selmevio.ndWin32.MyResourceDLL.GetImage("close_h");
            btn_close.MouseLeaveImage = selmevio.ndWin32.MyResourceDLL.GetImage("close");
            btnOK.ndImageMouseDown = selmevio.ndWin32.MyResourceDLL.GetImage("button_d");
            btnOK.ndImageMouseHover = selmevio.ndWin32.MyResourceDLL.GetImage("button_h");
            btnOK.ndImageMouseLeave = selmevio.ndWin32.MyResourceDLL.GetImage("button");
            btn_exit.ndImageMouseDown = selmevio.ndWin32.MyResourceDLL.GetImage("button_d");
            btn_exit.ndImageMouseHover = selmevio.ndWin32.MyResourceDLL.GetImage("button_h");
            btn_exit.ndImageMouseLeave = selmevio.ndWin32.MyResourceDLL.GetImage("button");
            btnSelectAll.ndIconImage = selmevio.ndWin32.MyResourceDLL.GetImage("SelectAll");
            btnSelectAll.ndImageMouseDown = selmevio.ndWin32.MyResourceDLL.GetImage("Item_Selected");
            btnSelectAll.ndImageMouseHover = selmevio.ndWin32.MyResourceDLL.GetImage("Item_Selected");
            btnSelectNone.ndIconImage = selmevio.ndWin32.MyResourceDLL.GetImage("SelectNone");
            btnSelectNone.ndImageMouseDown = selmevio.ndWin32.MyResourceDLL.GetImage("Item_Selected");
            btnSelectNone.ndImageMouseHover = selmevio.ndWin32.MyResourceDLL.GetImage("Item_Selected");
            btnReSelect.ndIconImage = selmevio.ndWin32.MyResourceDLL.GetImage("SelectInv");
            btnReSelect.ndImageMouseDown = selmevio.ndWin32.MyResourceDLL.GetImage("Item_Selected");
            btnReSelect.ndImageMouseHover = selmevio.ndWin32.MyResourceDLL.GetImage("Item_Selected");
            // The window region depends on ndGuiBackground, so it is rebuilt here after the
            // background image is replaced.
            BookMarkInOut_Resize(this, new EventArgs());
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            // The title names the direction chosen by the constructor's state flag.
            if (!IsExoprtState)
            {
                this.Text = selmevio.ndWin32.Resource.GetInstance().GetString("Common.Button.Import");
            }
            else
            {
                this.Text = selmevio.ndWin32.Resource.GetInstance().GetString("Common.Button.Export");
            }
            lblInfo.Text = selmevio.ndWin32.Resource.GetInstance().GetString("BookMark.Label.SelectItem");
            btnOK.ndText = selmevio.ndWin32.MyResource.GetString("Common.Button.OK");
            btn_exit.ndText = selmevio.ndWin32.MyResource.GetString("Common.Button.Exit");
            btnSelectAll.ndText = selmevio.ndWin32.MyResource.GetString("Common.Button.SelectAll");
            btnSelectNone.ndText = selmevio.ndWin32.MyResource.GetString("Common.Button.SelectNone");
            btnReSelect.ndText = selmevio.ndWin32.MyResource.GetString("Common.Button.ReSelect");
        }

        /// <summary>
        /// Only forwards to the base form, and nothing is released here.
        /// </summary>
        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            base.OnFormClosed(e);
        }

        //绑定目录树
        private TreeNode[] bindTreeNode(string parentUUID)
        {
            // The ArrayList is cast element by element to BookMarksNode below.
            ArrayList childs = book.getChildrenNodes(parentUUID);
            ArrayList nodelist = new ArrayList();
            for (int i = 0; i < childs.Count; i++)
            {
                BookMarksNode bookMarkNode = (BookMarksNode)childs[i];
                // Three branches: a leaf becomes a childless node with the bookmark icon, a list
                // with children recurses, and a list without children becomes an empty folder
                // node. Any other bookmark type is left out of the tree.
                if (bookMarkNode.BookmarkType == WebBookmarkType.WebBookmarkTypeLeaf)
                {
                    TreeNode node = new TreeNode(bookMarkNode.Title);
                    // Export passes this UUID to book.getNode to find the device file.
                    node.Tag = bookMarkNode.WebBookmarkUUID;
                    node.ImageIndex = leafNodeFileIndex;
                    nodelist.Add(node);
                }
                else if (bookMarkNode.BookmarkType == WebBookmarkType.WebBookmarkTypeList && book.IsHaveChildren(bookMarkNode.WebBookmarkUUID))
                {
                    string text = bookMarkNode.Title;
                    // Direct children of the root UUID "0" get a fixed localized caption and the
                    // title icon instead of their own title.
                    if (parentUUID == "0")
                    {
                        text = selmevio.ndWin32.MyResource.GetString("BookMark.TreeNode.IeMark");
                    }
                    TreeNode node = new TreeNode(text, bindTreeNode(bookMarkNode.WebBookmarkUUID));
                    node.Tag = bookMarkNode.WebBookmarkUUID;
                    if (parentUUID == "0")
                    {
                        // Index 8 is not the leaf index, so export treats this node as a folder.
                        // When it is checked, export creates a directory named after the localized
                        // caption.
                        node.ImageIndex = titleNodeFileIndex;
                    }
                    else if(bookMarkNode.IsExpend)
                    {
                        node.Expand();
                        node.ImageIndex = expandFileIndex;
                    }
                    else
                    {
                        node.Collapse();
                        node.ImageIndex = colleapsFileIndex;
                    }
                    nodelist.Add(node);
                }
                else if (bookMarkNode.BookmarkType == WebBookmarkType.WebBookmarkTypeList && book.IsHaveChildren(bookMarkNode.WebBookmarkUUID) == false)
                {
                    string text = bookMarkNode.Title;
                    if (parentUUID == "0")
                    {
                        text = selmevio.ndWin32.MyResource.GetString("BookMark.TreeNode.IeMark");
                    }
                    TreeNode node = new TreeNode(text);
                    node.Tag = bookMarkNode.WebBookmarkUUID;
                    if (parentUUID == "0")
                    {
                        node.ImageIndex = titleNodeFileIndex;
                    }
                    else if(bookMarkNode.IsExpend)
                    {
                        node.Expand();
                        node.ImageIndex = expandFileIndex;
                    }
                    else
                    { 
                        node.Collapse();
                        node.ImageIndex = colleapsFileIndex;
                    }
                    nodelist.Add(node);
                }
            }
            // Copies the ArrayList into the array that Nodes.AddRange and the TreeNode constructor
            // accept.
            TreeNode[] nodes = new TreeNode[nodelist.Count];
            for (int j = 0; j < nodelist.Count; j++)
            {
                nodes[j] = (TreeNode)nodelist[j];
            }
            return nodes;
        }

        /// <summary>
        /// Builds the import tree by walking the directory recursively. Subfolders come first, then
        /// .url files, and each level follows the order the file system returns.
        /// </summary>
        private TreeNode[] bindIeTreeNode(DirectoryInfo dirInfo)
        {
            ArrayList nodeList=new ArrayList();
            DirectoryInfo[] childs=dirInfo.GetDirectories();
            foreach (DirectoryInfo child in childs)
            {
                // Folders get expandFileIndex and are listed before .url files. The folder index
                // is what makes import treat them as folders.
                TreeNode node=new TreeNode(child.Name,bindIeTreeNode(child));
                node.ImageIndex = expandFileIndex;
                // Folder nodes carry no Tag, because import reads Tag only for leaves.
                nodeList.Add(node);
            }
            // Only .url shortcuts are listed, and other files in the folder never appear.
            FileInfo[] urls=dirInfo.GetFiles("*.url");
            foreach (FileInfo url in urls)
            {
                // GetFiles("*.url") guarantees a dot in the name, so LastIndexOf never returns -1.
                // For example, "a.b.url" becomes "a.b".
                TreeNode node = new TreeNode(url.Name.Remove(url.Name.LastIndexOf('.')));
                // In the import tree, Tag holds the shortcut's URL. In the export tree it holds
                // the bookmark UUID.
                node.Tag = getShortCutUrl(url.FullName);
                node.ImageIndex = leafNodeFileIndex;
                nodeList.Add(node);
            }
            // Copies the list into the array form that the TreeNode constructor takes.
            TreeNode[] nodes=new TreeNode[nodeList.Count];
            for (int i = 0; i < nodeList.Count; i++)
            {
                nodes[i]=(TreeNode)nodeList[i];
            }
            return nodes;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (IsExoprtState)
            {
                // Only the subtree under the first top-level node is exported, and the tree must
                // have at least one node.
                ExportIeShortCut(tvFolder.Nodes[0], favoritesFolder);
                // Opens the favourites folder in Explorer so the exported shortcuts can be seen.
                System.Diagnostics.ProcessStartInfo psi = new System.Diagnostics.ProcessStartInfo("explorer.exe", favoritesFolder);
                // Explorer is started with the folder as its argument, and the dialog does not
                // wait for it.
                new System.Diagnostics.Process() { StartInfo = psi }.Start(); 
            }
            else
            {
                // Import starts at the single favourites root, with selectUUID as the parent for
                // whatever is checked there.
                ImportIeShortCut(tvFolder.Nodes[0], selectUUID);
            }
            // DialogResult becomes OK only after the export or import returns. An exception leaves
            // the dialog open.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void ExportIeShortCut(TreeNode node, string fileDirectory)
        {
            if (node.Checked)
            {
                // ImageIndex doubles as the node-kind marker: leafNodeFileIndex means bookmark,
                // and any other index means folder. Both export and import depend on this.
                if (node.ImageIndex == leafNodeFileIndex)
                {
                    // Tag is the UUID bindTreeNode stored, and getNode turns it into the stored
                    // node whose FilePath is on the device.
                    BookMarksNode bkNode = book.getNode(node.Tag.ToString());
                    if (FileDevice.Exists(bkNode.FilePath))
                    {
                        // A bookmark is exported only if its file exists on the device. Its file
                        // name comes from the sanitized node text.
                        fileHelper.CopyFromDevice(bkNode.FilePath, fileDirectory + "\\" + ToFileName(node.Text) + ".url");
                    }
                }
                else
                {
                    // For example, under "C:\Fav" a checked folder node "News" gives
                    // "C:\Fav\News", and its children are then written there.
                    fileDirectory = fileDirectory + "\\" + ToFileName(node.Text);
                    // An existing directory is reused, so a repeated export merges into it.
                    if (!Directory.Exists(fileDirectory))
                    {
                        string shortPath = "";
                        // .NET Framework rejects directory paths of 248 characters or more, so
                        // only the first 247 characters are created. fileDirectory keeps its full
                        // length for the children.
                        if (fileDirectory.Length > 247)
                        {
                            shortPath = fileDirectory.Substring(0, 247);
                        }
                        else
                        {
                            shortPath = fileDirectory;
                        }
                        Directory.CreateDirectory(shortPath);
                    }
                }
            }
            // Children are visited even when this node is unchecked. An unchecked folder does not
            // extend fileDirectory, so its checked descendants go into the nearest checked
            // ancestor's directory.
            foreach (TreeNode child in node.Nodes)
            {
                ExportIeShortCut(child, fileDirectory);
            }
        }

        private void ImportIeShortCut(TreeNode node, string parentId)
        {
            if (node.Checked)
            {
                // A new BookMarksNode is built from the tree node. Its WebBookmarkUUID is not
                // assigned here, but it is read below as the parent for the children.
                BookMarksNode bookMarkNode = new BookMarksNode();
                bookMarkNode.Title = node.Text;
                bookMarkNode.ParentWebBookmarkUUID = parentId;
                bookMarkNode.IsExpend = true;
                bookMarkNode.Title = node.Text;
                // The parent must already be in book, because its FilePath is the base for the new
                // file or folder path.
                BookMarksNode parentNode = book.getNode(parentId);
                if (node.ImageIndex == leafNodeFileIndex)
                {
                    // If the parent already has a bookmark with this title, the method returns, so
                    // nothing else under this node is imported.
                    if (book.checkChildrenExist(parentId, bookMarkNode.Title, WebBookmarkType.WebBookmarkTypeLeaf))
                        return;
                    bookMarkNode.BookmarkType = WebBookmarkType.WebBookmarkTypeLeaf;
                    bookMarkNode.URLString = node.Tag.ToString();
                    // The trailing backslash is trimmed so the separator is not doubled. For
                    // example, "C:\F\" and title "News" give "C:\F\News.url".
                    bookMarkNode.FilePath = parentNode.FilePath.TrimEnd(new char[] { '\\' }) + "\\" + bookMarkNode.Title + ".url";
                    // The file path and the URL read from the .url file are handed to
                    // book.CreateBookMark.
                    book.CreateBookMark(bookMarkNode.FilePath,bookMarkNode.URLString);
                }
                else
                {
                    // If the parent already has a folder with this title, the whole subtree is
                    // skipped, including any new children inside it.
                    if (book.checkChildrenExist(parentId, bookMarkNode.Title, WebBookmarkType.WebBookmarkTypeList))
                        return;                
                    bookMarkNode.BookmarkType = WebBookmarkType.WebBookmarkTypeList;
                    // For example, parent "C:\F" and folder "Work" give "C:\F\Work", which is
                    // passed to CreateFolder.
                    bookMarkNode.FilePath = parentNode.FilePath.TrimEnd(new char[] { '\\' }) + "\\" + bookMarkNode.Title;
                    book.CreateFolder(bookMarkNode.FilePath);
                }
                // The node is added only after the duplicate checks pass, so a skipped title is
                // not listed a second time.
                book.bookMarkAl.Add(bookMarkNode);
                // Children are attached under the new node's UUID rather than the original
                // parent's.
                parentId = bookMarkNode.WebBookmarkUUID;
            }
            // As in export, an unchecked folder is skipped but its checked children are still
            // imported, under the nearest imported ancestor.
            foreach (TreeNode child in node.Nodes)
            {
                ImportIeShortCut(child, parentId);
            }
        }

        private static string ToFileName(string name)
        {
            // GetInvalidFileNameChars returns the platform's forbidden characters, so the same
            // name can come out differently on another OS.
            foreach (char c in Path.GetInvalidFileNameChars())
            {
                name = name.Replace(c, '_');
            }
            // A name made only of dots and whitespace has its dots replaced, so ".." becomes "__".
            // Invalid characters were already replaced, so "a:b" became "a_b".
            if (name.Trim().Trim('.').Length == 0)
            {
                name = name.Replace('.', '_');
            }
            return name;
        }

        /// <summary>
        /// Reads the URL key of the [InternetShortcut] section, which is the INI layout .url files
        /// use. The value goes into a node's Tag as it is.
        /// </summary>
        private string getShortCutUrl(string filePath)
        {
            string url = selmevio.ndWin32.IniClass.GetIniSectionKey("InternetShortcut", "URL", filePath);
            return url;
        }

        /// <summary>
        /// Writes a minimal .url file in the same section and key layout that getShortCutUrl reads.
        /// An empty path or a blank URL writes nothing.
        /// </summary>
        private void CreateShortCut(string filePath, string url)
        {
            if (filePath != string.Empty && url.Trim() != string.Empty)
            {
                try
                {
                    // Written in the system ANSI code page. Any write error is swallowed and the
                    // caller gets no signal.
                    using (StreamWriter sw = new StreamWriter(CheckPath(filePath), false, System.Text.Encoding.Default))
                    {
                        // Writes two lines, the section header and then URL= followed by the
                        // address.
                        sw.Write("[InternetShortcut]\r\nURL=" + url);
                        sw.Flush();
                        sw.Close();
                    }
                }
                catch { }
            }
        }

        private string CheckPath(string path)
        {
            // Only the segment after the last backslash is sanitized. "C:\F\a?b.url" becomes
            // "C:\F\a_b.url". With no backslash, the whole string is treated as the name.
            string name = path.Substring(path.LastIndexOf("\\") + 1);
            // The kept prefix includes its trailing backslash, so path + name joins the parts back
            // without adding a separator.
            path = path.Substring(0, path.LastIndexOf("\\") + 1);
            // The fixed list covers the characters Windows forbids in file names, plus tab,
            // newline and carriage return.
            name = name.Replace(@"\", "_")
                            .Replace(@"/", "_")
                            .Replace(@":", "_")
                            .Replace(@"*", "_")
                            .Replace(@"?", "_")
                            .Replace(@"""", "_")
                            .Replace(@"<", "_")
                            .Replace(@">", "_")
                            .Replace(@"|", "_")
                            .Replace("\t", "_")
                            .Replace("\n", "_")
                            .Replace("\r", "_");
            return path + name;
        }

        private void SelectNodes(TreeNode parentNode, SelectMode mode)
        {
            // Turns off the AfterCheck cascade while checks are set from code. Each nested call
            // sets the flag back to true when it returns.
            IsSelectByMouse = false;
            // Reverse flips each node on its own. A checked parent with an unchecked child ends
            // with the parent unchecked and the child checked.
            switch (mode)
            {
                case SelectMode.All:
                    parentNode.Checked = true;
                    break;
                case SelectMode.None:
                    parentNode.Checked = false;
                    break;
                case SelectMode.Reverse:
                    parentNode.Checked = !parentNode.Checked;
                    break;
            }
            // Recursion reaches the whole subtree, depth-first.
            foreach (TreeNode child in parentNode.Nodes)
            {
                SelectNodes(child, mode);
            }
            IsSelectByMouse = true;
        }

        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            // Each select button starts from the first top-level node only, and any other
            // top-level node in the export tree keeps its checks.
            SelectNodes(tvFolder.Nodes[0], SelectMode.All);
        }

        private void btnSelectNone_Click(object sender, EventArgs e)
        {
            SelectNodes(tvFolder.Nodes[0], SelectMode.None);
        }

        private void btnReSelect_Click(object sender, EventArgs e)
        {
            SelectNodes(tvFolder.Nodes[0], SelectMode.Reverse);
        }

        private void tvFolder_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // This makes a selected node keep its own icon instead of the tree-wide
            // SelectedImageIndex 0.
            e.Node.SelectedImageIndex = e.Node.ImageIndex;
        }

        /// <summary>
        /// A user check or uncheck on a node is propagated to its whole subtree.
        /// </summary>
        private void tvFolder_AfterCheck(object sender, TreeViewEventArgs e)
        {
            // Checks set by SelectNodes also raise AfterCheck, and the cleared flag makes those
            // events do nothing.
            if (IsSelectByMouse)
            {
                if (e.Node.Checked)
                {
                    SelectNodes(e.Node, SelectMode.All);
                }
                else
                {
                    SelectNodes(e.Node, SelectMode.None);
                }
            }
        }

        private void btn_exit_Click(object sender, EventArgs e)
        {
            // Cancel tells the caller that nothing was exported or imported.
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void BookMarkInOut_Resize(object sender, EventArgs e)
        {
            // The window shape is cut from the background bitmap and recomputed on every resize.
            BitmapRegion.CreateControlRegion(this, ndGuiBackground);
        }
        #endregion

        #region 枚举
        /// <summary>
        /// How SelectNodes sets each node's check box: on, off, or flipped.
        /// </summary>
        enum SelectMode
        {
            All,
            None,
            Reverse,
        }
        #endregion
    }
}
