namespace WindowsCommon.Files
{
    partial class NDZReaderForm
    {
        /// <summary>
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing">如果应释放托管资源，为 true；否则为 false。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows 窗体设计器生成的代码

        /// <summary>
        /// 设计器支持所需的方法 - 不要
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NDZReaderForm));
            this.cbo_Font = new System.Windows.Forms.ComboBox();
            this.cbo_FontSize = new System.Windows.Forms.ComboBox();
            this.pic_FontColor = new System.Windows.Forms.PictureBox();
            this.pic_BackColor = new System.Windows.Forms.PictureBox();
            this.btnClose = new PriviZo.Windows.Controls.ndButton();
            this.col_Dialog = new System.Windows.Forms.ColorDialog();
            this.straightLine1 = new WindowsCommon.StraightLine();
            this.txtReader = new WindowsCommon.RichTextBoxEx();
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pic_FontColor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pic_BackColor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnClose)).BeginInit();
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
            // cbo_Font
            // 
            this.cbo_Font.FormattingEnabled = true;
            this.cbo_Font.Location = new System.Drawing.Point(21, 48);
            this.cbo_Font.Name = "cbo_Font";
            this.cbo_Font.Size = new System.Drawing.Size(121, 20);
            this.cbo_Font.TabIndex = 39;
            this.cbo_Font.SelectedIndexChanged += new System.EventHandler(this.cbo_Font_SelectedIndexChanged);
            // 
            // cbo_FontSize
            // 
            this.cbo_FontSize.FormattingEnabled = true;
            this.cbo_FontSize.Location = new System.Drawing.Point(148, 48);
            this.cbo_FontSize.Name = "cbo_FontSize";
            this.cbo_FontSize.Size = new System.Drawing.Size(121, 20);
            this.cbo_FontSize.TabIndex = 40;
            this.cbo_FontSize.SelectedIndexChanged += new System.EventHandler(this.cbo_FontSize_SelectedIndexChanged);
            // 
            // pic_FontColor
            // 
            this.pic_FontColor.BackColor = System.Drawing.Color.White;
            this.pic_FontColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pic_FontColor.Location = new System.Drawing.Point(275, 48);
            this.pic_FontColor.Name = "pic_FontColor";
            this.pic_FontColor.Size = new System.Drawing.Size(20, 20);
            this.pic_FontColor.TabIndex = 42;
            this.pic_FontColor.TabStop = false;
            this.pic_FontColor.Click += new System.EventHandler(this.pic_FontColor_Click);
            // 
            // pic_BackColor
            // 
            this.pic_BackColor.BackColor = System.Drawing.Color.White;
            this.pic_BackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pic_BackColor.Location = new System.Drawing.Point(302, 48);
            this.pic_BackColor.Name = "pic_BackColor";
            this.pic_BackColor.Size = new System.Drawing.Size(20, 20);
            this.pic_BackColor.TabIndex = 43;
            this.pic_BackColor.TabStop = false;
            this.pic_BackColor.Click += new System.EventHandler(this.pic_BackColor_Click);
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.BackColor = System.Drawing.Color.Transparent;
            this.btnClose.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnClose.Location = new System.Drawing.Point(712, 566);
            this.btnClose.Name = "btnClose";
            this.btnClose.ndAutoSize = false;
            this.btnClose.ndIconHoldPlace = true;
            this.btnClose.ndIconImage = null;
            this.btnClose.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnClose.ndIconMore = false;
            this.btnClose.ndImageMouseDown = ((System.Drawing.Image)(resources.GetObject("btnClose.ndImageMouseDown")));
            this.btnClose.ndImageMouseHover = ((System.Drawing.Image)(resources.GetObject("btnClose.ndImageMouseHover")));
            this.btnClose.ndImageMouseLeave = ((System.Drawing.Image)(resources.GetObject("btnClose.ndImageMouseLeave")));
            this.btnClose.ndShowToolTipOnButton = false;
            this.btnClose.ndSplit = "3,3,3,3";
            this.btnClose.ndText = "#关闭";
            this.btnClose.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnClose.ndTextColor = System.Drawing.Color.White;
            this.btnClose.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnClose.ndToolTip = "";
            this.btnClose.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnClose.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnClose.Size = new System.Drawing.Size(73, 26);
            this.btnClose.TabIndex = 45;
            this.btnClose.TabStop = false;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // straightLine1
            // 
            this.straightLine1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.straightLine1.BackColor = System.Drawing.Color.White;
            this.straightLine1.LineStyle = WindowsCommon.StraightLine.StraightLineStyle.Horizontal;
            this.straightLine1.LineWidth = 1;
            this.straightLine1.Location = new System.Drawing.Point(12, 70);
            this.straightLine1.Name = "straightLine1";
            this.straightLine1.Size = new System.Drawing.Size(774, 10);
            this.straightLine1.TabIndex = 44;
            this.straightLine1.Text = "0";
            // 
            // txtReader
            // 
            this.txtReader.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtReader.BackColor = System.Drawing.Color.White;
            this.txtReader.Location = new System.Drawing.Point(13, 79);
            this.txtReader.Name = "txtReader";
            this.txtReader.Size = new System.Drawing.Size(775, 473);
            this.txtReader.TabIndex = 46;
            this.txtReader.Text = "";
            this.txtReader.LinkClicked += new System.Windows.Forms.LinkClickedEventHandler(this.txtReader_LinkClicked);
            // 
            // NDZReaderForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.ClientSize = new System.Drawing.Size(800, 600);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.straightLine1);
            this.Controls.Add(this.pic_BackColor);
            this.Controls.Add(this.txtReader);
            this.Controls.Add(this.cbo_Font);
            this.Controls.Add(this.cbo_FontSize);
            this.Controls.Add(this.pic_FontColor);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Name = "NDZReaderForm";
            this.ndGuiBackground = ((System.Drawing.Image)(resources.GetObject("$this.ndGuiBackground")));
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Controls.SetChildIndex(this.pic_FontColor, 0);
            this.Controls.SetChildIndex(this.cbo_FontSize, 0);
            this.Controls.SetChildIndex(this.cbo_Font, 0);
            this.Controls.SetChildIndex(this.txtReader, 0);
            this.Controls.SetChildIndex(this.pic_BackColor, 0);
            this.Controls.SetChildIndex(this.straightLine1, 0);
            this.Controls.SetChildIndex(this.btnClose, 0);
            this.Controls.SetChildIndex(this.btn_minimize, 0);
            this.Controls.SetChildIndex(this.btn_maximize, 0);
            this.Controls.SetChildIndex(this.btn_close, 0);
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pic_FontColor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pic_BackColor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnClose)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.ComboBox cbo_Font;
        private System.Windows.Forms.ComboBox cbo_FontSize;
        private System.Windows.Forms.PictureBox pic_FontColor;
        private System.Windows.Forms.PictureBox pic_BackColor;
        private StraightLine straightLine1;
        private PriviZo.Windows.Controls.ndButton btnClose;
        private System.Windows.Forms.ColorDialog col_Dialog;
        private RichTextBoxEx txtReader;
    }
}
