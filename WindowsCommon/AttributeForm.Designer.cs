namespace WindowsCommon
{
    partial class AttributeForm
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AttributeForm));
            this.tabControl = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.checkBoxHide = new System.Windows.Forms.CheckBox();
            this.checkBoxReadOnly = new System.Windows.Forms.CheckBox();
            this.labelAccessTime = new System.Windows.Forms.Label();
            this.labelWriteTime = new System.Windows.Forms.Label();
            this.labelInclude = new System.Windows.Forms.Label();
            this.labelSize = new System.Windows.Forms.Label();
            this.labelBewrite = new System.Windows.Forms.Label();
            this.labelTitleAttribute = new System.Windows.Forms.Label();
            this.labelTitleAccessTime = new System.Windows.Forms.Label();
            this.labelTitleInclude = new System.Windows.Forms.Label();
            this.labelTitleWriteTime = new System.Windows.Forms.Label();
            this.labelTitleSize = new System.Windows.Forms.Label();
            this.labelTitleBewrite = new System.Windows.Forms.Label();
            this.labelCreateTime = new System.Windows.Forms.Label();
            this.labelLocation = new System.Windows.Forms.Label();
            this.labelType = new System.Windows.Forms.Label();
            this.labelTitleCreateTime = new System.Windows.Forms.Label();
            this.labelTitleLocation = new System.Windows.Forms.Label();
            this.labelTitleType = new System.Windows.Forms.Label();
            this.straightLine4 = new WindowsCommon.StraightLine();
            this.straightLine3 = new WindowsCommon.StraightLine();
            this.straightLine2 = new WindowsCommon.StraightLine();
            this.straightLine1 = new WindowsCommon.StraightLine();
            this.textBoxName = new System.Windows.Forms.TextBox();
            this.pictureBoxIcon = new System.Windows.Forms.PictureBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.images = new System.Windows.Forms.ImageList(this.components);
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
            this.tabControl.Size = new System.Drawing.Size(310, 345);
            this.tabControl.TabIndex = 0;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.checkBoxHide);
            this.tabPage1.Controls.Add(this.checkBoxReadOnly);
            this.tabPage1.Controls.Add(this.labelAccessTime);
            this.tabPage1.Controls.Add(this.labelWriteTime);
            this.tabPage1.Controls.Add(this.labelInclude);
            this.tabPage1.Controls.Add(this.labelSize);
            this.tabPage1.Controls.Add(this.labelBewrite);
            this.tabPage1.Controls.Add(this.labelTitleAttribute);
            this.tabPage1.Controls.Add(this.labelTitleAccessTime);
            this.tabPage1.Controls.Add(this.labelTitleInclude);
            this.tabPage1.Controls.Add(this.labelTitleWriteTime);
            this.tabPage1.Controls.Add(this.labelTitleSize);
            this.tabPage1.Controls.Add(this.labelTitleBewrite);
            this.tabPage1.Controls.Add(this.labelCreateTime);
            this.tabPage1.Controls.Add(this.labelLocation);
            this.tabPage1.Controls.Add(this.labelType);
            this.tabPage1.Controls.Add(this.labelTitleCreateTime);
            this.tabPage1.Controls.Add(this.labelTitleLocation);
            this.tabPage1.Controls.Add(this.labelTitleType);
            this.tabPage1.Controls.Add(this.straightLine4);
            this.tabPage1.Controls.Add(this.straightLine3);
            this.tabPage1.Controls.Add(this.straightLine2);
            this.tabPage1.Controls.Add(this.straightLine1);
            this.tabPage1.Controls.Add(this.textBoxName);
            this.tabPage1.Controls.Add(this.pictureBoxIcon);
            this.tabPage1.Location = new System.Drawing.Point(4, 21);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(302, 320);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "#常规";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // checkBoxHide
            // 
            this.checkBoxHide.AutoSize = true;
            this.checkBoxHide.Enabled = false;
            this.checkBoxHide.Location = new System.Drawing.Point(176, 278);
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
            this.checkBoxReadOnly.Location = new System.Drawing.Point(89, 278);
            this.checkBoxReadOnly.Name = "checkBoxReadOnly";
            this.checkBoxReadOnly.Size = new System.Drawing.Size(54, 16);
            this.checkBoxReadOnly.TabIndex = 16;
            this.checkBoxReadOnly.Text = "#只读";
            this.checkBoxReadOnly.UseVisualStyleBackColor = true;
            // 
            // labelAccessTime
            // 
            this.labelAccessTime.AutoSize = true;
            this.labelAccessTime.Location = new System.Drawing.Point(87, 250);
            this.labelAccessTime.Name = "labelAccessTime";
            this.labelAccessTime.Size = new System.Drawing.Size(143, 12);
            this.labelAccessTime.TabIndex = 15;
            this.labelAccessTime.Text = "2009年3月26日，18:37:51";
            // 
            // labelWriteTime
            // 
            this.labelWriteTime.AutoSize = true;
            this.labelWriteTime.Location = new System.Drawing.Point(87, 225);
            this.labelWriteTime.Name = "labelWriteTime";
            this.labelWriteTime.Size = new System.Drawing.Size(143, 12);
            this.labelWriteTime.TabIndex = 15;
            this.labelWriteTime.Text = "2009年3月26日，18:37:51";
            // 
            // labelInclude
            // 
            this.labelInclude.AutoSize = true;
            this.labelInclude.Location = new System.Drawing.Point(87, 168);
            this.labelInclude.Name = "labelInclude";
            this.labelInclude.Size = new System.Drawing.Size(143, 12);
            this.labelInclude.TabIndex = 15;
            this.labelInclude.Text = "1024 个文件，13个文件夹";
            // 
            // labelSize
            // 
            this.labelSize.AutoSize = true;
            this.labelSize.Location = new System.Drawing.Point(87, 143);
            this.labelSize.Name = "labelSize";
            this.labelSize.Size = new System.Drawing.Size(149, 12);
            this.labelSize.TabIndex = 15;
            this.labelSize.Text = "2.42 MB (2,539,520 字节)";
            // 
            // labelBewrite
            // 
            this.labelBewrite.AutoSize = true;
            this.labelBewrite.Location = new System.Drawing.Point(87, 86);
            this.labelBewrite.Name = "labelBewrite";
            this.labelBewrite.Size = new System.Drawing.Size(89, 12);
            this.labelBewrite.TabIndex = 15;
            this.labelBewrite.Text = "Panda PC Suite";
            // 
            // labelTitleAttribute
            // 
            this.labelTitleAttribute.AutoSize = true;
            this.labelTitleAttribute.Location = new System.Drawing.Point(6, 282);
            this.labelTitleAttribute.Name = "labelTitleAttribute";
            this.labelTitleAttribute.Size = new System.Drawing.Size(41, 12);
            this.labelTitleAttribute.TabIndex = 15;
            this.labelTitleAttribute.Text = "#属性:";
            // 
            // labelTitleAccessTime
            // 
            this.labelTitleAccessTime.AutoSize = true;
            this.labelTitleAccessTime.Location = new System.Drawing.Point(6, 250);
            this.labelTitleAccessTime.Name = "labelTitleAccessTime";
            this.labelTitleAccessTime.Size = new System.Drawing.Size(65, 12);
            this.labelTitleAccessTime.TabIndex = 15;
            this.labelTitleAccessTime.Text = "#访问时间:";
            // 
            // labelTitleInclude
            // 
            this.labelTitleInclude.AutoSize = true;
            this.labelTitleInclude.Location = new System.Drawing.Point(6, 168);
            this.labelTitleInclude.Name = "labelTitleInclude";
            this.labelTitleInclude.Size = new System.Drawing.Size(41, 12);
            this.labelTitleInclude.TabIndex = 15;
            this.labelTitleInclude.Text = "#包含:";
            // 
            // labelTitleWriteTime
            // 
            this.labelTitleWriteTime.AutoSize = true;
            this.labelTitleWriteTime.Location = new System.Drawing.Point(6, 225);
            this.labelTitleWriteTime.Name = "labelTitleWriteTime";
            this.labelTitleWriteTime.Size = new System.Drawing.Size(65, 12);
            this.labelTitleWriteTime.TabIndex = 15;
            this.labelTitleWriteTime.Text = "#修改时间:";
            // 
            // labelTitleSize
            // 
            this.labelTitleSize.AutoSize = true;
            this.labelTitleSize.Location = new System.Drawing.Point(6, 143);
            this.labelTitleSize.Name = "labelTitleSize";
            this.labelTitleSize.Size = new System.Drawing.Size(41, 12);
            this.labelTitleSize.TabIndex = 15;
            this.labelTitleSize.Text = "#大小:";
            // 
            // labelTitleBewrite
            // 
            this.labelTitleBewrite.AutoSize = true;
            this.labelTitleBewrite.Location = new System.Drawing.Point(6, 86);
            this.labelTitleBewrite.Name = "labelTitleBewrite";
            this.labelTitleBewrite.Size = new System.Drawing.Size(41, 12);
            this.labelTitleBewrite.TabIndex = 15;
            this.labelTitleBewrite.Text = "#描述:";
            // 
            // labelCreateTime
            // 
            this.labelCreateTime.AutoSize = true;
            this.labelCreateTime.Location = new System.Drawing.Point(87, 200);
            this.labelCreateTime.Name = "labelCreateTime";
            this.labelCreateTime.Size = new System.Drawing.Size(143, 12);
            this.labelCreateTime.TabIndex = 15;
            this.labelCreateTime.Text = "2009年3月26日，18:37:51";
            // 
            // labelLocation
            // 
            this.labelLocation.AutoSize = true;
            this.labelLocation.Location = new System.Drawing.Point(87, 118);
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
            // labelTitleCreateTime
            // 
            this.labelTitleCreateTime.AutoSize = true;
            this.labelTitleCreateTime.Location = new System.Drawing.Point(6, 200);
            this.labelTitleCreateTime.Name = "labelTitleCreateTime";
            this.labelTitleCreateTime.Size = new System.Drawing.Size(65, 12);
            this.labelTitleCreateTime.TabIndex = 15;
            this.labelTitleCreateTime.Text = "#创建时间:";
            // 
            // labelTitleLocation
            // 
            this.labelTitleLocation.AutoSize = true;
            this.labelTitleLocation.Location = new System.Drawing.Point(6, 118);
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
            this.labelTitleType.Size = new System.Drawing.Size(65, 12);
            this.labelTitleType.TabIndex = 15;
            this.labelTitleType.Text = "#文件类型:";
            // 
            // straightLine4
            // 
            this.straightLine4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.straightLine4.BackColor = System.Drawing.Color.Transparent;
            this.straightLine4.ForeColor = System.Drawing.Color.DarkGray;
            this.straightLine4.LineStyle = WindowsCommon.StraightLine.StraightLineStyle.Horizontal;
            this.straightLine4.LineWidth = 1;
            this.straightLine4.Location = new System.Drawing.Point(6, 265);
            this.straightLine4.Name = "straightLine4";
            this.straightLine4.Size = new System.Drawing.Size(290, 14);
            this.straightLine4.TabIndex = 14;
            this.straightLine4.Text = "straightLine1";
            // 
            // straightLine3
            // 
            this.straightLine3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.straightLine3.BackColor = System.Drawing.Color.Transparent;
            this.straightLine3.ForeColor = System.Drawing.Color.DarkGray;
            this.straightLine3.LineStyle = WindowsCommon.StraightLine.StraightLineStyle.Horizontal;
            this.straightLine3.LineWidth = 1;
            this.straightLine3.Location = new System.Drawing.Point(6, 183);
            this.straightLine3.Name = "straightLine3";
            this.straightLine3.Size = new System.Drawing.Size(290, 14);
            this.straightLine3.TabIndex = 14;
            this.straightLine3.Text = "straightLine1";
            // 
            // straightLine2
            // 
            this.straightLine2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.straightLine2.BackColor = System.Drawing.Color.Transparent;
            this.straightLine2.ForeColor = System.Drawing.Color.DarkGray;
            this.straightLine2.LineStyle = WindowsCommon.StraightLine.StraightLineStyle.Horizontal;
            this.straightLine2.LineWidth = 1;
            this.straightLine2.Location = new System.Drawing.Point(6, 101);
            this.straightLine2.Name = "straightLine2";
            this.straightLine2.Size = new System.Drawing.Size(290, 14);
            this.straightLine2.TabIndex = 14;
            this.straightLine2.Text = "straightLine1";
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
            // textBoxName
            // 
            this.textBoxName.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.textBoxName.Location = new System.Drawing.Point(89, 17);
            this.textBoxName.Name = "textBoxName";
            this.textBoxName.Size = new System.Drawing.Size(207, 21);
            this.textBoxName.TabIndex = 1;
            this.textBoxName.Text = "Panda PC Suite.exe";
            // 
            // pictureBoxIcon
            // 
            this.pictureBoxIcon.Location = new System.Drawing.Point(6, 12);
            this.pictureBoxIcon.Name = "pictureBoxIcon";
            this.pictureBoxIcon.Size = new System.Drawing.Size(32, 32);
            this.pictureBoxIcon.TabIndex = 0;
            this.pictureBoxIcon.TabStop = false;
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(166, 363);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "#确定";
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(247, 363);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "#取消";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // images
            // 
            this.images.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("images.ImageStream")));
            this.images.TransparentColor = System.Drawing.Color.Transparent;
            this.images.Images.SetKeyName(0, "system.Folder");
            // 
            // AttributeForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(334, 394);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.tabControl);
            this.Name = "AttributeForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Panda PC Suite.exe 属性";
            this.tabControl.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TabControl tabControl;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TextBox textBoxName;
        private System.Windows.Forms.PictureBox pictureBoxIcon;
        private WindowsCommon.StraightLine straightLine1;
        private System.Windows.Forms.Label labelSize;
        private System.Windows.Forms.Label labelBewrite;
        private System.Windows.Forms.Label labelTitleSize;
        private System.Windows.Forms.Label labelTitleBewrite;
        private System.Windows.Forms.Label labelLocation;
        private System.Windows.Forms.Label labelType;
        private System.Windows.Forms.Label labelTitleLocation;
        private System.Windows.Forms.Label labelTitleType;
        private WindowsCommon.StraightLine straightLine2;
        private System.Windows.Forms.CheckBox checkBoxHide;
        private System.Windows.Forms.CheckBox checkBoxReadOnly;
        private System.Windows.Forms.Label labelAccessTime;
        private System.Windows.Forms.Label labelWriteTime;
        private System.Windows.Forms.Label labelTitleAttribute;
        private System.Windows.Forms.Label labelTitleAccessTime;
        private System.Windows.Forms.Label labelTitleWriteTime;
        private System.Windows.Forms.Label labelCreateTime;
        private System.Windows.Forms.Label labelTitleCreateTime;
        private WindowsCommon.StraightLine straightLine4;
        private WindowsCommon.StraightLine straightLine3;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Label labelInclude;
        private System.Windows.Forms.Label labelTitleInclude;
        internal System.Windows.Forms.ImageList images;
    }
}
