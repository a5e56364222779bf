/*
 * An About window that shows the product title with the executable's version, a short description,
 * three labelled links and an Exit button that closes the form. InitializeComponent lays out the
 * controls with "#" placeholder texts. SetInterface then swaps in localized strings, and
 * SetSkinInterface loads the skin images. Once the background image is set, the window region is
 * rebuilt from it, and the Resize handler rebuilds it again on every resize.
 */
namespace selmevio.iPhone.PcSuite
{
    using selmevio.ndWin32;
    using SolvaVel.UILibrary.Classes;
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.Resources;
    using System.Windows.Forms;

    /// <summary>
    /// btn_close, btn_maximize and btn_minimize are inherited from GuiBaseForm; this form only
    /// positions them and assigns their images.
    /// </summary>
    public class AboutForm : GuiBaseForm
    {
        /// <summary>
        /// This container is passed to btnExit's constructor. Dispose null-checks it before
        /// disposing it.
        /// </summary>
        private IContainer components;
        private Label label91;
        private Label label91Mobile;
        private Label labelContent;
        private Label labelND;
        private Label labelTitle;
        private LinkLabel linkLabel91;
        private LinkLabel linkLabel91Mobile;
        private LinkLabel linkLabelND;
        private PictureBox pictureBox1;
        private ndPictureButton btnExit;

        public AboutForm()
        {
            this.InitializeComponent();
            // This must follow InitializeComponent, which creates btnExit.
            base.AddToControl(this.btnExit);
        }

        private void AboutForm_Resize(object sender, EventArgs e)
        {
            // The form's shape follows the background bitmap, so the region must be rebuilt
            // whenever the size or the background changes.
            BitmapRegion.CreateControlRegion(this, this.ndGuiBackground);
        }

        private void btnExit_Click(object sender, EventArgs e)
        {
            base.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Each SetChildIndex(control, 0) moves that control to the front, so the last one moved,
        /// linkLabel91Mobile, ends frontmost and btn_minimize ends furthest back of the group. The
        /// BeginInit/EndInit pairs wrap the property setup of the picture-based controls.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AboutForm));
            this.labelTitle = new Label();
            this.labelContent = new Label();
            this.pictureBox1 = new PictureBox();
            this.btnExit = new ndPictureButton(this.components);
            this.label91Mobile = new Label();
            this.label91 = new Label();
            this.linkLabel91 = new LinkLabel();
            this.linkLabel91Mobile = new LinkLabel();
            this.labelND = new Label();
            this.linkLabelND = new LinkLabel();
            ((ISupportInitialize) this.btn_close).BeginInit();
            ((ISupportInitialize) this.btn_maximize).BeginInit();
            ((ISupportInitialize) this.btn_minimize).BeginInit();
            ((ISupportInitialize) this.pictureBox1).BeginInit();
            ((ISupportInitialize) this.btnExit).BeginInit();

            base.SuspendLayout();
            this.btn_close.Image = (Image) resources.GetObject("btn_close.Image");
            this.btn_close.Location = new Point(0x1af, 0);
            this.btn_close.MouseDownImage = (Image) resources.GetObject("btn_close.MouseDownImage");
            this.btn_close.MouseHoverImage = (Image) resources.GetObject("btn_close.MouseHoverImage");
            this.btn_close.MouseLeaveImage = (Image) resources.GetObject("btn_close.MouseLeaveImage");
            this.btn_close.Size = new Size(0x27, 0x15);
            this.btn_maximize.Image = (Image) resources.GetObject("btn_maximize.Image");
            this.btn_maximize.Location = new Point(0x192, 0);
            this.btn_maximize.MouseDownImage = (Image) resources.GetObject("btn_maximize.MouseDownImage");
            this.btn_maximize.MouseHoverImage = (Image) resources.GetObject("btn_maximize.MouseHoverImage");
            this.btn_maximize.MouseLeaveImage = (Image) resources.GetObject("btn_maximize.MouseLeaveImage");
            this.btn_maximize.Size = new Size(0x1d, 0x15);
            this.btn_minimize.Image = (Image) resources.GetObject("btn_minimize.Image");
            this.btn_minimize.Location = new Point(0x173, 0);
            this.btn_minimize.MouseDownImage = (Image) resources.GetObject("btn_minimize.MouseDownImage");
            this.btn_minimize.MouseHoverImage = (Image) resources.GetObject("btn_minimize.MouseHoverImage");
            this.btn_minimize.MouseLeaveImage = (Image) resources.GetObject("btn_minimize.MouseLeaveImage");
            this.btn_minimize.Size = new Size(0x1f, 0x15);
            this.labelTitle.AutoSize = true;
            this.labelTitle.BackColor = Color.White;
            this.labelTitle.Font = new Font("宋体", 10.5f, FontStyle.Bold, GraphicsUnit.Point, 0x86);
            this.labelTitle.ForeColor = SystemColors.ControlText;
            this.labelTitle.Location = new Point(0x4d, 0x4f);
            this.labelTitle.Name = "labelTitle";
            this.labelTitle.Size = new Size(0x5b, 14);
            this.labelTitle.TabIndex = 0x27;
            this.labelTitle.Text = "#手机助手";
            this.labelContent.BackColor = Color.White;
            this.labelContent.ForeColor = SystemColors.ControlText;
            this.labelContent.Location = new Point(78, 0xcf);
            this.labelContent.Name = "labelContent";
            this.labelContent.Size = new Size(0x116, 20);
            this.labelContent.TabIndex = 0x27;
            this.pictureBox1.BackColor = Color.Transparent;
            this.pictureBox1.Image = (Image) resources.GetObject("pictureBox1.Image");
            this.pictureBox1.Location = new Point(0x18, 0x3d);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new Size(0x2f, 0x2e);
            this.pictureBox1.SizeMode = PictureBoxSizeMode.AutoSize;
            this.pictureBox1.TabIndex = 40;
            this.pictureBox1.TabStop = false;
            this.btnExit.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnExit.BackColor = Color.Transparent;
            this.btnExit.Cursor = Cursors.Hand;
            this.btnExit.Font = new Font("宋体", 9f);
            this.btnExit.Image = null;
            this.btnExit.ImeMode = ImeMode.NoControl;
            this.btnExit.LabelFont = new Font("宋体", 9f);
            this.btnExit.LabelText = "Exit";
            this.btnExit.LabelTextAlign = ContentAlignment.MiddleCenter;
            this.btnExit.LabelTextColor = Color.White;
            this.btnExit.Location = new Point(0x188, 0xf7);
            this.btnExit.MouseDownImage = null;
            this.btnExit.MouseHoverImage = null;
            this.btnExit.MouseLeaveImage = null;
            this.btnExit.Name = "btnExit";
            this.btnExit.ndAutoSize = true;
            this.btnExit.ndGuiPositionData = "0,0,0,0";
            this.btnExit.Size = new Size(0x49, 0x1a);
            this.btnExit.SizeMode = PictureBoxSizeMode.AutoSize;
            this.btnExit.TabIndex = 0x6a;
            this.btnExit.TabStop = false;
            this.btnExit.Click += new EventHandler(this.btnExit_Click);
            this.label91Mobile.AutoSize = true;
            this.label91Mobile.BackColor = Color.White;
            this.label91Mobile.Location = new Point(0x51, 0xa6);
            this.label91Mobile.Name = "label91Mobile";
            this.label91Mobile.Size = new Size(0x4d, 12);
            this.label91Mobile.TabIndex = 0x6b;
            this.label91Mobile.Text = "#手机平台:";
            this.label91.AutoSize = true;
            this.label91.BackColor = Color.White;
            this.label91.Location = new Point(0x51, 0x92);
            this.label91.Name = "label91";
            this.label91.Size = new Size(0x4d, 12);
            this.label91.TabIndex = 0x6b;
            this.label91.Text = "#官方主页:";
            this.linkLabel91.AutoSize = true;
            this.linkLabel91.BackColor = Color.White;
            this.linkLabel91.Location = new Point(0xe7, 0x92);
            this.linkLabel91.Name = "linkLabel91";
            this.linkLabel91.Size = new Size(0x6b, 12);
            this.linkLabel91.TabIndex = 0x6c;
            this.linkLabel91.TabStop = true;
            this.linkLabel91.Tag = "http://www.vendor.example";
            this.linkLabel91.Text = "http://www.vendor.example";
            this.linkLabel91.LinkClicked += new LinkLabelLinkClickedEventHandler(this.linkLabel_LinkClicked);
            this.linkLabel91Mobile.AutoSize = true;
            this.linkLabel91Mobile.BackColor = Color.White;
            this.linkLabel91Mobile.Location = new Point(0xe7, 0xa6);
            this.linkLabel91Mobile.Name = "linkLabel91Mobile";
            this.linkLabel91Mobile.Size = new Size(0x77, 12);
            this.linkLabel91Mobile.TabIndex = 0x6c;
            this.linkLabel91Mobile.TabStop = true;
            this.linkLabel91Mobile.Tag = "http://mobile.vendor.example";
            this.linkLabel91Mobile.Text = "http://mobile.vendor.example";
            this.linkLabel91Mobile.LinkClicked += new LinkLabelLinkClickedEventHandler(this.linkLabel_LinkClicked);
            this.labelND.AutoSize = true;
            this.labelND.BackColor = Color.White;
            this.labelND.Location = new Point(0x51, 0x7e);
            this.labelND.Name = "labelND";
            this.labelND.Size = new Size(0x41, 12);
            this.labelND.TabIndex = 0x6b;
            this.labelND.Text = "#公司:";
            this.linkLabelND.AutoSize = true;
            this.linkLabelND.BackColor = Color.White;
            this.linkLabelND.Location = new Point(0xe7, 0x7e);
            this.linkLabelND.Name = "linkLabelND";
            this.linkLabelND.Size = new Size(0x7d, 12);
            this.linkLabelND.TabIndex = 0x6c;
            this.linkLabelND.TabStop = true;
            this.linkLabelND.Tag = "http://corp.vendor.example";
            this.linkLabelND.Text = "http://corp.vendor.example";
            this.linkLabelND.LinkClicked += new LinkLabelLinkClickedEventHandler(this.linkLabel_LinkClicked);
            base.AutoScaleDimensions = new SizeF(6f, 12f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new Size(480, 0x11d);
            base.Controls.Add(this.linkLabel91Mobile);
            base.Controls.Add(this.linkLabelND);
            base.Controls.Add(this.linkLabel91);
            base.Controls.Add(this.labelND);
            base.Controls.Add(this.label91);
            base.Controls.Add(this.label91Mobile);
            base.Controls.Add(this.pictureBox1);
            base.Controls.Add(this.labelContent);
            base.Controls.Add(this.labelTitle);
            base.Controls.Add(this.btnExit);
            base.Icon = (Icon) resources.GetObject("$this.Icon");
            base.KeyPreview = true;
            base.MaximizeBox = false;
            base.MinimizeBox = false;
            base.Name = "AboutForm";
            base.ndGuiPositionData = "185,70,39,73";
            base.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "AboutForm";
            base.TopMost = true;
            this.Resize += new EventHandler(this.AboutForm_Resize);
            base.Controls.SetChildIndex(this.btn_minimize, 0);
            base.Controls.SetChildIndex(this.btn_maximize, 0);
            base.Controls.SetChildIndex(this.btn_close, 0);
            base.Controls.SetChildIndex(this.btnExit, 0);
            base.Controls.SetChildIndex(this.labelTitle, 0);
            base.Controls.SetChildIndex(this.labelContent, 0);
            base.Controls.SetChildIndex(this.pictureBox1, 0);
            base.Controls.SetChildIndex(this.label91Mobile, 0);
            base.Controls.SetChildIndex(this.label91, 0);
            base.Controls.SetChildIndex(this.labelND, 0);
            base.Controls.SetChildIndex(this.linkLabel91, 0);
            base.Controls.SetChildIndex(this.linkLabelND, 0);
            base.Controls.SetChildIndex(this.linkLabel91Mobile, 0);
            ((ISupportInitialize) this.btn_close).EndInit();
            ((ISupportInitialize) this.btn_maximize).EndInit();
            ((ISupportInitialize) this.btn_minimize).EndInit();
            ((ISupportInitialize) this.pictureBox1).EndInit();
            ((ISupportInitialize) this.btnExit).EndInit();
            base.ResumeLayout(false);
            base.PerformLayout();
        }

        /// <summary>
        /// The sender is cast to LinkLabel, so only LinkLabels may be wired to this handler.
        /// </summary>
        private void linkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // This opens the Tag, not the displayed text, so every link wired here needs a string
            // URL in its Tag.
            PriviZo.SDK.Utility.Common.OpenUrl((string) ((LinkLabel) sender).Tag);
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            // These localized strings replace the "#" placeholder texts set in
            // InitializeComponent.
            this.Text = MyResource.GetString("AboutForm.Text");
            this.labelContent.Text = MyResource.GetString("AboutForm.Content");
            // The title resource must hold a {0} placeholder for the version. A higher index
            // throws FormatException.
            this.labelTitle.Text = string.Format(MyResource.GetString("AboutForm.Title"), PublicClass.GetVersion(Application.ExecutablePath));
            // The design-time "Exit" text is replaced by the shared close-button string.
            this.btnExit.LabelText = MyResource.GetString("Common.Button.Close");
            // These three labels read from the ndWin32 resource singleton, not from MyResource
            // like the strings above.
            this.labelND.Text = selmevio.ndWin32.Resource.GetInstance().GetString("Main.Label.ND");
            this.label91.Text = selmevio.ndWin32.Resource.GetInstance().GetString("Main.Label.91");
            this.label91Mobile.Text = selmevio.ndWin32.Resource.GetInstance().GetString("Main.Label.91Mobile");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            // This background is the bitmap that the region rebuilt at the end of this method is
            // cut from.
            base.ndGuiBackground = MyResourceDLL.GetImage("background_white_small");
            this.btn_minimize.MouseDownImage = MyResourceDLL.GetImage("minimize_d");
            this.btn_minimize.MouseHoverImage = MyResourceDLL.GetImage("minimize_h");
            this.btn_minimize.MouseLeaveImage = MyResourceDLL.GetImage("minimize");
            this.btn_maximize.MouseDownImage = MyResourceDLL.GetImage("maximize_d");
            this.btn_maximize.MouseHoverImage = MyResourceDLL.GetImage("maximize_h");
            this.btn_maximize.MouseLeaveImage = MyResourceDLL.GetImage("maximize");
            this.btn_close.MouseDownImage = MyResourceDLL.GetImage("close_d");
            this.btn_close.MouseHoverImage = MyResourceDLL.GetImage("close_h");
            this.btn_close.MouseLeaveImage = MyResourceDLL.GetImage("close");
            // Each button needs all three states (down, hover, leave); the suffixes _d and _h
            // select the pressed and hover images.
            this.btnExit.MouseDownImage = MyResourceDLL.GetImage("button_d");
            this.btnExit.MouseHoverImage = MyResourceDLL.GetImage("button_h");
            this.btnExit.MouseLeaveImage = MyResourceDLL.GetImage("button");
            // The handler ignores its arguments, so it is called directly here to rebuild the
            // window region once the new background image is in place.
            this.AboutForm_Resize(null, null);
        }
    }
}
