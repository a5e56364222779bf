/*
 * A WinForms user control that shows one theme as a thumbnail with a checkbox in the corner and an
 * editable caption underneath. Clicks on the caption move it through three states in changeState
 * (plain, selected, editing); leaving the text box commits a cleaned name and raises LabelEdited.
 * LoadImage reads a file and hands it to GetMinPic, which scales and center-crops it to fill the
 * picture box. IsOnFocus holds the shared highlight state that the click, hover and focus-loss
 * code all read. OnPaint draws an optional nine-slice background from imgBackImage.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using selmevio.ndWin32;
using PriviZo.SDK.Utility;

namespace selmevio.iPhone.PcSuite
{
    public class ndThemeItem : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Raised from txtLable_LostFocus with the themeName before the edit and the cleaned name
        /// after it, and only when the name actually changes.
        /// </summary>
        public delegate void LabelEditEventHandler(object sender, string oldName, string newName);
        public delegate void PictureClickEventHandler(object sender, EventArgs e);
        /// <summary>
        /// Re-raised from chkImage_CheckedChanged with this control as the sender, so
        /// double-clicking the picture fires it too.
        /// </summary>
        public delegate void CheckedChangedEventHandler(object sender, EventArgs e);

        public event LabelEditEventHandler LabelEdited;
        public event PictureClickEventHandler PictureClick;
        public event CheckedChangedEventHandler CheckedChanged;

        /// <summary>
        /// OnPaint reads Width1 and Width2 as the left and right borders, and Height1 and Height2
        /// as the top and bottom borders, of the nine-slice background.
        /// </summary>
        private ndGuiSplitStructure m_GuiPositionData = new ndGuiSplitStructure(20, 20, 20, 20);

        /// <summary>
        /// When null, OnPaint draws only the base background.
        /// </summary>
        protected Image imgBackImage;

        /// <summary>
        /// Applied to panel1 while the mouse is over the picture.
        /// </summary>
        private Color mouserEnterColor = Color.Green;
        /// <summary>
        /// Applied to panel1 while IsOnFocus is true, including after the mouse leaves the picture.
        /// </summary>
        private Color selectColor = Color.Gray;

        public ndThemeItem()
        {
            InitializeComponent();
            // Hooked here so that any loss of focus ends editing, whether by tabbing, clicking
            // elsewhere or hiding the box.
            txtLable.LostFocus += new EventHandler(txtLable_LostFocus);
        }

        public System.Windows.Forms.BorderStyle PicBorderStyle
        {
            get
            {
                return this.picImage.BorderStyle;
            }
            set
            {
                this.picImage.BorderStyle = value;
            }
        }

        public PictureBoxSizeMode SizeMode
        {
            get
            {
                return picImage.SizeMode;
            }
            set
            {
                picImage.SizeMode = value;
            }
        }

        public Color MouseEnterColor
        {
            get { return mouserEnterColor; }
            set { mouserEnterColor = value; }
        }

        private System.ComponentModel.IContainer components;

        public Color SelectedColor
        {
            get { return selectColor; }
            set { selectColor = value; }
        }
        #region state chang
        //1:普通未选中状态
        //2：普通选中状态
        //3：编辑状态
        private int currentState = 1;
        #endregion
        private bool isOnFocus = false;
        public bool IsOnFocus
        {
            get
            {
                return isOnFocus;
            }
            set
            {
                // The early return keeps a repeated false from committing or resetting the caption
                // a second time.
                if (isOnFocus == value)
                {
                    return;
                }
                isOnFocus = value;
                if (value)
                {
                    panel1.BackColor = selectColor;
                }
                else
                {
                    panel1.BackColor = Color.White;
                    // State 2 returns to plain. State 3 commits the typed text as though the text
                    // box had lost focus.
                    if (currentState == 2)
                    {
                        changeState(1);
                    }
                    else if (currentState == 3)
                    {
                        // The handler ignores its sender, so null is accepted here.
                        txtLable_LostFocus(null, EventArgs.Empty);
                    }
                }
            }
        }

        public Image PictureImage
        {
            get
            {
                return picImage.Image;
            }
            set
            {
                picImage.Image = value;
            }
        }

        public bool Checked
        {
            get
            {
                return chkImage.Checked;
            }
            set
            {
                chkImage.Checked = value;
            }
        }

        /// <summary>
        /// The label stays blank until ThemeName is set, because nothing copies this initial value
        /// into lblLabel.
        /// </summary>
        private string themeName = "defult";

        public string ThemeName
        {
            get
            {
                return themeName;
            }
            set
            {
                themeName = value;
                lblLabel.Text = themeName;
                // Refresh repaints the label at once rather than waiting for the next paint
                // message.
                lblLabel.Refresh();
            }
        }

        private string localThemePath = "";
        public string LocalThemePath
        {
            get { return localThemePath; }
            set { localThemePath = value; }
        }

        private string mobilePath = "";
        public string MobilePath
        {
            get { return mobilePath; }
            set { mobilePath = value; }
        }

        /// <summary>
        /// Load errors are swallowed, and the current picture is kept when the file can't be read.
        /// The loaded original is disposed because GetMinPic returns a new bitmap, and disposing
        /// also releases the file lock that Image.FromFile holds.
        /// </summary>
        public void LoadImage(string filepath)
        {
            Image myimg = null;
            try
            {
                myimg = Image.FromFile(filepath);
            }
            catch
            {

            }
            if (myimg != null)
            {
                picImage.Image = GetMinPic(myimg, picImage.ClientSize);
                myimg.Dispose();
            }
        }

        public void BeginEdit()
        {
            changeState(3);
        }
        /// <summary>
        /// 得到最小图片规格图片
        /// </summary>
        /// <param name="objImage">原图片对象</param>
        /// <param name="MaxSize">最大尺寸</param>
        /// <returns></returns>
        public Image GetMinPic(Image objImage, Size MaxSize)
        {
            //计算
            int oldWidth = MaxSize.Width, oldHeight = MaxSize.Height;
            Image source = objImage;
            // Scaling happens only when one side of the image exceeds the box. Otherwise oldWidth
            // and oldHeight stay equal to the box, so the source rectangle starts at 0,0 and no
            // centering is applied.
            if (objImage.Height > MaxSize.Width || objImage.Width > MaxSize.Height)
            {
                // The shorter side is scaled to fit the box and the longer side overflows. For a
                // 140×100 image in a 70×70 box, oldWidth = (int)(140 / (100/70f)) = 98 and
                // oldHeight = 70.
                if (objImage.Height < objImage.Width)
                {
                    oldWidth = (int)(objImage.Width / ((float)objImage.Height / (float)MaxSize.Width));
                    oldHeight = MaxSize.Height;
                }
                else
                {
                    // For a 100×200 portrait in a 70×70 box, oldWidth = 70 and oldHeight =
                    // (int)(200 / (100/70f)) = 140.
                    oldWidth = MaxSize.Width;
                    oldHeight = (int)(objImage.Height / ((float)objImage.Width / (float)MaxSize.Height));

                }
                // The callback and data arguments must be supplied, and here they are null and a
                // zero IntPtr.
                objImage = objImage.GetThumbnailImage(oldWidth, oldHeight, null, new System.IntPtr());
            }

            Bitmap objBitmap = new Bitmap(MaxSize.Width, MaxSize.Height);

            Rectangle oDestRectangle = new Rectangle(0, 0, MaxSize.Width, MaxSize.Height);
            // This centers the crop on the overflowing side. The 98×70 thumbnail gives x =
            // (98-70)/2 = 14, y = 0, and the 70×140 thumbnail gives y = 35.
            Rectangle oSrcRectangle = new Rectangle((oldWidth - MaxSize.Width) / 2, (oldHeight - MaxSize.Height) / 2, MaxSize.Width, MaxSize.Height);

            Graphics gb = Graphics.FromImage(objBitmap);
            gb.DrawImage(objImage, oDestRectangle, oSrcRectangle, System.Drawing.GraphicsUnit.Pixel);

            gb.Dispose();
            // Only the intermediate thumbnail is disposed. The caller's image is left to the
            // caller.
            if (objImage != source)
            {
                objImage.Dispose();
            }
            return objBitmap;
        }

        /// <summary>
        /// PictureClick is raised before the item is highlighted, so handlers see IsOnFocus as it
        /// was before the click.
        /// </summary>
        private void picImage_Click(object sender, System.EventArgs e)
        {
            if (this.PictureClick != null)
            {
                this.PictureClick(this, e);
            }
            this.IsOnFocus = true;
            this.picImage.Focus();
        }

        private void picImage_DoubleClick(object sender, System.EventArgs e)
        {
            // WinForms raises Click before DoubleClick, so a double-click also raises PictureClick
            // and highlights the item before toggling the checkbox.
            chkImage.Checked = !chkImage.Checked;
        }


        /// <summary>
        /// Nine-slice drawing: the four corners are copied at fixed size, the edges stretch along
        /// one axis, and the center stretches both ways. At the default 80×114 size with 20-pixel
        /// borders, the center destination is 40×74.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;

            if (imgBackImage != null)
            {
                g.DrawImage(imgBackImage, new Rectangle(0, 0, this.m_GuiPositionData.Width1, this.m_GuiPositionData.Height1), new Rectangle(0, 0, this.m_GuiPositionData.Width1, this.m_GuiPositionData.Height1), GraphicsUnit.Pixel);
                g.DrawImage(imgBackImage, new Rectangle(this.m_GuiPositionData.Width1, 0, this.ClientRectangle.Width - (this.m_GuiPositionData.Width1 + this.m_GuiPositionData.Width2), this.m_GuiPositionData.Height1), new Rectangle(this.m_GuiPositionData.Width1, 0, imgBackImage.Width - (this.m_GuiPositionData.Width1 + this.m_GuiPositionData.Width2), this.m_GuiPositionData.Height1), GraphicsUnit.Pixel);
                g.DrawImage(imgBackImage, new Rectangle(this.ClientRectangle.Width - this.m_GuiPositionData.Width2, 0, this.m_GuiPositionData.Width2, this.m_GuiPositionData.Height1), new Rectangle(imgBackImage.Width - this.m_GuiPositionData.Width2, 0, this.m_GuiPositionData.Width2, this.m_GuiPositionData.Height1), GraphicsUnit.Pixel);

                g.DrawImage(imgBackImage, new Rectangle(0, this.m_GuiPositionData.Height1, this.m_GuiPositionData.Width1, this.ClientRectangle.Height - (this.m_GuiPositionData.Height1 + this.m_GuiPositionData.Height2)), new Rectangle(0, this.m_GuiPositionData.Height1, this.m_GuiPositionData.Width1, imgBackImage.Height - (this.m_GuiPositionData.Height1 + this.m_GuiPositionData.Height2)), GraphicsUnit.Pixel);
                g.DrawImage(imgBackImage, new Rectangle(this.m_GuiPositionData.Width1, this.m_GuiPositionData.Height1, this.ClientRectangle.Width - (this.m_GuiPositionData.Width1 + this.m_GuiPositionData.Width2), this.ClientRectangle.Height - (this.m_GuiPositionData.Height1 + this.m_GuiPositionData.Height2)), new Rectangle(this.m_GuiPositionData.Width1, this.m_GuiPositionData.Height1, imgBackImage.Width - (this.m_GuiPositionData.Width1 + this.m_GuiPositionData.Width2), imgBackImage.Height - (this.m_GuiPositionData.Height1 + this.m_GuiPositionData.Height2)), GraphicsUnit.Pixel);
                g.DrawImage(imgBackImage, new Rectangle(this.ClientRectangle.Width - this.m_GuiPositionData.Width2, this.m_GuiPositionData.Height1, this.m_GuiPositionData.Width2, this.ClientRectangle.Height - (this.m_GuiPositionData.Height1 + this.m_GuiPositionData.Height2)), new Rectangle(imgBackImage.Width - this.m_GuiPositionData.Width2, this.m_GuiPositionData.Height1, this.m_GuiPositionData.Width2, imgBackImage.Height - (this.m_GuiPositionData.Height1 + this.m_GuiPositionData.Height2)), GraphicsUnit.Pixel);

                g.DrawImage(imgBackImage, new Rectangle(0, this.ClientRectangle.Height - this.m_GuiPositionData.Height2, this.m_GuiPositionData.Width1, this.m_GuiPositionData.Height2), new Rectangle(0, imgBackImage.Height - this.m_GuiPositionData.Height2, this.m_GuiPositionData.Width1, this.m_GuiPositionData.Height2), GraphicsUnit.Pixel);
                g.DrawImage(imgBackImage, new Rectangle(this.m_GuiPositionData.Width1, this.ClientRectangle.Height - this.m_GuiPositionData.Height2, this.ClientRectangle.Width - (this.m_GuiPositionData.Width1 + this.m_GuiPositionData.Width2), this.m_GuiPositionData.Height2), new Rectangle(this.m_GuiPositionData.Width1, imgBackImage.Height - this.m_GuiPositionData.Height2, imgBackImage.Width - (this.m_GuiPositionData.Width1 + this.m_GuiPositionData.Width2), this.m_GuiPositionData.Height2), GraphicsUnit.Pixel);
                g.DrawImage(imgBackImage, new Rectangle(this.ClientRectangle.Width - this.m_GuiPositionData.Width2, this.ClientRectangle.Height - this.m_GuiPositionData.Height2, this.m_GuiPositionData.Width2, this.m_GuiPositionData.Height2), new Rectangle(imgBackImage.Width - this.m_GuiPositionData.Width2, imgBackImage.Height - this.m_GuiPositionData.Height2, this.m_GuiPositionData.Width2, this.m_GuiPositionData.Height2), GraphicsUnit.Pixel);
            }
        }

        private void ndThemeItem_Resize(object sender, System.EventArgs e)
        {
            this.Invalidate();
        }

        private void picImage_MouseEnter(object sender, System.EventArgs e)
        {
            panel1.BackColor = this.mouserEnterColor;
        }

        /// <summary>
        /// Restores whichever color IsOnFocus calls for, undoing the hover color.
        /// </summary>
        private void picImage_MouseLeave(object sender, System.EventArgs e)
        {
            if (this.isOnFocus)
            {
                panel1.BackColor = this.selectColor;
            }
            else
            {
                panel1.BackColor = Color.White;
            }
        }

        private void txtLable_LostFocus(object sender, System.EventArgs e)
        {
            // Text that is empty or only whitespace, or equal to the current caption once its
            // file-name characters are replaced, leaves the name as it is and raises no event.
            if (txtLable.Text.Trim() != string.Empty && CheckPath(txtLable.Text.Trim()) != lblLabel.Text.Trim())
            {
                // The old name is captured first because the ThemeName setter overwrites
                // themeName.
                string oldName = this.themeName;
                ThemeName = CheckPath(txtLable.Text.Trim());
                if (this.LabelEdited != null)
                {
                    this.LabelEdited(this, oldName, this.themeName);
                }
            }
            // The control returns to the plain state whether or not the name changed.
            changeState(1);
        }


        /// <summary>
        /// A first click in the plain state raises PictureClick and selects the caption, and a
        /// second click starts editing. In state 3 the label is hidden, so it gets no clicks.
        /// </summary>
        private void lblLabel_Click(object sender, System.EventArgs e)
        {
            if (currentState == 1)
            {
                if (this.PictureClick != null)
                {
                    this.PictureClick(this, e);
                }
                changeState(2);
            }
            else if (currentState == 2)
            {
                changeState(3);
            }
        }

        /// <summary>
        /// 改变当前显示状态
        /// </summary>
        /// <param name="state"></param>
        private void changeState(int state)
        {
            // Values other than 1, 2 and 3 fall through and change nothing. currentState is set
            // only inside each case.
            switch (state)
            {
                case 1:
                    {
                        lblLabel.BackColor = Color.White;
                        lblLabel.ForeColor = Color.Black;
                        lblLabel.Visible = true;
                        txtLable.Visible = false;
                        currentState = 1;
                        break;
                    }
                case 2:
                    {
                        lblLabel.BackColor = Color.RoyalBlue;
                        lblLabel.ForeColor = Color.White;
                        lblLabel.Visible = true;
                        txtLable.Visible = false;
                        currentState = 2;
                        break;
                    }
                case 3:
                    {
                        // The edit box starts from the trimmed caption, with its text selected so
                        // typing replaces it. Focus is taken last, so the LostFocus handler fires
                        // when the user leaves the box.
                        txtLable.Text = lblLabel.Text.Trim();
                        txtLable.SelectAll();
                        txtLable.Visible = true;
                        lblLabel.Visible = false;
                        txtLable.Focus();
                        currentState = 3;
                        break;
                    }
            }
        }

        /// <summary>
        /// 去掉非法的字符
        /// </summary>
        /// <param name="fileName"></param>
        /// <returns></returns>
        private string CheckPath(string fileName)
        {
            // Backslash and slash become hyphens, and the other characters that file names can't
            // hold, plus tab and line breaks, become underscores. For example, "a/b:c?" becomes
            // "a-b_c_".
            fileName = fileName.Replace(@"\", "-").Replace(@"/", "-").Replace(@":", "_").Replace(@"*", "_").Replace(@"?", "_").Replace("\"", "_").Replace(@"<", "_").Replace(@">", "_").Replace(@"|", "_").Replace("\t", "_").Replace("\n", "_").Replace("\r", "_");
            return fileName;
        }

        private void chkImage_CheckedChanged(object sender, System.EventArgs e)
        {
            if (this.CheckedChanged != null)
            {
                this.CheckedChanged(this, e);
            }
        }

        private System.Windows.Forms.TextBox txtLable;
        private System.Windows.Forms.PictureBox picImage;
        private System.Windows.Forms.Label lblLabel;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.CheckBox chkImage;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The designer container is disposed only on an explicit Dispose, not when finalizing.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region 组件设计器生成的代码
        /// <summary> 
        /// 设计器支持所需的方法 - 不要使用代码编辑器 
        /// 修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            this.txtLable = new System.Windows.Forms.TextBox();
            this.picImage = new System.Windows.Forms.PictureBox();
            this.lblLabel = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.chkImage = new System.Windows.Forms.CheckBox();
            ((System.ComponentModel.ISupportInitialize)(this.picImage)).BeginInit();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // txtLable
            // 
            this.txtLable.BackColor = System.Drawing.Color.White;
            this.txtLable.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtLable.Location = new System.Drawing.Point(0, 85);
            this.txtLable.Name = "txtLable";
            this.txtLable.Size = new System.Drawing.Size(80, 21);
            this.txtLable.TabIndex = 1;
            this.txtLable.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // picImage
            // 
            this.picImage.BackColor = System.Drawing.Color.Black;
            this.picImage.Location = new System.Drawing.Point(5, 5);
            this.picImage.Name = "picImage";
            this.picImage.Size = new System.Drawing.Size(70, 70);
            this.picImage.TabIndex = 0;
            this.picImage.TabStop = false;
            this.picImage.DoubleClick += new System.EventHandler(this.picImage_DoubleClick);
            this.picImage.MouseLeave += new System.EventHandler(this.picImage_MouseLeave);
            this.picImage.Click += new System.EventHandler(this.picImage_Click);
            this.picImage.MouseEnter += new System.EventHandler(this.picImage_MouseEnter);
            // 
            // lblLabel
            // 
            this.lblLabel.Location = new System.Drawing.Point(0, 83);
            this.lblLabel.Name = "lblLabel";
            this.lblLabel.Size = new System.Drawing.Size(80, 25);
            this.lblLabel.TabIndex = 2;
            this.lblLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblLabel.Click += new System.EventHandler(this.lblLabel_Click);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.chkImage);
            this.panel1.Controls.Add(this.picImage);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(80, 81);
            this.panel1.TabIndex = 3;
            // 
            // chkImage
            // 
            this.chkImage.AutoSize = true;
            this.chkImage.Location = new System.Drawing.Point(0, 0);
            this.chkImage.Name = "chkImage";
            this.chkImage.Size = new System.Drawing.Size(15, 14);
            this.chkImage.TabIndex = 2;
            this.chkImage.UseVisualStyleBackColor = true;
            this.chkImage.CheckedChanged += new System.EventHandler(this.chkImage_CheckedChanged);
            // 
            // ndThemeItem
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.lblLabel);
            this.Controls.Add(this.txtLable);
            this.Controls.Add(this.panel1);
            this.Name = "ndThemeItem";
            this.Size = new System.Drawing.Size(80, 114);
            ((System.ComponentModel.ISupportInitialize)(this.picImage)).EndInit();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

    }
}
