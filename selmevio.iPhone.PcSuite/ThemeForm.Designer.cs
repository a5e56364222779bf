namespace selmevio.iPhone.PcSuite
{
    partial class ThemeForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ThemeForm));
            this.pnliPhonePaper = new PriviZo.Windows.Controls.ndPanel();
            this.ndPanel1 = new PriviZo.Windows.Controls.ndPanel();
            this.btnSelectAll = new PriviZo.Windows.Controls.ndButton();
            this.btnSelectNone = new PriviZo.Windows.Controls.ndButton();
            this.btnReSelect = new PriviZo.Windows.Controls.ndButton();
            this.btnRename = new PriviZo.Windows.Controls.ndButton();
            this.btnDelete = new PriviZo.Windows.Controls.ndButton();
            this.btnAdd = new PriviZo.Windows.Controls.ndButton();
            this.btnSetThemeS60 = new PriviZo.Windows.Controls.ndButton();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.webBrowser = new System.Windows.Forms.WebBrowser();
            this.btnCancelTheme = new PriviZo.Windows.Controls.ndButton();
            this.btnSetTheme = new PriviZo.Windows.Controls.ndButton();
            this.lblBrowse = new System.Windows.Forms.Label();
            this.mobileShow = new SolvaVel.UILibrary.Controls.ndMobileShow();
            this.btn_exit = new PriviZo.Windows.Controls.ndButton();
            this.pnlRight = new PriviZo.Windows.Controls.ndPanel();
            this.pnlBrowser = new PriviZo.Windows.Controls.ndPanel();
            this.pnlProgress = new PriviZo.Windows.Controls.ndPanel();
            this.prgSingle = new PriviZo.Windows.Controls.ndProgressBar();
            this.lbl_info = new System.Windows.Forms.Label();
            this.btnDownload = new PriviZo.Windows.Controls.ndButton();
            this.tabMobilePaper = new SolvaVel.UILibrary.CustomControl.NDTabImageButton();
            this.tabNetWork = new SolvaVel.UILibrary.CustomControl.NDTabImageButton();
            this.pnlToolbar = new PriviZo.Windows.Controls.ndPanel();
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).BeginInit();
            this.pnliPhonePaper.SuspendLayout();
            this.ndPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectAll)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectNone)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnReSelect)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnRename)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnDelete)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnAdd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSetThemeS60)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnCancelTheme)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSetTheme)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).BeginInit();
            this.pnlRight.SuspendLayout();
            this.pnlBrowser.SuspendLayout();
            this.pnlProgress.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btnDownload)).BeginInit();
            this.pnlToolbar.SuspendLayout();
            this.SuspendLayout();
            // 
            // btn_close
            // 
            this.btn_close.Image = ((System.Drawing.Image)(resources.GetObject("btn_close.Image")));
            this.btn_close.Location = new System.Drawing.Point(888, 0);
            this.btn_close.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseDownImage")));
            this.btn_close.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseHoverImage")));
            this.btn_close.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseLeaveImage")));
            this.btn_close.Size = new System.Drawing.Size(21, 21);
            // 
            // btn_maximize
            // 
            this.btn_maximize.Enabled = false;
            this.btn_maximize.Image = ((System.Drawing.Image)(resources.GetObject("btn_maximize.Image")));
            this.btn_maximize.Location = new System.Drawing.Point(867, 0);
            this.btn_maximize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseDownImage")));
            this.btn_maximize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseHoverImage")));
            this.btn_maximize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseLeaveImage")));
            this.btn_maximize.Size = new System.Drawing.Size(21, 21);
            this.btn_maximize.Visible = false;
            // 
            // btn_minimize
            // 
            this.btn_minimize.Image = ((System.Drawing.Image)(resources.GetObject("btn_minimize.Image")));
            this.btn_minimize.Location = new System.Drawing.Point(846, 0);
            this.btn_minimize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseDownImage")));
            this.btn_minimize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseHoverImage")));
            this.btn_minimize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseLeaveImage")));
            this.btn_minimize.Size = new System.Drawing.Size(21, 21);
            // 
            // pnliPhonePaper
            // 
            this.pnliPhonePaper.BackColor = System.Drawing.Color.White;
            this.pnliPhonePaper.Controls.Add(this.ndPanel1);
            this.pnliPhonePaper.Controls.Add(this.flowLayoutPanel1);
            this.pnliPhonePaper.Location = new System.Drawing.Point(23, 57);
            this.pnliPhonePaper.Margin = new System.Windows.Forms.Padding(0);
            this.pnliPhonePaper.Name = "pnliPhonePaper";
            this.pnliPhonePaper.ndBackgroundImage = null;
            this.pnliPhonePaper.ndSplit = "0,0,0,0";
            this.pnliPhonePaper.Padding = new System.Windows.Forms.Padding(0, 10, 0, 0);
            this.pnliPhonePaper.Size = new System.Drawing.Size(486, 276);
            this.pnliPhonePaper.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.Stretch;
            this.pnliPhonePaper.TabIndex = 98;
            // 
            // ndPanel1
            // 
            this.ndPanel1.BackColor = System.Drawing.Color.White;
            this.ndPanel1.Controls.Add(this.btnSelectAll);
            this.ndPanel1.Controls.Add(this.btnSelectNone);
            this.ndPanel1.Controls.Add(this.btnReSelect);
            this.ndPanel1.Controls.Add(this.btnRename);
            this.ndPanel1.Controls.Add(this.btnDelete);
            this.ndPanel1.Controls.Add(this.btnAdd);
            this.ndPanel1.Controls.Add(this.btnSetThemeS60);
            this.ndPanel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.ndPanel1.Location = new System.Drawing.Point(0, 213);
            this.ndPanel1.Name = "ndPanel1";
            this.ndPanel1.ndBackgroundImage = null;
            this.ndPanel1.ndSplit = "1,5,1,1";
            this.ndPanel1.Padding = new System.Windows.Forms.Padding(0, 1, 0, 0);
            this.ndPanel1.Size = new System.Drawing.Size(486, 63);
            this.ndPanel1.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.Stretch;
            this.ndPanel1.TabIndex = 87;
            // 
            // btnSelectAll
            // 
            this.btnSelectAll.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSelectAll.BackColor = System.Drawing.Color.White;
            this.btnSelectAll.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSelectAll.Location = new System.Drawing.Point(278, 20);
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.ndAutoSize = false;
            this.btnSelectAll.ndIconHoldPlace = true;
            this.btnSelectAll.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectAll.ndIconMore = false;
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
            this.btnSelectAll.Size = new System.Drawing.Size(68, 26);
            this.btnSelectAll.TabIndex = 92;
            this.btnSelectAll.TabStop = false;
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // btnSelectNone
            // 
            this.btnSelectNone.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSelectNone.BackColor = System.Drawing.Color.White;
            this.btnSelectNone.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSelectNone.Location = new System.Drawing.Point(347, 20);
            this.btnSelectNone.Name = "btnSelectNone";
            this.btnSelectNone.ndAutoSize = false;
            this.btnSelectNone.ndIconHoldPlace = true;
            this.btnSelectNone.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSelectNone.ndIconMore = false;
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
            this.btnSelectNone.Size = new System.Drawing.Size(68, 26);
            this.btnSelectNone.TabIndex = 93;
            this.btnSelectNone.TabStop = false;
            this.btnSelectNone.Click += new System.EventHandler(this.btnSelectNone_Click);
            // 
            // btnReSelect
            // 
            this.btnReSelect.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnReSelect.BackColor = System.Drawing.Color.White;
            this.btnReSelect.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnReSelect.Location = new System.Drawing.Point(416, 20);
            this.btnReSelect.Name = "btnReSelect";
            this.btnReSelect.ndAutoSize = false;
            this.btnReSelect.ndIconHoldPlace = true;
            this.btnReSelect.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnReSelect.ndIconMore = false;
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
            this.btnReSelect.Size = new System.Drawing.Size(68, 26);
            this.btnReSelect.TabIndex = 94;
            this.btnReSelect.TabStop = false;
            this.btnReSelect.Click += new System.EventHandler(this.btnReSelect_Click);
            // 
            // btnRename
            // 
            this.btnRename.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnRename.BackColor = System.Drawing.Color.White;
            this.btnRename.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnRename.Location = new System.Drawing.Point(207, 18);
            this.btnRename.Name = "btnRename";
            this.btnRename.ndAutoSize = false;
            this.btnRename.ndIconHoldPlace = true;
            this.btnRename.ndIconImage = null;
            this.btnRename.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnRename.ndIconMore = false;
            this.btnRename.ndShowToolTipOnButton = false;
            this.btnRename.ndSplit = "3,3,3,3";
            this.btnRename.ndText = "#重命名";
            this.btnRename.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnRename.ndTextColor = System.Drawing.Color.White;
            this.btnRename.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnRename.ndToolTip = "";
            this.btnRename.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnRename.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnRename.Size = new System.Drawing.Size(95, 31);
            this.btnRename.TabIndex = 89;
            this.btnRename.TabStop = false;
            this.btnRename.Click += new System.EventHandler(this.btnRename_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnDelete.BackColor = System.Drawing.Color.White;
            this.btnDelete.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnDelete.Location = new System.Drawing.Point(106, 18);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.ndAutoSize = false;
            this.btnDelete.ndIconHoldPlace = true;
            this.btnDelete.ndIconImage = null;
            this.btnDelete.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnDelete.ndIconMore = false;
            this.btnDelete.ndShowToolTipOnButton = false;
            this.btnDelete.ndSplit = "3,3,3,3";
            this.btnDelete.ndText = "#删除";
            this.btnDelete.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnDelete.ndTextColor = System.Drawing.Color.White;
            this.btnDelete.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnDelete.ndToolTip = "";
            this.btnDelete.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnDelete.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnDelete.Size = new System.Drawing.Size(95, 31);
            this.btnDelete.TabIndex = 88;
            this.btnDelete.TabStop = false;
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnAdd
            // 
            this.btnAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnAdd.BackColor = System.Drawing.Color.White;
            this.btnAdd.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnAdd.Location = new System.Drawing.Point(5, 18);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.ndAutoSize = false;
            this.btnAdd.ndIconHoldPlace = true;
            this.btnAdd.ndIconImage = null;
            this.btnAdd.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnAdd.ndIconMore = false;
            this.btnAdd.ndShowToolTipOnButton = false;
            this.btnAdd.ndSplit = "3,3,3,3";
            this.btnAdd.ndText = "#添加主题";
            this.btnAdd.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnAdd.ndTextColor = System.Drawing.Color.White;
            this.btnAdd.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnAdd.ndToolTip = "";
            this.btnAdd.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnAdd.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnAdd.Size = new System.Drawing.Size(95, 31);
            this.btnAdd.TabIndex = 87;
            this.btnAdd.TabStop = false;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnSetThemeS60
            // 
            this.btnSetThemeS60.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnSetThemeS60.BackColor = System.Drawing.Color.Transparent;
            this.btnSetThemeS60.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSetThemeS60.Location = new System.Drawing.Point(5, 18);
            this.btnSetThemeS60.Name = "btnSetThemeS60";
            this.btnSetThemeS60.ndAutoSize = false;
            this.btnSetThemeS60.ndIconHoldPlace = true;
            this.btnSetThemeS60.ndIconImage = null;
            this.btnSetThemeS60.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSetThemeS60.ndIconMore = false;
            this.btnSetThemeS60.ndShowToolTipOnButton = false;
            this.btnSetThemeS60.ndSplit = "3,3,3,3";
            this.btnSetThemeS60.ndText = "#启用主题";
            this.btnSetThemeS60.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnSetThemeS60.ndTextColor = System.Drawing.Color.White;
            this.btnSetThemeS60.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSetThemeS60.ndToolTip = "";
            this.btnSetThemeS60.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnSetThemeS60.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnSetThemeS60.Size = new System.Drawing.Size(95, 31);
            this.btnSetThemeS60.TabIndex = 95;
            this.btnSetThemeS60.TabStop = false;
            this.btnSetThemeS60.Click += new System.EventHandler(this.btnSetThemeS60_Click);
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.flowLayoutPanel1.AutoScroll = true;
            this.flowLayoutPanel1.BackColor = System.Drawing.Color.White;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Padding = new System.Windows.Forms.Padding(10, 10, 0, 0);
            this.flowLayoutPanel1.Size = new System.Drawing.Size(486, 214);
            this.flowLayoutPanel1.TabIndex = 88;
            this.flowLayoutPanel1.MouseClick += new System.Windows.Forms.MouseEventHandler(this.flowLayoutPanel1_MouseClick);
            // 
            // webBrowser
            // 
            this.webBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
            this.webBrowser.Location = new System.Drawing.Point(0, 0);
            this.webBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.webBrowser.Name = "webBrowser";
            this.webBrowser.Size = new System.Drawing.Size(486, 143);
            this.webBrowser.TabIndex = 97;
            this.webBrowser.ProgressChanged += new System.Windows.Forms.WebBrowserProgressChangedEventHandler(this.webBrowser_ProgressChanged);
            this.webBrowser.Navigating += new System.Windows.Forms.WebBrowserNavigatingEventHandler(this.webBrowser_Navigating);
            this.webBrowser.NewWindow += new System.ComponentModel.CancelEventHandler(this.webBrowser_NewWindow);
            // 
            // btnCancelTheme
            // 
            this.btnCancelTheme.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnCancelTheme.BackColor = System.Drawing.Color.Transparent;
            this.btnCancelTheme.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnCancelTheme.Location = new System.Drawing.Point(119, 18);
            this.btnCancelTheme.Name = "btnCancelTheme";
            this.btnCancelTheme.ndAutoSize = false;
            this.btnCancelTheme.ndIconHoldPlace = true;
            this.btnCancelTheme.ndIconImage = null;
            this.btnCancelTheme.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnCancelTheme.ndIconMore = false;
            this.btnCancelTheme.ndShowToolTipOnButton = false;
            this.btnCancelTheme.ndSplit = "3,3,3,3";
            this.btnCancelTheme.ndText = "#撤销主题";
            this.btnCancelTheme.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnCancelTheme.ndTextColor = System.Drawing.Color.White;
            this.btnCancelTheme.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnCancelTheme.ndToolTip = "";
            this.btnCancelTheme.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnCancelTheme.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnCancelTheme.Size = new System.Drawing.Size(95, 31);
            this.btnCancelTheme.TabIndex = 87;
            this.btnCancelTheme.TabStop = false;
            this.btnCancelTheme.Click += new System.EventHandler(this.btnCancelTheme_Click);
            // 
            // btnSetTheme
            // 
            this.btnSetTheme.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnSetTheme.BackColor = System.Drawing.Color.Transparent;
            this.btnSetTheme.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSetTheme.Location = new System.Drawing.Point(15, 18);
            this.btnSetTheme.Name = "btnSetTheme";
            this.btnSetTheme.ndAutoSize = false;
            this.btnSetTheme.ndIconHoldPlace = true;
            this.btnSetTheme.ndIconImage = null;
            this.btnSetTheme.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnSetTheme.ndIconMore = false;
            this.btnSetTheme.ndShowToolTipOnButton = false;
            this.btnSetTheme.ndSplit = "3,3,3,3";
            this.btnSetTheme.ndText = "#启用主题";
            this.btnSetTheme.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnSetTheme.ndTextColor = System.Drawing.Color.White;
            this.btnSetTheme.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnSetTheme.ndToolTip = "";
            this.btnSetTheme.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnSetTheme.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnSetTheme.Size = new System.Drawing.Size(95, 31);
            this.btnSetTheme.TabIndex = 86;
            this.btnSetTheme.TabStop = false;
            this.btnSetTheme.Click += new System.EventHandler(this.btnSetTheme_Click);
            // 
            // lblBrowse
            // 
            this.lblBrowse.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            this.lblBrowse.BackColor = System.Drawing.Color.Transparent;
            this.lblBrowse.Font = new System.Drawing.Font("宋体", 10.5F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.lblBrowse.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(36)))), ((int)(((byte)(65)))), ((int)(((byte)(86)))));
            this.lblBrowse.Location = new System.Drawing.Point(36, 114);
            this.lblBrowse.Name = "lblBrowse";
            this.lblBrowse.Size = new System.Drawing.Size(253, 17);
            this.lblBrowse.TabIndex = 2;
            this.lblBrowse.Text = "#效果预览";
            this.lblBrowse.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // mobileShow
            // 
            this.mobileShow.BackColor = System.Drawing.Color.Transparent;
            this.mobileShow.ImageShow = null;
            this.mobileShow.Location = new System.Drawing.Point(24, 151);
            this.mobileShow.Name = "mobileShow";
            this.mobileShow.Size = new System.Drawing.Size(282, 404);
            this.mobileShow.TabIndex = 1;
            // 
            // btn_exit
            // 
            this.btn_exit.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btn_exit.BackColor = System.Drawing.Color.Transparent;
            this.btn_exit.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btn_exit.Location = new System.Drawing.Point(830, 656);
            this.btn_exit.Name = "btn_exit";
            this.btn_exit.ndAutoSize = false;
            this.btn_exit.ndIconHoldPlace = true;
            this.btn_exit.ndIconImage = null;
            this.btn_exit.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btn_exit.ndIconMore = false;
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
            // pnlRight
            // 
            this.pnlRight.BackColor = System.Drawing.Color.White;
            this.pnlRight.Controls.Add(this.pnlBrowser);
            this.pnlRight.Controls.Add(this.pnliPhonePaper);
            this.pnlRight.Location = new System.Drawing.Point(323, 96);
            this.pnlRight.Name = "pnlRight";
            this.pnlRight.ndBackgroundImage = null;
            this.pnlRight.ndSplit = "0,0,0,0";
            this.pnlRight.Size = new System.Drawing.Size(581, 544);
            this.pnlRight.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.Stretch;
            this.pnlRight.TabIndex = 7;
            // 
            // pnlBrowser
            // 
            this.pnlBrowser.Controls.Add(this.webBrowser);
            this.pnlBrowser.Controls.Add(this.pnlProgress);
            this.pnlBrowser.Location = new System.Drawing.Point(24, 355);
            this.pnlBrowser.Name = "pnlBrowser";
            this.pnlBrowser.ndBackgroundImage = null;
            this.pnlBrowser.ndSplit = "0,0,0,0";
            this.pnlBrowser.Size = new System.Drawing.Size(486, 166);
            this.pnlBrowser.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.Stretch;
            this.pnlBrowser.TabIndex = 101;
            // 
            // pnlProgress
            // 
            this.pnlProgress.BackColor = System.Drawing.Color.White;
            this.pnlProgress.Controls.Add(this.prgSingle);
            this.pnlProgress.Controls.Add(this.lbl_info);
            this.pnlProgress.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlProgress.Location = new System.Drawing.Point(0, 143);
            this.pnlProgress.Margin = new System.Windows.Forms.Padding(0);
            this.pnlProgress.Name = "pnlProgress";
            this.pnlProgress.ndBackgroundImage = null;
            this.pnlProgress.ndSplit = "0,0,0,0";
            this.pnlProgress.Size = new System.Drawing.Size(486, 23);
            this.pnlProgress.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.Stretch;
            this.pnlProgress.TabIndex = 2;
            // 
            // prgSingle
            // 
            this.prgSingle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.prgSingle.BackColor = System.Drawing.Color.Transparent;
            this.prgSingle.Location = new System.Drawing.Point(344, 4);
            this.prgSingle.Maximum = 100L;
            this.prgSingle.Minimum = 0L;
            this.prgSingle.Name = "prgSingle";
            this.prgSingle.Size = new System.Drawing.Size(137, 16);
            this.prgSingle.StateText = "";
            this.prgSingle.StateTextTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.prgSingle.TabIndex = 15;
            this.prgSingle.Text = "NdProgressBar1";
            this.prgSingle.Value = 0L;
            // 
            // lbl_info
            // 
            this.lbl_info.AutoSize = true;
            this.lbl_info.BackColor = System.Drawing.Color.Transparent;
            this.lbl_info.Location = new System.Drawing.Point(5, 5);
            this.lbl_info.Name = "lbl_info";
            this.lbl_info.Size = new System.Drawing.Size(83, 12);
            this.lbl_info.TabIndex = 16;
            this.lbl_info.Text = "#正在连接网络";
            // 
            // btnDownload
            // 
            this.btnDownload.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnDownload.BackColor = System.Drawing.Color.Transparent;
            this.btnDownload.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnDownload.Location = new System.Drawing.Point(751, 656);
            this.btnDownload.Name = "btnDownload";
            this.btnDownload.ndAutoSize = false;
            this.btnDownload.ndIconHoldPlace = true;
            this.btnDownload.ndIconImage = null;
            this.btnDownload.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnDownload.ndIconMore = false;
            this.btnDownload.ndShowToolTipOnButton = false;
            this.btnDownload.ndSplit = "3,3,3,3";
            this.btnDownload.ndText = "#导出";
            this.btnDownload.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnDownload.ndTextColor = System.Drawing.Color.White;
            this.btnDownload.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnDownload.ndToolTip = "";
            this.btnDownload.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnDownload.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnDownload.Size = new System.Drawing.Size(73, 26);
            this.btnDownload.TabIndex = 100;
            this.btnDownload.TabStop = false;
            this.btnDownload.Click += new System.EventHandler(this.btnDownload_Click);
            // 
            // tabMobilePaper
            // 
            this.tabMobilePaper.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.tabMobilePaper.Checked = false;
            this.tabMobilePaper.Cursor = System.Windows.Forms.Cursors.Hand;
            this.tabMobilePaper.ForeColor = System.Drawing.Color.White;
            this.tabMobilePaper.Location = new System.Drawing.Point(452, 44);
            this.tabMobilePaper.Name = "tabMobilePaper";
            this.tabMobilePaper.OnCheckTitleColor = System.Drawing.Color.White;
            this.tabMobilePaper.OnUnCheckTitleColor = System.Drawing.Color.White;
            this.tabMobilePaper.Size = new System.Drawing.Size(133, 49);
            this.tabMobilePaper.SkinBackImage = null;
            this.tabMobilePaper.SkinCheckedImage = ((System.Drawing.Image)(resources.GetObject("tabMobilePaper.SkinCheckedImage")));
            this.tabMobilePaper.SkinMouseDownImage = ((System.Drawing.Image)(resources.GetObject("tabMobilePaper.SkinMouseDownImage")));
            this.tabMobilePaper.SkinMouseHoverImage = ((System.Drawing.Image)(resources.GetObject("tabMobilePaper.SkinMouseHoverImage")));
            this.tabMobilePaper.TabIndex = 102;
            this.tabMobilePaper.Tag = "plSoftwareApp";
            this.tabMobilePaper.TitleText = "#手机上的主题";
            this.tabMobilePaper.TitleTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.tabMobilePaper.CheckedChanged += new System.EventHandler(this.tabMobilePaper_CheckedChanged);
            // 
            // tabNetWork
            // 
            this.tabNetWork.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.tabNetWork.Checked = true;
            this.tabNetWork.Cursor = System.Windows.Forms.Cursors.Hand;
            this.tabNetWork.ForeColor = System.Drawing.Color.White;
            this.tabNetWork.Location = new System.Drawing.Point(315, 44);
            this.tabNetWork.Name = "tabNetWork";
            this.tabNetWork.OnCheckTitleColor = System.Drawing.Color.White;
            this.tabNetWork.OnUnCheckTitleColor = System.Drawing.Color.White;
            this.tabNetWork.Size = new System.Drawing.Size(133, 49);
            this.tabNetWork.SkinBackImage = null;
            this.tabNetWork.SkinCheckedImage = ((System.Drawing.Image)(resources.GetObject("tabNetWork.SkinCheckedImage")));
            this.tabNetWork.SkinMouseDownImage = ((System.Drawing.Image)(resources.GetObject("tabNetWork.SkinMouseDownImage")));
            this.tabNetWork.SkinMouseHoverImage = ((System.Drawing.Image)(resources.GetObject("tabNetWork.SkinMouseHoverImage")));
            this.tabNetWork.TabIndex = 101;
            this.tabNetWork.Tag = "plSoftwareApp";
            this.tabNetWork.TitleText = "#网络上的主题";
            this.tabNetWork.TitleTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.tabNetWork.CheckedChanged += new System.EventHandler(this.tabNetWork_CheckedChanged);
            // 
            // pnlToolbar
            // 
            this.pnlToolbar.BackColor = System.Drawing.Color.Transparent;
            this.pnlToolbar.Controls.Add(this.btnCancelTheme);
            this.pnlToolbar.Controls.Add(this.btnSetTheme);
            this.pnlToolbar.Location = new System.Drawing.Point(26, 563);
            this.pnlToolbar.Margin = new System.Windows.Forms.Padding(1, 0, 0, 1);
            this.pnlToolbar.Name = "pnlToolbar";
            this.pnlToolbar.ndBackgroundImage = null;
            this.pnlToolbar.ndSplit = "1,5,1,1";
            this.pnlToolbar.Size = new System.Drawing.Size(260, 59);
            this.pnlToolbar.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.Stretch;
            this.pnlToolbar.TabIndex = 103;
            // 
            // ThemeForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.ClientSize = new System.Drawing.Size(919, 692);
            this.Controls.Add(this.pnlRight);
            this.Controls.Add(this.pnlToolbar);
            this.Controls.Add(this.lblBrowse);
            this.Controls.Add(this.tabMobilePaper);
            this.Controls.Add(this.tabNetWork);
            this.Controls.Add(this.btnDownload);
            this.Controls.Add(this.btn_exit);
            this.Controls.Add(this.mobileShow);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(160, 115);
            this.Name = "ThemeForm";
            this.ndGuiPositionData = "185,70,39,73";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "#主题管理";
            this.Resize += new System.EventHandler(this.ThemeForm_Resize);
            this.Controls.SetChildIndex(this.mobileShow, 0);
            this.Controls.SetChildIndex(this.btn_exit, 0);
            this.Controls.SetChildIndex(this.btn_close, 0);
            this.Controls.SetChildIndex(this.btn_minimize, 0);
            this.Controls.SetChildIndex(this.btnDownload, 0);
            this.Controls.SetChildIndex(this.btn_maximize, 0);
            this.Controls.SetChildIndex(this.tabNetWork, 0);
            this.Controls.SetChildIndex(this.tabMobilePaper, 0);
            this.Controls.SetChildIndex(this.lblBrowse, 0);
            this.Controls.SetChildIndex(this.pnlToolbar, 0);
            this.Controls.SetChildIndex(this.pnlRight, 0);
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).EndInit();
            this.pnliPhonePaper.ResumeLayout(false);
            this.ndPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectAll)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSelectNone)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnReSelect)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnRename)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnDelete)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnAdd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSetThemeS60)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnCancelTheme)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnSetTheme)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_exit)).EndInit();
            this.pnlRight.ResumeLayout(false);
            this.pnlBrowser.ResumeLayout(false);
            this.pnlProgress.ResumeLayout(false);
            this.pnlProgress.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.btnDownload)).EndInit();
            this.pnlToolbar.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private PriviZo.Windows.Controls.ndButton btn_exit;
        internal PriviZo.Windows.Controls.ndButton btnSetTheme;
        private System.Windows.Forms.WebBrowser webBrowser;
        private PriviZo.Windows.Controls.ndPanel pnliPhonePaper;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        internal PriviZo.Windows.Controls.ndPanel ndPanel1;
        internal PriviZo.Windows.Controls.ndButton btnSelectAll;
        internal PriviZo.Windows.Controls.ndButton btnSelectNone;
        internal PriviZo.Windows.Controls.ndButton btnReSelect;
        internal PriviZo.Windows.Controls.ndButton btnRename;
        internal PriviZo.Windows.Controls.ndButton btnDelete;
        internal PriviZo.Windows.Controls.ndButton btnAdd;
        private PriviZo.Windows.Controls.ndButton btnDownload;
        private SolvaVel.UILibrary.Controls.ndMobileShow mobileShow;
        internal PriviZo.Windows.Controls.ndButton btnSetThemeS60;
        internal PriviZo.Windows.Controls.ndButton btnCancelTheme;
        private PriviZo.Windows.Controls.ndPanel pnlBrowser;
        internal PriviZo.Windows.Controls.ndPanel pnlProgress;
        internal PriviZo.Windows.Controls.ndProgressBar prgSingle;
        internal System.Windows.Forms.Label lbl_info;
        private System.Windows.Forms.Label lblBrowse;
        private PriviZo.Windows.Controls.ndPanel pnlRight;
        private SolvaVel.UILibrary.CustomControl.NDTabImageButton tabMobilePaper;
        private SolvaVel.UILibrary.CustomControl.NDTabImageButton tabNetWork;
        internal PriviZo.Windows.Controls.ndPanel pnlToolbar;
    }
}
