/*
 * Shows local image files as tickable cards, lets the user pick or create a web album, and uploads
 * the ticked files by FTP before registering them with the album service. InitControls locks the
 * main buttons through UpdateState, connects the FtpHelper, fills the album combo box from the
 * service and builds one ImageCard per readable file, then unlocks them. The upload button runs
 * btn_OK_Click, which calls DoUpload to gather the ticked cards and the selected album id.
 * DoUpload then calls UploadToServer, which asks GetAddTime for the album's date folder, sends
 * each file and registers the ones that arrived in a single AddPic call. On success DoUpload
 * stores the album id in selectedId, which btn_OK_Click then uses to open the album page.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Data;
using System.Threading;
using System.Windows.Forms;
using System.Diagnostics;
using selmevio.ndWin32;
using PriviZo.SDK.NetServices;
using PriviZo.SDK.Utility;
using PriviZo.Windows.Controls;

namespace PriviZo.Functions.NetCommunity
{
    public class ImageUploadListForm : ndGuiForm
    {
        /// <summary>
        /// Drives UpdateState: Init is set while InitControls loads, Uploading while DoUpload runs,
        /// and Default after each of them.
        /// </summary>
        private enum FormStates
        {
            Default,
            Init,
            Uploading
        }

        private IContainer components;

        private FlowLayoutPanel flp_Content;

        internal ndButton btnSelectAll;

        internal ndButton btnSelectNone;

        internal ndButton btnReSelect;

        private Label lblWebCategory;

        private ComboBox cbbWebCategory;

        private ndButton ndBtnCreateCategory;

        private ndPanel nd_pnl_Bottom;

        private Panel panel1;

        private ndButton btn_minimize;

        private ndButton btn_close;

        private ndButton btn_exit;

        private ndButton btn_Upload;

        /// <summary>
        /// Replaced by the helper passed to the constructor, which is the one used for album and
        /// photo calls.
        /// </summary>
        private ServiceHelper Service = new ServiceHelper();

        /// <summary>
        /// Created in the constructor, connected in InitControls and used by UploadToServer for
        /// every file sent.
        /// </summary>
        private FtpHelper FTP;

        /// <summary>
        /// The list handed to the constructor; InitControls turns it into cards through LoadImage.
        /// </summary>
        private List<string> fileList = new List<string>();

        /// <summary>
        /// Album id text written by DoUpload only after a successful upload and read by
        /// btn_OK_Click to build the album page address.
        /// </summary>
        private string selectedId;

        /// <summary>
        /// Source of every localized string: button and label texts, card labels and message box
        /// texts.
        /// </summary>
        private Resource ndResource = Resource.GetInstance();

        /// <summary>
        /// Last value passed to UpdateState; it is written there and nowhere else.
        /// </summary>
        private FormStates state;

        /// <summary>
        /// Disposes the designer's component container when disposing is true, then lets the base
        /// form release the rest.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout: flp_Content fills panel1 above the bottom bar that holds the album
        /// combo box and the three tick buttons. Click handlers are attached here for upload,
        /// create album and the tick buttons. No Click handler is attached here to btn_minimize,
        /// btn_close or btn_exit. The texts starting with "#" are overwritten by SetInterface.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ImageUploadListForm));
            this.flp_Content = new System.Windows.Forms.FlowLayoutPanel();
            this.nd_pnl_Bottom = new PriviZo.Windows.Controls.ndPanel();
            this.cbbWebCategory = new System.Windows.Forms.ComboBox();
            this.btnSelectAll = new PriviZo.Windows.Controls.ndButton();
            this.ndBtnCreateCategory = new PriviZo.Windows.Controls.ndButton();
            this.btnSelectNone = new PriviZo.Windows.Controls.ndButton();
            this.btnReSelect = new PriviZo.Windows.Controls.ndButton();
            this.lblWebCategory = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.btn_minimize = new PriviZo.Windows.Controls.ndButton();
            this.btn_close = new PriviZo.Windows.Controls.ndButton();
            this.btn_exit = new PriviZo.Windows.Controls.ndButton();
            this.btn_Upload = new PriviZo.Windows.Controls.ndButton();
            this.nd_pnl_Bottom.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectAll)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ndBtnCreateCategory)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectNone)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnReSelect)).BeginInit();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_Upload)).BeginInit();
            base.SuspendLayout();
            this.flp_Content.AutoScroll = true;
            this.flp_Content.BackColor = System.Drawing.Color.White;
            this.flp_Content.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.flp_Content.Dock = System.Windows.Forms.DockStyle.Fill;
            this.flp_Content.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.flp_Content.Location = new System.Drawing.Point(0, 0);
            this.flp_Content.Name = "flp_Content";
            this.flp_Content.Size = new System.Drawing.Size(770, 439);
            this.flp_Content.TabIndex = 108;
            this.nd_pnl_Bottom.BackColor = System.Drawing.Color.White;
            this.nd_pnl_Bottom.Controls.Add(this.cbbWebCategory);
            this.nd_pnl_Bottom.Controls.Add(this.btnSelectAll);
            this.nd_pnl_Bottom.Controls.Add(this.ndBtnCreateCategory);
            this.nd_pnl_Bottom.Controls.Add(this.btnSelectNone);
            this.nd_pnl_Bottom.Controls.Add(this.btnReSelect);
            this.nd_pnl_Bottom.Controls.Add(this.lblWebCategory);
            this.nd_pnl_Bottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.nd_pnl_Bottom.Location = new System.Drawing.Point(0, 439);
            this.nd_pnl_Bottom.Name = "nd_pnl_Bottom";
            this.nd_pnl_Bottom.ndBackgroundImage = PriviZo.Functions.NetCommunity.Properties.Resources.BottomPanel_Background;
            this.nd_pnl_Bottom.ndSplit = "1,5,1,1";
            this.nd_pnl_Bottom.Size = new System.Drawing.Size(770, 49);
            this.nd_pnl_Bottom.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.ndPic;
            this.nd_pnl_Bottom.TabIndex = 115;
            this.cbbWebCategory.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.cbbWebCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbbWebCategory.FormattingEnabled = true;
            this.cbbWebCategory.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.cbbWebCategory.Location = new System.Drawing.Point(75, 10);
            this.cbbWebCategory.Name = "cbbWebCategory";
            this.cbbWebCategory.Size = new System.Drawing.Size(119, 20);
            this.cbbWebCategory.TabIndex = 113;
            this.btnSelectAll.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.btnSelectAll.BackColor = System.Drawing.Color.Transparent;
            this.btnSelectAll.Font = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btnSelectAll.Location = new System.Drawing.Point(550, 8);
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.ndAutoSize = false;
            this.btnSelectAll.ndIconHoldPlace = true;
            this.btnSelectAll.ndIconImage = (System.Drawing.Image)resources.GetObject("btnSelectAll.ndIconImage");
            this.btnSelectAll.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectAll.ndIconMore = false;
            this.btnSelectAll.ndImageMouseDown = PriviZo.Functions.NetCommunity.Properties.Resources.Item_Selected;
            this.btnSelectAll.ndImageMouseHover = PriviZo.Functions.NetCommunity.Properties.Resources.Item_Selected;
            this.btnSelectAll.ndImageMouseLeave = null;
            this.btnSelectAll.ndShowToolTipOnButton = false;
            this.btnSelectAll.ndSplit = "19,15,19,15";
            this.btnSelectAll.ndText = "#全选";
            this.btnSelectAll.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectAll.ndTextColor = System.Drawing.Color.Black;
            this.btnSelectAll.ndTextFont = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btnSelectAll.ndToolTip = "";
            this.btnSelectAll.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
            this.btnSelectAll.ndToolTipFont = new System.Drawing.Font("宋体", 9f);
            this.btnSelectAll.Size = new System.Drawing.Size(68, 24);
            this.btnSelectAll.TabIndex = 109;
            this.btnSelectAll.TabStop = false;
            this.btnSelectAll.Click += new System.EventHandler(btnSelectAll_Click);
            this.ndBtnCreateCategory.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.ndBtnCreateCategory.BackColor = System.Drawing.Color.Transparent;
            this.ndBtnCreateCategory.Font = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.ndBtnCreateCategory.Location = new System.Drawing.Point(200, 8);
            this.ndBtnCreateCategory.Name = "ndBtnCreateCategory";
            this.ndBtnCreateCategory.ndAutoSize = false;
            this.ndBtnCreateCategory.ndIconHoldPlace = true;
            this.ndBtnCreateCategory.ndIconImage = null;
            this.ndBtnCreateCategory.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ndBtnCreateCategory.ndIconMore = false;
            this.ndBtnCreateCategory.ndImageMouseDown = PriviZo.Functions.NetCommunity.Properties.Resources.button2_d;
            this.ndBtnCreateCategory.ndImageMouseHover = PriviZo.Functions.NetCommunity.Properties.Resources.button2_h;
            this.ndBtnCreateCategory.ndImageMouseLeave = PriviZo.Functions.NetCommunity.Properties.Resources.button2;
            this.ndBtnCreateCategory.ndShowToolTipOnButton = false;
            this.ndBtnCreateCategory.ndSplit = "3,3,3,3";
            this.ndBtnCreateCategory.ndText = "#创建相册";
            this.ndBtnCreateCategory.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ndBtnCreateCategory.ndTextColor = System.Drawing.Color.Black;
            this.ndBtnCreateCategory.ndTextFont = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.ndBtnCreateCategory.ndToolTip = "";
            this.ndBtnCreateCategory.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
            this.ndBtnCreateCategory.ndToolTipFont = new System.Drawing.Font("宋体", 9f);
            this.ndBtnCreateCategory.Size = new System.Drawing.Size(71, 23);
            this.ndBtnCreateCategory.TabIndex = 114;
            this.ndBtnCreateCategory.TabStop = false;
            this.ndBtnCreateCategory.Click += new System.EventHandler(ndBtnCreateCategory_Click);
            this.btnSelectNone.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.btnSelectNone.BackColor = System.Drawing.Color.Transparent;
            this.btnSelectNone.Font = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btnSelectNone.Location = new System.Drawing.Point(619, 8);
            this.btnSelectNone.Name = "btnSelectNone";
            this.btnSelectNone.ndAutoSize = false;
            this.btnSelectNone.ndIconHoldPlace = true;
            this.btnSelectNone.ndIconImage = PriviZo.Functions.NetCommunity.Properties.Resources.SelectNone;
            this.btnSelectNone.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectNone.ndIconMore = false;
            this.btnSelectNone.ndImageMouseDown = PriviZo.Functions.NetCommunity.Properties.Resources.Item_Selected;
            this.btnSelectNone.ndImageMouseHover = PriviZo.Functions.NetCommunity.Properties.Resources.Item_Selected;
            this.btnSelectNone.ndImageMouseLeave = null;
            this.btnSelectNone.ndShowToolTipOnButton = false;
            this.btnSelectNone.ndSplit = "19,15,19,15";
            this.btnSelectNone.ndText = "#不选";
            this.btnSelectNone.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectNone.ndTextColor = System.Drawing.Color.Black;
            this.btnSelectNone.ndTextFont = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btnSelectNone.ndToolTip = "";
            this.btnSelectNone.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
            this.btnSelectNone.ndToolTipFont = new System.Drawing.Font("宋体", 9f);
            this.btnSelectNone.Size = new System.Drawing.Size(68, 24);
            this.btnSelectNone.TabIndex = 110;
            this.btnSelectNone.TabStop = false;
            this.btnSelectNone.Click += new System.EventHandler(btnSelectNone_Click);
            this.btnReSelect.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.btnReSelect.BackColor = System.Drawing.Color.Transparent;
            this.btnReSelect.Font = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btnReSelect.Location = new System.Drawing.Point(688, 8);
            this.btnReSelect.Name = "btnReSelect";
            this.btnReSelect.ndAutoSize = false;
            this.btnReSelect.ndIconHoldPlace = true;
            this.btnReSelect.ndIconImage = PriviZo.Functions.NetCommunity.Properties.Resources.SelectInv;
            this.btnReSelect.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnReSelect.ndIconMore = false;
            this.btnReSelect.ndImageMouseDown = PriviZo.Functions.NetCommunity.Properties.Resources.Item_Selected;
            this.btnReSelect.ndImageMouseHover = PriviZo.Functions.NetCommunity.Properties.Resources.Item_Selected;
            this.btnReSelect.ndImageMouseLeave = null;
            this.btnReSelect.ndShowToolTipOnButton = false;
            this.btnReSelect.ndSplit = "19,15,19,15";
            this.btnReSelect.ndText = "#反选";
            this.btnReSelect.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnReSelect.ndTextColor = System.Drawing.Color.Black;
            this.btnReSelect.ndTextFont = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btnReSelect.ndToolTip = "";
            this.btnReSelect.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
            this.btnReSelect.ndToolTipFont = new System.Drawing.Font("宋体", 9f);
            this.btnReSelect.Size = new System.Drawing.Size(68, 24);
            this.btnReSelect.TabIndex = 111;
            this.btnReSelect.TabStop = false;
            this.btnReSelect.Click += new System.EventHandler(btnReSelect_Click);
            this.lblWebCategory.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.lblWebCategory.BackColor = System.Drawing.Color.Transparent;
            this.lblWebCategory.Location = new System.Drawing.Point(6, 13);
            this.lblWebCategory.Name = "lblWebCategory";
            this.lblWebCategory.Size = new System.Drawing.Size(64, 19);
            this.lblWebCategory.TabIndex = 112;
            this.lblWebCategory.Text = "#分类：";
            this.lblWebCategory.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.panel1.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.panel1.Controls.Add(this.flp_Content);
            this.panel1.Controls.Add(this.nd_pnl_Bottom);
            this.panel1.Location = new System.Drawing.Point(15, 59);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(770, 488);
            this.panel1.TabIndex = 116;
            this.btn_minimize.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.btn_minimize.BackColor = System.Drawing.Color.Transparent;
            this.btn_minimize.Font = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btn_minimize.Location = new System.Drawing.Point(740, 12);
            this.btn_minimize.Name = "btn_minimize";
            this.btn_minimize.ndAutoSize = false;
            this.btn_minimize.ndIconHoldPlace = true;
            this.btn_minimize.ndIconImage = null;
            this.btn_minimize.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_minimize.ndIconMore = false;
            this.btn_minimize.ndImageMouseDown = PriviZo.Functions.NetCommunity.Properties.Resources.minimize_d;
            this.btn_minimize.ndImageMouseHover = PriviZo.Functions.NetCommunity.Properties.Resources.minimize_h;
            this.btn_minimize.ndImageMouseLeave = PriviZo.Functions.NetCommunity.Properties.Resources.minimize;
            this.btn_minimize.ndShowToolTipOnButton = false;
            this.btn_minimize.ndSplit = "3,3,3,3";
            this.btn_minimize.ndText = "";
            this.btn_minimize.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_minimize.ndTextColor = System.Drawing.Color.White;
            this.btn_minimize.ndTextFont = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btn_minimize.ndToolTip = "";
            this.btn_minimize.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
            this.btn_minimize.ndToolTipFont = new System.Drawing.Font("宋体", 9f);
            this.btn_minimize.Size = new System.Drawing.Size(21, 21);
            this.btn_minimize.TabIndex = 118;
            this.btn_minimize.TabStop = false;
            this.btn_close.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.btn_close.BackColor = System.Drawing.Color.Transparent;
            this.btn_close.Font = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btn_close.Location = new System.Drawing.Point(767, 12);
            this.btn_close.Name = "btn_close";
            this.btn_close.ndAutoSize = false;
            this.btn_close.ndIconHoldPlace = true;
            this.btn_close.ndIconImage = null;
            this.btn_close.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_close.ndIconMore = false;
            this.btn_close.ndImageMouseDown = PriviZo.Functions.NetCommunity.Properties.Resources.close_d;
            this.btn_close.ndImageMouseHover = PriviZo.Functions.NetCommunity.Properties.Resources.close_h;
            this.btn_close.ndImageMouseLeave = PriviZo.Functions.NetCommunity.Properties.Resources.close;
            this.btn_close.ndShowToolTipOnButton = false;
            this.btn_close.ndSplit = "3,3,3,3";
            this.btn_close.ndText = "";
            this.btn_close.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_close.ndTextColor = System.Drawing.Color.White;
            this.btn_close.ndTextFont = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btn_close.ndToolTip = "";
            this.btn_close.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
            this.btn_close.ndToolTipFont = new System.Drawing.Font("宋体", 9f);
            this.btn_close.Size = new System.Drawing.Size(21, 21);
            this.btn_close.TabIndex = 117;
            this.btn_close.TabStop = false;
            this.btn_exit.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.btn_exit.BackColor = System.Drawing.Color.Transparent;
            this.btn_exit.Font = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btn_exit.Location = new System.Drawing.Point(715, 562);
            this.btn_exit.Name = "btn_exit";
            this.btn_exit.ndAutoSize = false;
            this.btn_exit.ndIconHoldPlace = true;
            this.btn_exit.ndIconImage = null;
            this.btn_exit.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_exit.ndIconMore = false;
            this.btn_exit.ndImageMouseDown = PriviZo.Functions.NetCommunity.Properties.Resources.btn_d;
            this.btn_exit.ndImageMouseHover = PriviZo.Functions.NetCommunity.Properties.Resources.btn_h;
            this.btn_exit.ndImageMouseLeave = PriviZo.Functions.NetCommunity.Properties.Resources.btn;
            this.btn_exit.ndShowToolTipOnButton = false;
            this.btn_exit.ndSplit = "3,3,3,3";
            this.btn_exit.ndText = "#关闭";
            this.btn_exit.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_exit.ndTextColor = System.Drawing.Color.White;
            this.btn_exit.ndTextFont = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btn_exit.ndToolTip = "";
            this.btn_exit.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
            this.btn_exit.ndToolTipFont = new System.Drawing.Font("宋体", 9f);
            this.btn_exit.Size = new System.Drawing.Size(73, 26);
            this.btn_exit.TabIndex = 119;
            this.btn_exit.TabStop = false;
            this.btn_Upload.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.btn_Upload.BackColor = System.Drawing.Color.Transparent;
            this.btn_Upload.Font = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btn_Upload.Location = new System.Drawing.Point(634, 562);
            this.btn_Upload.Name = "btn_Upload";
            this.btn_Upload.ndAutoSize = false;
            this.btn_Upload.ndIconHoldPlace = true;
            this.btn_Upload.ndIconImage = null;
            this.btn_Upload.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_Upload.ndIconMore = false;
            this.btn_Upload.ndImageMouseDown = PriviZo.Functions.NetCommunity.Properties.Resources.btn_d;
            this.btn_Upload.ndImageMouseHover = PriviZo.Functions.NetCommunity.Properties.Resources.btn_h;
            this.btn_Upload.ndImageMouseLeave = PriviZo.Functions.NetCommunity.Properties.Resources.btn;
            this.btn_Upload.ndShowToolTipOnButton = false;
            this.btn_Upload.ndSplit = "3,3,3,3";
            this.btn_Upload.ndText = "#上传";
            this.btn_Upload.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_Upload.ndTextColor = System.Drawing.Color.White;
            this.btn_Upload.ndTextFont = new System.Drawing.Font("宋体", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 134);
            this.btn_Upload.ndToolTip = "";
            this.btn_Upload.ndToolTipColor = System.Drawing.Color.FromArgb(122, 117, 117);
            this.btn_Upload.ndToolTipFont = new System.Drawing.Font("宋体", 9f);
            this.btn_Upload.Size = new System.Drawing.Size(73, 26);
            this.btn_Upload.TabIndex = 120;
            this.btn_Upload.TabStop = false;
            this.btn_Upload.Click += new System.EventHandler(btn_OK_Click);
            base.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            base.ClientSize = new System.Drawing.Size(800, 600);
            base.Controls.Add(this.btn_Upload);
            base.Controls.Add(this.btn_exit);
            base.Controls.Add(this.btn_minimize);
            base.Controls.Add(this.btn_close);
            base.Controls.Add(this.panel1);
            this.DoubleBuffered = true;
            base.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            base.Name = "ImageUploadListForm";
            this.nd_pnl_Bottom.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectAll)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ndBtnCreateCategory)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectNone)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnReSelect)).EndInit();
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_Upload)).EndInit();
            base.ResumeLayout(false);
        }

        /// <summary>
        /// Only the close, exit, create-album and upload buttons are switched. The tick buttons and
        /// the album combo box stay usable in every state.
        /// </summary>
        private void UpdateState(FormStates state)
        {
            // The cached state is kept before the buttons are switched, so it always matches the
            // last call.
            this.state = state;
            switch (state)
            {
                // Init and Uploading lock the same buttons. Only the Default state unlocks them.
                case FormStates.Init:
                    btn_close.Enabled = false;
                    btn_exit.Enabled = false;
                    ndBtnCreateCategory.Enabled = false;
                    btn_Upload.Enabled = false;
                    break;
                case FormStates.Uploading:
                    btn_close.Enabled = false;
                    btn_exit.Enabled = false;
                    ndBtnCreateCategory.Enabled = false;
                    btn_Upload.Enabled = false;
                    break;
                default:
                    btn_close.Enabled = true;
                    btn_exit.Enabled = true;
                    ndBtnCreateCategory.Enabled = true;
                    btn_Upload.Enabled = true;
                    break;
            }
        }

        /// <summary>
        /// Only stores the helper and the file list and creates the FTP helper. No connection or
        /// loading happens until InitControls runs.
        /// </summary>
        public ImageUploadListForm(ServiceHelper service, List<string> imageFileList)
        {
            Service = service;
            FTP = new FtpHelper();
            fileList = imageFileList;
            // Runs after the fields are set; controls are built but stay empty until InitControls
            // fills them.
            InitializeComponent();
        }

        protected override void InitControls()
        {
            // Init disables close, exit, create and upload while the FTP link, albums and images
            // load. The Default state at the end turns them back on.
            UpdateState(FormStates.Init);
            base.InitControls();
            // When the FTP component can't be set up, Close is called.
            if (!FTP.InitFtpComponent())
            {
                Close();
            }
            if (!FTP.IsConnected)
            {
                // Connects only if the helper isn't already connected. The server, name and
                // password come from the query values.
                FTP.Connect(NetUtility.GetQueryValue("FtpServer"), NetUtility.GetQueryValue("FtpName"), NetUtility.GetQueryValue("FtpPws"));
            }
            // Albums are loaded before the images, so the combo box already has its data when the
            // cards appear.
            LoadWebAlbum();
            LoadImage(fileList);
            // Unlocks the buttons once loading has finished.
            UpdateState(FormStates.Default);
        }

        /// <summary>
        /// Replaces the designer texts with resource strings. Cards already in the panel get their
        /// labels again, so calling this after a language change updates them too.
        /// </summary>
        protected override void SetInterface()
        {
            base.SetInterface();
            btnSelectAll.ndText = ndResource.GetString("Common.Button.SelectAll");
            btnSelectNone.ndText = ndResource.GetString("Common.Button.SelectNone");
            btnReSelect.ndText = ndResource.GetString("Common.Button.ReSelect");
            btn_exit.ndText = ndResource.GetString("Common.Button.Exit");
            lblWebCategory.Text = ndResource.GetString("Photos.Label.Category");
            ndBtnCreateCategory.ndText = ndResource.GetString("Photos.Form.CreateWebAlbum");
            btn_Upload.ndText = ndResource.GetString("Common.Button.Upload");
            // The cast assumes every child is an ImageCard, which holds as long as LoadImage is
            // the only code that fills the panel.
            foreach (ImageCard item in flp_Content.Controls)
            {
                item.LabelName = ndResource.GetString("Photos.Label.Name");
                item.LabelLocation = ndResource.GetString("Photos.Label.Address");
                item.LabelInfo = ndResource.GetString("Photos.Label.Label");
            }
        }

        /// <summary>
        /// Adds nothing beyond the base behaviour.
        /// </summary>
        protected override void BeforeFormClose(ref bool pblnCancelClose)
        {
            base.BeforeFormClose(ref pblnCancelClose);
        }

        /// <summary>
        /// Public, so it can be called again to replace the whole card list; earlier cards are
        /// dropped first.
        /// </summary>
        public void LoadImage(List<string> imageFileList)
        {
            // Clears the old cards first, so a null or empty list leaves the panel empty.
            flp_Content.Controls.Clear();
            if (imageFileList == null || imageFileList.Count <= 0)
            {
                return;
            }
            foreach (string imageFile in imageFileList)
            {
                ImageCard imageCard = new ImageCard();
                // Each card is made 28 px narrower than the panel.
                imageCard.Width = flp_Content.Width - 28;
                imageCard.LabelName = ndResource.GetString("Photos.Label.Name");
                imageCard.LabelLocation = ndResource.GetString("Photos.Label.Address");
                imageCard.LabelInfo = ndResource.GetString("Photos.Label.Label");
                // The card's editable name starts as the file name without its extension, and
                // location and tag text start empty. These three values become the row's name,
                // position and taglist on upload.
                imageCard.TextName = Path.GetFileNameWithoutExtension(imageFile);
                imageCard.TextLocation = string.Empty;
                imageCard.TextInfo = string.Empty;
                // The image is read before the card is added; the null check below decides whether
                // it is kept.
                imageCard.Image = Common.GetImageFormFile(imageFile);
                // The full file path goes into both Name and Tag. Tag is what UploadToServer reads
                // as the local file to send.
                imageCard.Name = imageFile;
                imageCard.Tag = imageFile;
                // Every loaded photo starts ticked.
                imageCard.Checked = true;
                // A card is added only when the file gives an image, so unreadable files never
                // show up and are never uploaded.
                if (imageCard.Image != null)
                {
                    flp_Content.Controls.Add(imageCard);
                }
            }
        }

        /// <summary>
        /// Used at start-up; it keeps the combo box's default selection instead of jumping to the
        /// last album.
        /// </summary>
        private void LoadWebAlbum()
        {
            LoadWebAlbum(refresh: false);
        }

        private void LoadWebAlbum(bool refresh)
        {
            try
            {
                // The table must have Name and AlbumId columns, used for display and value, and an
                // AddTime column, read by GetAddTime.
                DataTable picAlbum = Service.GetPicAlbum();
                if (picAlbum != null)
                {
                    // A null table leaves the existing list untouched. Any exception is swallowed,
                    // so an empty combo box is what the user sees.
                    cbbWebCategory.DataSource = picAlbum;
                    cbbWebCategory.DisplayMember = "Name";
                    cbbWebCategory.ValueMember = "AlbumId";
                    // After an album is created, the last row is selected, taking it to be the new
                    // album. A plain load keeps the combo box's default selection.
                    if (refresh && cbbWebCategory.Items.Count > 0)
                    {
                        cbbWebCategory.SelectedIndex = cbbWebCategory.Items.Count - 1;
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Returns true only when at least one file was uploaded and registered. Both false paths
        /// show a message box first.
        /// </summary>
        private bool DoUpload()
        {
            List<ImageCard> list = new List<ImageCard>();
            // Only ticked ImageCards are collected, in display order.
            foreach (Control item in flp_Content.Controls)
            {
                if (item is ImageCard imageCard && imageCard.Checked)
                {
                    list.Add(imageCard);
                }
            }
            if (list.Count > 0)
            {
                // SelectedValue is the AlbumId column, because LoadWebAlbum sets ValueMember to
                // it.
                int albumId = Convert.ToInt32(cbbWebCategory.SelectedValue);
                // Locks the main buttons before the blocking upload starts.
                UpdateState(FormStates.Uploading);
                bool flag = false;
                try
                {
                    // An exception from UploadToServer is swallowed here and leaves flag false, so
                    // the failure message is shown.
                    flag = UploadToServer(list, albumId);
                }
                catch
                {
                }
                // Runs whether UploadToServer returned or threw, so the buttons are always
                // re-enabled.
                UpdateState(FormStates.Default);
                if (!flag)
                {
                    MessageBox.Show(ndResource.GetString("Photos.Message.UploadPhotoFail"), ndResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1);
                }
                else
                {
                    // Set only on success. btn_OK_Click reads it right after a true return to open
                    // the album page.
                    selectedId = albumId.ToString();
                }
                return flag;
            }
            // Reached only when nothing is ticked, and returns false so no page is opened.
            MessageBox.Show(ndResource.GetString("Photos.Message.NoSelectUploadPhoto"), ndResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1);
            return false;
        }

        /// <summary>
        /// Sends each card's file by FTP to a fresh remote path, collects one row per file that
        /// reached the server, and registers all rows in one AddPic call. Returns true when at
        /// least one row was registered.
        /// </summary>
        private bool UploadToServer(List<ImageCard> icList, int albumid)
        {
            // Column names and order here are what AddPic receives; every column is typed as
            // string.
            DataTable dataTable = new DataTable("PhotoInfoTable");
            dataTable.Columns.Add("albumid", typeof(string));
            dataTable.Columns.Add("name", typeof(string));
            dataTable.Columns.Add("position", typeof(string));
            dataTable.Columns.Add("address", typeof(string));
            dataTable.Columns.Add("taglist", typeof(string));
            // Falls back to today's date when the album row is missing or its AddTime can't be
            // read, so the date folder is never empty.
            string addTime = GetAddTime((DataTable)cbbWebCategory.DataSource, albumid);
            // Integer division, so albums 0 to 99 share folder "0" and albums 100 to 199 share
            // folder "1".
            string text = (albumid / 100).ToString();
            // The wait form stays up for the whole loop and is closed on both the success and the
            // no-row path.
            WaitForm waitForm = new WaitForm();
            waitForm.ShowAndSetText(ndResource.GetString("Photos.Message.UploadingPhoto"));
            for (int i = 0; i < icList.Count; i++)
            {
                // Tag holds the full local path set by LoadImage.
                string text2 = icList[i].Tag.ToString();
                // Builds the remote path from the album's add date, the album id divided by 100,
                // the album id and a new GUID that keeps the file's extension. For example, album
                // 1234 and "a.jpg" give "upload/<addTime>/12/1234/<guid>.jpg". Album 57 uses "0"
                // as the middle folder.
                string remotePath = "upload/" + addTime + "/" + text + "/" + albumid + "/" + Guid.NewGuid().ToString() + Path.GetExtension(text2);
                // Only files that report Success get a row. Failed files are left out of the
                // AddPic call, and the loop carries on with the rest.
                if (FTP.UploadAsync(text2, remotePath) == UploadCode.Success)
                {
                    DataRow row = dataTable.NewRow();
                    row["albumid"] = albumid;
                    row["name"] = icList[i].TextName;
                    row["position"] = icList[i].TextLocation;
                    row["address"] = remotePath;
                    row["taglist"] = icList[i].TextInfo;
                    dataTable.Rows.Add(row);
                }
            }
            // If no file reached the server, nothing is registered and false is returned, which
            // makes DoUpload show the failure message.
            if (dataTable.Rows.Count > 0)
            {
                // The count shown comes from AddPic, so it can differ from the number of files
                // uploaded.
                int count = Service.AddPic(dataTable);
                // Pauses for 2000 ms while the wait form is still showing, then closes it before
                // the result message.
                Thread.Sleep(2000);
                waitForm.Close();
                // The resource text is used as a format string whose first placeholder receives
                // the count returned by AddPic.
                MessageBox.Show(string.Format(ndResource.GetString("Photos.Message.UploadPhotoSuccess"), count), ndResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1);
                return true;
            }
            waitForm.Close();
            return false;
        }

        /// <summary>
        /// Looks up the album's AddTime in the combo box's table and returns it as yyyy-MM-dd text,
        /// or today's date in the same format.
        /// </summary>
        private string GetAddTime(DataTable table, int albumid)
        {
            string result = DateTime.Today.ToString("yyyy-MM-dd");
            try
            {
                // A null or empty table keeps today's date.
                if (table != null && table.Rows.Count > 0)
                {
                    foreach (DataRow row in table.Rows)
                    {
                        // The first row whose id matches ends the search. A conversion error on
                        // any row goes to the catch and keeps whatever result holds at that point.
                        if (Convert.ToInt32(row["AlbumID"]) == albumid)
                        {
                            // The album's AddTime is formatted to yyyy-MM-dd, matching the
                            // fallback.
                            result = $"{Convert.ToDateTime(row["AddTime"]):yyyy-MM-dd}";
                            break;
                        }
                    }
                }
            }
            catch
            {
            }
            return result;
        }

        /// <summary>
        /// Opens the create-album dialog and uses its two out values as the new album's name and
        /// type.
        /// </summary>
        private void DoCreateWebAlbum()
        {
            // The service is called only when the dialog returns OK. The list is then reloaded so
            // the new album shows up and is selected.
            if (CreateWebAlbumForm.ShowDialog(this, out var txt_Name, out var cbb_Type) == DialogResult.OK)
            {
                // The return value of AddPicAlbum is not checked; the reload below shows whatever
                // the service now lists.
                Service.AddPicAlbum(txt_Name, cbb_Type);
                LoadWebAlbum(refresh: true);
            }
        }

        /// <summary>
        /// Opens the album page only when DoUpload returns true, because selectedId is set only on
        /// that path.
        /// </summary>
        private void btn_OK_Click(object sender, EventArgs e)
        {
            // Uploading needs at least one album, because the album id is read from the combo box.
            if (cbbWebCategory.Items.Count > 0)
            {
                if (DoUpload())
                {
                    // The page address is built from the BaseUrl query value and selectedId.
                    Common.OpenUrl($"{NetUtility.GetQueryValue("BaseUrl")}/Pic/Album.aspx?aid={selectedId}");
                }
            }
            else
            {
                MessageBox.Show(ndResource.GetString("Photos.Message.CreateAnAlbum"), ndResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1);
            }
        }

        /// <summary>
        /// Forwards to DoCreateWebAlbum; the button is disabled while the form is in the Init or
        /// Uploading state.
        /// </summary>
        private void ndBtnCreateCategory_Click(object sender, EventArgs e)
        {
            DoCreateWebAlbum();
        }

        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            // Non-card controls are skipped here and in the two handlers below.
            foreach (Control item in flp_Content.Controls)
            {
                if (item is ImageCard imageCard)
                {
                    imageCard.Checked = true;
                }
            }
        }

        /// <summary>
        /// Clears every card's tick; DoUpload will then report that nothing is selected.
        /// </summary>
        private void btnSelectNone_Click(object sender, EventArgs e)
        {
            foreach (Control item in flp_Content.Controls)
            {
                if (item is ImageCard imageCard)
                {
                    imageCard.Checked = false;
                }
            }
        }

        /// <summary>
        /// Inverts the selection, so using it twice in a row restores the original ticks.
        /// </summary>
        private void btnReSelect_Click(object sender, EventArgs e)
        {
            foreach (Control item in flp_Content.Controls)
            {
                if (item is ImageCard imageCard)
                {
                    // Flips each card's tick, so ticked cards become unticked and the others
                    // become ticked.
                    imageCard.Checked = !imageCard.Checked;
                }
            }
        }
    }
}
