namespace WindowsCommon
{
    partial class InstallForm
    {
        private System.ComponentModel.IContainer components;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(InstallForm));
            this.ProgressPanel = new System.Windows.Forms.Panel();
            this.LabelMessage = new System.Windows.Forms.Label();
            this.btnSucceed = new System.Windows.Forms.Button();
            this.ProgressBar = new System.Windows.Forms.ProgressBar();
            this.SelectPanel = new System.Windows.Forms.Panel();
            this.btnSelectCancel = new System.Windows.Forms.Button();
            this.btnInstall = new System.Windows.Forms.Button();
            this.LabelSelectMessage = new System.Windows.Forms.Label();
            this.RadioButton1 = new System.Windows.Forms.RadioButton();
            this.RadioButton2 = new System.Windows.Forms.RadioButton();
            this.RadioButton3 = new System.Windows.Forms.RadioButton();
            this.RadioButton4 = new System.Windows.Forms.RadioButton();
            this.RadioButton5 = new System.Windows.Forms.RadioButton();
            this.LabelSize = new System.Windows.Forms.Label();
            this.DeletePanel = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.PictureBox1 = new System.Windows.Forms.PictureBox();
            this.LabelDeleteMessage = new System.Windows.Forms.Label();
            this.Label1 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).BeginInit();
            this.ProgressPanel.SuspendLayout();
            this.SelectPanel.SuspendLayout();
            this.DeletePanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // btn_close
            // 
            this.btn_close.Image = ((System.Drawing.Image)(resources.GetObject("btn_close.Image")));
            this.btn_close.Location = new System.Drawing.Point(463, 0);
            this.btn_close.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseDownImage")));
            this.btn_close.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseHoverImage")));
            this.btn_close.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseLeaveImage")));
            this.btn_close.Size = new System.Drawing.Size(39, 21);
            // 
            // btn_maximize
            // 
            this.btn_maximize.Image = ((System.Drawing.Image)(resources.GetObject("btn_maximize.Image")));
            this.btn_maximize.Location = new System.Drawing.Point(434, 0);
            this.btn_maximize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseDownImage")));
            this.btn_maximize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseHoverImage")));
            this.btn_maximize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseLeaveImage")));
            this.btn_maximize.Size = new System.Drawing.Size(29, 21);
            // 
            // btn_minimize
            // 
            this.btn_minimize.Image = ((System.Drawing.Image)(resources.GetObject("btn_minimize.Image")));
            this.btn_minimize.Location = new System.Drawing.Point(403, 0);
            this.btn_minimize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseDownImage")));
            this.btn_minimize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseHoverImage")));
            this.btn_minimize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseLeaveImage")));
            this.btn_minimize.Size = new System.Drawing.Size(31, 21);
            // 
            // ProgressPanel
            // 
            this.ProgressPanel.BackColor = System.Drawing.Color.White;
            this.ProgressPanel.Controls.Add(this.LabelMessage);
            this.ProgressPanel.Controls.Add(this.btnSucceed);
            this.ProgressPanel.Controls.Add(this.ProgressBar);
            this.ProgressPanel.Location = new System.Drawing.Point(16, 54);
            this.ProgressPanel.Name = "ProgressPanel";
            this.ProgressPanel.Size = new System.Drawing.Size(482, 174);
            this.ProgressPanel.TabIndex = 49;
            // 
            // LabelMessage
            // 
            this.LabelMessage.Location = new System.Drawing.Point(53, 19);
            this.LabelMessage.Name = "LabelMessage";
            this.LabelMessage.Size = new System.Drawing.Size(373, 72);
            this.LabelMessage.TabIndex = 44;
            this.LabelMessage.Text = "正在安装 ...";
            this.LabelMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // btnSucceed
            // 
            this.btnSucceed.Location = new System.Drawing.Point(392, 139);
            this.btnSucceed.Name = "btnSucceed";
            this.btnSucceed.Size = new System.Drawing.Size(75, 23);
            this.btnSucceed.TabIndex = 106;
            this.btnSucceed.Text = "#完成";
            this.btnSucceed.UseVisualStyleBackColor = true;
            this.btnSucceed.Visible = false;
            this.btnSucceed.VisibleChanged += new System.EventHandler(this.btnSucceed_VisibleChanged);
            this.btnSucceed.Click += new System.EventHandler(this.btnSucceed_Click);
            // 
            // ProgressBar
            // 
            this.ProgressBar.Location = new System.Drawing.Point(55, 94);
            this.ProgressBar.Name = "ProgressBar";
            this.ProgressBar.Size = new System.Drawing.Size(371, 20);
            this.ProgressBar.TabIndex = 43;
            // 
            // SelectPanel
            // 
            this.SelectPanel.BackColor = System.Drawing.Color.White;
            this.SelectPanel.Controls.Add(this.btnSelectCancel);
            this.SelectPanel.Controls.Add(this.btnInstall);
            this.SelectPanel.Controls.Add(this.LabelSelectMessage);
            this.SelectPanel.Controls.Add(this.RadioButton1);
            this.SelectPanel.Controls.Add(this.RadioButton2);
            this.SelectPanel.Controls.Add(this.RadioButton3);
            this.SelectPanel.Controls.Add(this.RadioButton4);
            this.SelectPanel.Controls.Add(this.RadioButton5);
            this.SelectPanel.Controls.Add(this.LabelSize);
            this.SelectPanel.Location = new System.Drawing.Point(16, 54);
            this.SelectPanel.Name = "SelectPanel";
            this.SelectPanel.Size = new System.Drawing.Size(482, 174);
            this.SelectPanel.TabIndex = 50;
            this.SelectPanel.Visible = false;
            // 
            // btnSelectCancel
            // 
            this.btnSelectCancel.Location = new System.Drawing.Point(391, 139);
            this.btnSelectCancel.Name = "btnSelectCancel";
            this.btnSelectCancel.Size = new System.Drawing.Size(75, 23);
            this.btnSelectCancel.TabIndex = 48;
            this.btnSelectCancel.Text = "#取消";
            this.btnSelectCancel.UseVisualStyleBackColor = true;
            this.btnSelectCancel.Click += new System.EventHandler(this.btnSelectCancel_Click);
            // 
            // btnInstall
            // 
            this.btnInstall.Location = new System.Drawing.Point(310, 139);
            this.btnInstall.Name = "btnInstall";
            this.btnInstall.Size = new System.Drawing.Size(75, 23);
            this.btnInstall.TabIndex = 48;
            this.btnInstall.Text = "#安装";
            this.btnInstall.UseVisualStyleBackColor = true;
            this.btnInstall.Click += new System.EventHandler(this.btnInstall_Click);
            // 
            // LabelSelectMessage
            // 
            this.LabelSelectMessage.Location = new System.Drawing.Point(29, 19);
            this.LabelSelectMessage.Margin = new System.Windows.Forms.Padding(3);
            this.LabelSelectMessage.Name = "LabelSelectMessage";
            this.LabelSelectMessage.Size = new System.Drawing.Size(359, 30);
            this.LabelSelectMessage.TabIndex = 42;
            this.LabelSelectMessage.Text = "#请选择安装\"\"的位置";
            // 
            // RadioButton1
            // 
            this.RadioButton1.AutoSize = true;
            this.RadioButton1.Location = new System.Drawing.Point(45, 55);
            this.RadioButton1.Name = "RadioButton1";
            this.RadioButton1.Size = new System.Drawing.Size(95, 16);
            this.RadioButton1.TabIndex = 47;
            this.RadioButton1.TabStop = true;
            this.RadioButton1.Tag = "1";
            this.RadioButton1.Text = "RadioButton1";
            this.RadioButton1.UseVisualStyleBackColor = true;
            this.RadioButton1.Visible = false;
            this.RadioButton1.CheckedChanged += new System.EventHandler(this.RadioButton_CheckedChanged);
            // 
            // RadioButton2
            // 
            this.RadioButton2.AutoSize = true;
            this.RadioButton2.Location = new System.Drawing.Point(45, 77);
            this.RadioButton2.Name = "RadioButton2";
            this.RadioButton2.Size = new System.Drawing.Size(95, 16);
            this.RadioButton2.TabIndex = 46;
            this.RadioButton2.TabStop = true;
            this.RadioButton2.Tag = "2";
            this.RadioButton2.Text = "RadioButton2";
            this.RadioButton2.UseVisualStyleBackColor = true;
            this.RadioButton2.Visible = false;
            this.RadioButton2.CheckedChanged += new System.EventHandler(this.RadioButton_CheckedChanged);
            // 
            // RadioButton3
            // 
            this.RadioButton3.AutoSize = true;
            this.RadioButton3.Location = new System.Drawing.Point(45, 99);
            this.RadioButton3.Name = "RadioButton3";
            this.RadioButton3.Size = new System.Drawing.Size(95, 16);
            this.RadioButton3.TabIndex = 44;
            this.RadioButton3.TabStop = true;
            this.RadioButton3.Tag = "3";
            this.RadioButton3.Text = "RadioButton3";
            this.RadioButton3.UseVisualStyleBackColor = true;
            this.RadioButton3.Visible = false;
            this.RadioButton3.CheckedChanged += new System.EventHandler(this.RadioButton_CheckedChanged);
            // 
            // RadioButton4
            // 
            this.RadioButton4.AutoSize = true;
            this.RadioButton4.Location = new System.Drawing.Point(177, 55);
            this.RadioButton4.Name = "RadioButton4";
            this.RadioButton4.Size = new System.Drawing.Size(95, 16);
            this.RadioButton4.TabIndex = 45;
            this.RadioButton4.TabStop = true;
            this.RadioButton4.Tag = "4";
            this.RadioButton4.Text = "RadioButton4";
            this.RadioButton4.UseVisualStyleBackColor = true;
            this.RadioButton4.Visible = false;
            this.RadioButton4.CheckedChanged += new System.EventHandler(this.RadioButton_CheckedChanged);
            // 
            // RadioButton5
            // 
            this.RadioButton5.AutoSize = true;
            this.RadioButton5.Location = new System.Drawing.Point(177, 77);
            this.RadioButton5.Name = "RadioButton5";
            this.RadioButton5.Size = new System.Drawing.Size(95, 16);
            this.RadioButton5.TabIndex = 43;
            this.RadioButton5.TabStop = true;
            this.RadioButton5.Tag = "5";
            this.RadioButton5.Text = "RadioButton5";
            this.RadioButton5.UseVisualStyleBackColor = true;
            this.RadioButton5.Visible = false;
            this.RadioButton5.CheckedChanged += new System.EventHandler(this.RadioButton_CheckedChanged);
            // 
            // LabelSize
            // 
            this.LabelSize.Location = new System.Drawing.Point(29, 132);
            this.LabelSize.Margin = new System.Windows.Forms.Padding(3);
            this.LabelSize.Name = "LabelSize";
            this.LabelSize.Size = new System.Drawing.Size(227, 30);
            this.LabelSize.TabIndex = 41;
            // 
            // DeletePanel
            // 
            this.DeletePanel.BackColor = System.Drawing.Color.White;
            this.DeletePanel.Controls.Add(this.btnCancel);
            this.DeletePanel.Controls.Add(this.btnOK);
            this.DeletePanel.Controls.Add(this.PictureBox1);
            this.DeletePanel.Controls.Add(this.LabelDeleteMessage);
            this.DeletePanel.Location = new System.Drawing.Point(16, 54);
            this.DeletePanel.Name = "DeletePanel";
            this.DeletePanel.Size = new System.Drawing.Size(482, 174);
            this.DeletePanel.TabIndex = 51;
            this.DeletePanel.Visible = false;
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(392, 139);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 105;
            this.btnCancel.Text = "#取消";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(311, 139);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 105;
            this.btnOK.Text = "#确定";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // PictureBox1
            // 
            this.PictureBox1.Image = ((System.Drawing.Image)(resources.GetObject("PictureBox1.Image")));
            this.PictureBox1.Location = new System.Drawing.Point(13, 19);
            this.PictureBox1.Name = "PictureBox1";
            this.PictureBox1.Size = new System.Drawing.Size(128, 128);
            this.PictureBox1.TabIndex = 104;
            this.PictureBox1.TabStop = false;
            // 
            // LabelDeleteMessage
            // 
            this.LabelDeleteMessage.Location = new System.Drawing.Point(162, 30);
            this.LabelDeleteMessage.Name = "LabelDeleteMessage";
            this.LabelDeleteMessage.Size = new System.Drawing.Size(305, 63);
            this.LabelDeleteMessage.TabIndex = 0;
            this.LabelDeleteMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // Label1
            // 
            this.Label1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.Label1.AutoSize = true;
            this.Label1.BackColor = System.Drawing.Color.Transparent;
            this.Label1.Location = new System.Drawing.Point(18, 232);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(287, 12);
            this.Label1.TabIndex = 52;
            this.Label1.Text = "#如果安装过程中长时间没有响应，请检查手机屏幕。";
            // 
            // InstallForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(512, 299);
            this.Controls.Add(this.ProgressPanel);
            this.Controls.Add(this.DeletePanel);
            this.Controls.Add(this.SelectPanel);
            this.Controls.Add(this.Label1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "InstallForm";
            this.ndGuiBackground = ((System.Drawing.Image)(resources.GetObject("$this.ndGuiBackground")));
            this.ndGuiPositionData = "246,58,100,58";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "软件安装";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.InstallForm_FormClosing);
            this.Resize += new System.EventHandler(this.InstallForm_Resize);
            this.Controls.SetChildIndex(this.Label1, 0);
            this.Controls.SetChildIndex(this.btn_minimize, 0);
            this.Controls.SetChildIndex(this.btn_maximize, 0);
            this.Controls.SetChildIndex(this.btn_close, 0);
            this.Controls.SetChildIndex(this.SelectPanel, 0);
            this.Controls.SetChildIndex(this.DeletePanel, 0);
            this.Controls.SetChildIndex(this.ProgressPanel, 0);
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).EndInit();
            this.ProgressPanel.ResumeLayout(false);
            this.SelectPanel.ResumeLayout(false);
            this.SelectPanel.PerformLayout();
            this.DeletePanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.PictureBox1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        internal System.Windows.Forms.Panel ProgressPanel;
        internal System.Windows.Forms.Label LabelMessage;
        internal System.Windows.Forms.ProgressBar ProgressBar;
        internal System.Windows.Forms.Panel SelectPanel;
        internal System.Windows.Forms.Label LabelSelectMessage;
        internal System.Windows.Forms.RadioButton RadioButton1;
        internal System.Windows.Forms.RadioButton RadioButton2;
        internal System.Windows.Forms.RadioButton RadioButton3;
        internal System.Windows.Forms.RadioButton RadioButton4;
        internal System.Windows.Forms.RadioButton RadioButton5;
        internal System.Windows.Forms.Label LabelSize;
        internal System.Windows.Forms.Panel DeletePanel;
        internal System.Windows.Forms.PictureBox PictureBox1;
        internal System.Windows.Forms.Label LabelDeleteMessage;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnSucceed;
        private System.Windows.Forms.Button btnSelectCancel;
        private System.Windows.Forms.Button btnInstall;
        internal System.Windows.Forms.Label Label1;
    }
}
