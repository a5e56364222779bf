/*
 * Draws a skinnable button-like control whose face is a skin bitmap chosen by mouse state and
 * scaled to the client size, with an optional icon, a title line and a description line drawn on
 * top. The mouse handlers set two flags. OnPaint asks GetCurrentImage for the matching skin, and
 * GenPaintImage scales it using SkinImageReserveRect as fixed borders. DrawTitle then lays out the
 * icon and text, shifting them one pixel while pressed. The file also holds the designer half of
 * the password dialog, which creates its text box, label and two buttons and wires their events.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

namespace WebBackup
{
    public class DescribeButton : UserControl
    {
        public DescribeButton()
        {
            // Double buffering, with all painting done in WM_PAINT, keeps the background from
            // being erased separately before OnPaint draws. This avoids flicker, since Refresh
            // runs on every press and every text change.
            this.SetStyle(ControlStyles.UserPaint |
                ControlStyles.AllPaintingInWmPaint |
                ControlStyles.DoubleBuffer, true);

            this.UpdateStyles();

            // Both text formats start as copies of this one, so title and description are centred
            // vertically in their rectangles and are not clipped to them. Changing one format
            // later does not affect the other.
            StringFormat baseStringFormate = new StringFormat(StringFormatFlags.NoClip);
            
            baseStringFormate.LineAlignment = StringAlignment.Center;//垂直对齐
           
            this.titleTextAlign = new StringFormat(baseStringFormate);
           
            this.descriptionAlign = new StringFormat(baseStringFormate);

            // Title font; the description is drawn with the separate descriptionFont field
            // instead.
            this.Font = new Font("SimSun", 12, FontStyle.Bold);
        }

        /// <summary>
        /// The finalizer disposes the background and all three skin images, so the control owns any
        /// image assigned to these properties. An image shared with another control would be
        /// disposed along with this one.
        /// </summary>
        ~DescribeButton()
        {
            if (this.BackgroundImage != null)
                this.BackgroundImage.Dispose();

            if (this.SkinMouseDownImage != null)
                SkinMouseDownImage.Dispose();
            if (this.SkinMouseHoverImage != null)
                SkinMouseHoverImage.Dispose();
            if (this.SkinNormalImage != null)
                SkinNormalImage.Dispose();
        }

        private Image skinNormalImage = null;
        private Image backGroundImage = null;
        /// <summary>
        /// Set by OnMouseEnter and OnMouseLeave; it is read only by GetCurrentImage to pick the
        /// hover skin.
        /// </summary>
        private bool isMouseInControl = false;
        /// <summary>
        /// True between OnMouseDown and OnMouseUp; it selects the pressed skin and the one-pixel
        /// offsets used in OnPaint and DrawTitle.
        /// </summary>
        private bool isMouseDown = false;
        private String titleText = String.Empty;
        private String description = String.Empty;
        private bool mVisible = true;
        
        private Color descriptionColor = Color.DimGray;
        private Font descriptionFont = new Font("SimSun", 11, FontStyle.Bold);
        private StringFormat titleTextAlign;
        private StringFormat descriptionAlign;
        
        private Image titleImage = null;

        #region 皮肤属性
        private Image skinMouseHoverImage = null;
        private Image skinMouseDownImage = null;
        /// <summary>
        /// Setting TitleText or Description repaints at once. The other appearance setters below
        /// only store the value, which takes effect on the next paint.
        /// </summary>
        public String TitleText
        {
            get { return titleText; }
            set { titleText = value; this.Refresh(); }
        }

        public String Description
        {
            get { return description; }
            set { description = value; this.Refresh(); }
        }

        public bool MenuVisible
        {
            get { return mVisible; }
            set { mVisible = value; }
        }

        public Color DescriptionColor
        {
            get { return descriptionColor; }
            set { descriptionColor = value; }
        }

        public Font DescriptionFont
        {
            get { return descriptionFont; }
            set { descriptionFont = value; }
        }
        
        public StringFormat DescriptionAlign
        {
            get { return descriptionAlign; }
            set { descriptionAlign = value; }
        }
        
        public Image TitleImage
        {
            get { return titleImage; }
            set { titleImage = value; }
        }
        
        public StringFormat TitleTextAlign
        {
            get { return titleTextAlign; }
            set { titleTextAlign = value; }
        }
        
        private Color titleColor = Color.Black;
        public Color TitleColor
        {
            get { return titleColor; }
            set { titleColor = value; }
        }

        public Image SkinNormalImage
        {
            get { return skinNormalImage; }
            set { skinNormalImage = value; }
        }
        public Image SkinMouseHoverImage
        {
            get { return skinMouseHoverImage; }
            set { skinMouseHoverImage = value; }
        }
        public Image SkinMouseDownImage
        {
            get { return skinMouseDownImage; }
            set { skinMouseDownImage = value; }
        }

        /// <summary>
        /// Border widths, in source pixels, of the skin that GenPaintImage keeps at natural size
        /// while scaling the rest. All zero means the whole skin is stretched.
        /// </summary>
        private Padding skinImageReserveRect = new Padding(0, 0, 0, 0);
        public Padding SkinImageReserveRect
        {
            get { return skinImageReserveRect; }
            set { skinImageReserveRect = value; }
        }
        #endregion

        /// <summary>
        /// Repaints only when a hover skin exists, since without one GetCurrentImage returns the
        /// same normal skin inside and outside the control.
        /// </summary>
        protected override void OnMouseEnter(EventArgs e)
        {
            base.OnMouseEnter(e);
            isMouseInControl = true;
            if (SkinMouseHoverImage != null)
                this.Refresh();
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            isMouseInControl = false;
            if (SkinMouseHoverImage != null)
                this.Refresh();
        }

        /// <summary>
        /// Pressing always repaints, so the pressed skin and the shifted text appear immediately.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            isMouseDown = true;
            this.Refresh();
        }

        /// <summary>
        /// Only clears the flag; the pressed look stays until the control is next repainted.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            isMouseDown = false;
        }

        protected override void OnPaint(PaintEventArgs pevent)
        {
            // A new bitmap of client size is built from the current skin on every paint and
            // disposed below. It is null when no skin applies, in which case only the text is
            // drawn.
            Image paintImage = GenPaintImage(GetCurrentImage(), this.ClientRectangle.Width, this.ClientRectangle.Height);

            if (paintImage != null)
            {
                if (!isMouseDown)
                {
                    pevent.Graphics.DrawImage(paintImage, pevent.ClipRectangle, pevent.ClipRectangle.X,
                                                                            pevent.ClipRectangle.Y,
                                                                            pevent.ClipRectangle.Width,
                                                                            pevent.ClipRectangle.Height,
                                                                            GraphicsUnit.Pixel);
                }
                else
                {
                    // While pressed, the source is read one pixel right and down. For example,
                    // clip (0,0,100,30) copies source (1,1,100,30), so the skin appears shifted
                    // one pixel up and left.
                    pevent.Graphics.DrawImage(paintImage, pevent.ClipRectangle, pevent.ClipRectangle.X + 1,
                                                                            pevent.ClipRectangle.Y + 1,
                                                                            pevent.ClipRectangle.Width,
                                                                            pevent.ClipRectangle.Height,
                                                                            GraphicsUnit.Pixel);
                }
                paintImage.Dispose();
            }

            // The text pass runs only when either string is non-empty. DrawTitle also draws
            // TitleImage, so an icon with no text is never drawn.
            if (titleText.Length > 0 || description.Length > 0)
            {
                DrawTitle(pevent);
            }
        }

        /// <summary>
        /// Priority is pressed, then hover, then normal. While pressed with no SkinMouseDownImage
        /// the result is null and no skin is drawn; it does not fall back to the hover or normal
        /// image. Hovering with no hover image gives the normal skin.
        /// </summary>
        private Image GetCurrentImage()
        {
            Image result = null;

            if (isMouseDown)
            {
                if (skinMouseDownImage != null)
                    result = skinMouseDownImage;

            }
            else if (isMouseInControl && skinMouseHoverImage != null)
            {
                result = skinMouseHoverImage;
            }
            else if (SkinNormalImage != null)
            {
                result = SkinNormalImage;
            }
            return result;
        }

        /// <summary>
        /// Returns a new bitmap of imageWidth by imageHeight, which the caller must dispose, or
        /// null for a null skin. The destination rectangles read ClientRectangle and Width/Height
        /// directly, so they match the size arguments because OnPaint passes the client size.
        /// </summary>
        private Image GenPaintImage(Image originallyImage, int imageWidth, int imageHeight)
        {
            if (originallyImage == null) return null;

            Image paintImage = new Bitmap(imageWidth, imageHeight);

            Graphics graphics = Graphics.FromImage(paintImage);

            graphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed;
            
            graphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Default;

            // Three-band mode, used when Left or Right is zero: the top and bottom strips keep
            // their height and are stretched across, and the middle is stretched both ways.
            // Example with Top=3, Bottom=3, skin 50x20 and client 120x30: (0,0,50,3)->(0,0,120,3),
            // (0,3,50,14)->(0,3,120,24), (0,17,50,3)->(0,27,120,3). With Top and Bottom zero the
            // outer strips are empty and the whole skin is stretched.
            if (skinImageReserveRect.Left == 0 || skinImageReserveRect.Right == 0)
            {
                graphics.DrawImage(originallyImage, new Rectangle(0, 0, this.ClientRectangle.Width, skinImageReserveRect.Top),
                                                           new Rectangle(0, 0, originallyImage.Width, skinImageReserveRect.Top), GraphicsUnit.Pixel);

                graphics.DrawImage(originallyImage, new Rectangle(0, skinImageReserveRect.Top, this.ClientRectangle.Width, this.ClientRectangle.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)),
                                                           new Rectangle(0, skinImageReserveRect.Top, originallyImage.Width, originallyImage.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)), GraphicsUnit.Pixel);

                graphics.DrawImage(originallyImage, new Rectangle(0, this.ClientRectangle.Height - skinImageReserveRect.Bottom, this.ClientRectangle.Width, skinImageReserveRect.Bottom),
                                                           new Rectangle(0, originallyImage.Height - skinImageReserveRect.Bottom, originallyImage.Width, skinImageReserveRect.Bottom), GraphicsUnit.Pixel);
            }
            else if (skinImageReserveRect.Top != 0 || skinImageReserveRect.Bottom != 0)
            {
                // Nine-slice mode: corners are copied 1:1, edges are stretched along one axis and
                // the centre both ways. Example with reserve 5,4,5,4, skin 40x20 and control
                // 100x30: the centre (5,4,30,12) fills (5,4,90,22), and the top-right corner
                // (35,0,5,4) lands at (95,0,5,4). When Left and Right are both nonzero but Top and
                // Bottom are zero, neither branch runs and the bitmap stays transparent.
                graphics.DrawImage(originallyImage, new Rectangle(0, 0, skinImageReserveRect.Left, skinImageReserveRect.Top),
                                                                        new Rectangle(0, 0, skinImageReserveRect.Left, skinImageReserveRect.Top), GraphicsUnit.Pixel);

                graphics.DrawImage(originallyImage, new Rectangle(skinImageReserveRect.Left, 0, this.Width - (skinImageReserveRect.Left + skinImageReserveRect.Right), skinImageReserveRect.Top),
                                                                        new Rectangle(skinImageReserveRect.Left, 0, originallyImage.Width - (skinImageReserveRect.Left + skinImageReserveRect.Right), skinImageReserveRect.Top), GraphicsUnit.Pixel);

                graphics.DrawImage(originallyImage, new Rectangle(this.Width - skinImageReserveRect.Right, 0, skinImageReserveRect.Right, skinImageReserveRect.Top),
                                                                        new Rectangle(originallyImage.Width - skinImageReserveRect.Right, 0, skinImageReserveRect.Right, skinImageReserveRect.Top), GraphicsUnit.Pixel);

                graphics.DrawImage(originallyImage, new Rectangle(0, skinImageReserveRect.Top, skinImageReserveRect.Left, this.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)),
                                                                        new Rectangle(0, skinImageReserveRect.Top, skinImageReserveRect.Left, originallyImage.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)), GraphicsUnit.Pixel);

                graphics.DrawImage(originallyImage, new Rectangle(skinImageReserveRect.Left, skinImageReserveRect.Top, this.Width - (skinImageReserveRect.Left + skinImageReserveRect.Right), this.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)),
                                                                        new Rectangle(skinImageReserveRect.Left, skinImageReserveRect.Top, originallyImage.Width - (skinImageReserveRect.Left + skinImageReserveRect.Right), originallyImage.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)), GraphicsUnit.Pixel);

                graphics.DrawImage(originallyImage, new Rectangle(this.Width - skinImageReserveRect.Right, skinImageReserveRect.Top, skinImageReserveRect.Right, this.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)),
                                                                        new Rectangle(originallyImage.Width - skinImageReserveRect.Right, skinImageReserveRect.Top, skinImageReserveRect.Right, originallyImage.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)), GraphicsUnit.Pixel);

                graphics.DrawImage(originallyImage, new Rectangle(0, this.Height - skinImageReserveRect.Bottom, skinImageReserveRect.Left, skinImageReserveRect.Bottom),
                                                                        new Rectangle(0, originallyImage.Height - skinImageReserveRect.Bottom, skinImageReserveRect.Left, skinImageReserveRect.Bottom), GraphicsUnit.Pixel);

                graphics.DrawImage(originallyImage, new Rectangle(skinImageReserveRect.Left, this.Height - skinImageReserveRect.Bottom, this.Width - (skinImageReserveRect.Left + skinImageReserveRect.Right), skinImageReserveRect.Bottom),
                                                                       new Rectangle(skinImageReserveRect.Left, originallyImage.Height - skinImageReserveRect.Bottom, originallyImage.Width - (skinImageReserveRect.Left + skinImageReserveRect.Right), skinImageReserveRect.Bottom), GraphicsUnit.Pixel);

                graphics.DrawImage(originallyImage, new Rectangle(this.Width - skinImageReserveRect.Right, this.Height - skinImageReserveRect.Bottom, skinImageReserveRect.Right, skinImageReserveRect.Bottom),
                                                                       new Rectangle(originallyImage.Width - skinImageReserveRect.Right, originallyImage.Height - skinImageReserveRect.Bottom, skinImageReserveRect.Right, skinImageReserveRect.Bottom), GraphicsUnit.Pixel);
            }
            // Only the Graphics is released here; the bitmap itself is returned to the caller.
            graphics.Dispose();
            return paintImage;
        }

        /// <summary>
        /// Scales the whole image to width by height with high-quality interpolation and no fixed
        /// borders. Returns null for a null image, otherwise a new bitmap the caller owns.
        /// </summary>
        private Image MakePaintImage(Image originalImage, int width, int height)
        {
            if (originalImage == null)
                return null;

            Image paintImage = new Bitmap(width, height);

            using (Graphics graph = Graphics.FromImage(paintImage))
            {
                graph.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.High;
                graph.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

                graph.DrawImage(originalImage, new Rectangle(0, 0, width, height));
            }

            return paintImage;
        }

        /// <summary>
        /// Lays things out from the left: the optional TitleImage, then text starting 6 pixels
        /// after it, or 7 pixels and one pixel lower when pressed. With both strings the title
        /// takes the top half and the description the part below it. With only a title, the title
        /// spans the full height.
        /// </summary>
        private void DrawTitle(PaintEventArgs pevent)
        {
            Rectangle textRect = new Rectangle();
            Rectangle imageRect = new Rectangle();
            // imageRect stays (0,0,0,0) when there is no title image, so the text then begins at x
            // = 6.
            Rectangle textNextRect = new Rectangle();

            Graphics graphics = pevent.Graphics;
            
            if (titleImage != null)
            {
                Rectangle clientRect = this.ClientRectangle;
                // The icon sits at Padding.Left at its natural size, centred vertically; a control
                // 40 high with a 24-pixel icon gives y = 8.
                imageRect = new Rectangle(clientRect.X + this.Padding.Left, (this.ClientRectangle.Height - titleImage.Height) / 2, titleImage.Width, titleImage.Height);
                
                graphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed;
                graphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Default;
                graphics.DrawImage(titleImage, imageRect);
            }

            
            graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
            graphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed;
            graphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Default;
            
            if (titleText.Length > 0)
            {
                if (description.Length > 0)
                {
                    if (!isMouseDown)
                    {
                        // Title in the upper half: with height 60 and Padding.Top 4 this gives y =
                        // 4 and height 60/2 - 4 - 1 = 25.
                        textRect = new Rectangle(imageRect.X + imageRect.Width + 6, this.ClientRectangle.Y + this.Padding.Top,
                                               this.ClientRectangle.Width - imageRect.Width , (this.ClientRectangle.Height / 2) - (this.Padding.Top) - 1);
                    }
                    else
                    {
                        textRect = new Rectangle(imageRect.X + imageRect.Width + 7, this.ClientRectangle.Y + this.Padding.Top+1,
                                            this.ClientRectangle.Width - imageRect.Width + 1, (this.ClientRectangle.Height / 2) - (this.Padding.Top));
                    }
                }
                else
                {
                    if (!isMouseDown)
                    {
                        // A title alone fills the full height and, with the centred LineAlignment,
                        // sits in the vertical middle. Here x uses imageRect.Width only, not
                        // imageRect.X.
                        textRect = new Rectangle(imageRect.Width + 6, this.ClientRectangle.Y,
                                   this.ClientRectangle.Width - imageRect.Width + 2, this.ClientRectangle.Height);
                    }
                    else
                    {
                        textRect = new Rectangle(imageRect.Width + 7, this.ClientRectangle.Y + 1,
                                              this.ClientRectangle.Width - imageRect.Width + 3, this.ClientRectangle.Height + 1);
                    }
                }

                graphics.DrawString(titleText, this.Font, new SolidBrush(titleColor), textRect, this.TitleTextAlign);
            }
            if (description.Length > 0)
            {
                if (!isMouseDown)
                {
                    // The description is placed below the title rectangle. With height 60, Padding
                    // 4/4 and a 25-pixel title, y = 60 - 4 - 25 + 1 = 32 and height = 60 - 4 - 4 -
                    // 25 - 2 = 25.
                    textNextRect = new Rectangle(imageRect.X + imageRect.Width + 6, this.ClientRectangle.Height - this.Padding.Top - textRect.Height + 1,
                                                         this.ClientRectangle.Width - imageRect.Width + 2, this.ClientRectangle.Height - this.Padding.Top - this.Padding.Bottom - textRect.Height - 2);

                }
                else
                {
                    textNextRect = new Rectangle(imageRect.X + imageRect.Width + 7, this.ClientRectangle.Height - this.Padding.Top - textRect.Height + 2,
                                                         this.ClientRectangle.Width - imageRect.Width + 3, this.ClientRectangle.Height - this.Padding.Top - this.Padding.Bottom - textRect.Height - 1);

                }
                graphics.DrawString(description, descriptionFont, new SolidBrush(descriptionColor), textNextRect, this.DescriptionAlign);
            }

        }

    }
    

    partial class PwdInputForm
    {
        /// <summary>
        /// Disposed together with the form by Dispose when it is non-null.
        /// </summary>
        private IContainer components;
        private TextBox txtPassword;
        private Label lblInputPW;
        private PriviZo.Windows.Controls.ndButton btnOK;
        private PriviZo.Windows.Controls.ndButton btnCancel;

        /// <summary>
        /// On disposing, releases the components container first, then lets the base form release
        /// its controls.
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
        /// Creates the text box, label and two buttons, loads the caption buttons' images from the
        /// form's resources, and places everything for a 359x190 client area. BeginInit/EndInit
        /// bracket the setup of the image buttons. Each SetChildIndex call moves a control to the
        /// front, so the last one wins: btn_close ends frontmost, then maximize and minimize, with
        /// the dialog's own controls behind them. The label text set here is later replaced by
        /// SetInterface and ShowInputDialog.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PwdInputForm));
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.lblInputPW = new System.Windows.Forms.Label();
            this.btnOK = new PriviZo.Windows.Controls.ndButton();
            this.btnCancel = new PriviZo.Windows.Controls.ndButton();
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnOK)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnCancel)).BeginInit();
            this.SuspendLayout();
            // 
            // btn_close
            // 
            this.btn_close.Image = ((System.Drawing.Image)(resources.GetObject("btn_close.Image")));
            this.btn_close.Location = new System.Drawing.Point(310, 0);
            this.btn_close.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseDownImage")));
            this.btn_close.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseHoverImage")));
            this.btn_close.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_close.MouseLeaveImage")));
            this.btn_close.Size = new System.Drawing.Size(39, 21);
            // 
            // btn_maximize
            // 
            this.btn_maximize.Image = ((System.Drawing.Image)(resources.GetObject("btn_maximize.Image")));
            this.btn_maximize.Location = new System.Drawing.Point(281, 0);
            this.btn_maximize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseDownImage")));
            this.btn_maximize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseHoverImage")));
            this.btn_maximize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_maximize.MouseLeaveImage")));
            this.btn_maximize.Size = new System.Drawing.Size(29, 21);
            // 
            // btn_minimize
            // 
            this.btn_minimize.Image = ((System.Drawing.Image)(resources.GetObject("btn_minimize.Image")));
            this.btn_minimize.Location = new System.Drawing.Point(250, 0);
            this.btn_minimize.MouseDownImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseDownImage")));
            this.btn_minimize.MouseHoverImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseHoverImage")));
            this.btn_minimize.MouseLeaveImage = ((System.Drawing.Image)(resources.GetObject("btn_minimize.MouseLeaveImage")));
            this.btn_minimize.Size = new System.Drawing.Size(31, 21);
            
            this.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Hangul;
            this.txtPassword.Location = new System.Drawing.Point(33, 88);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Size = new System.Drawing.Size(294, 21);
            this.txtPassword.TabIndex = 4;
            // 
            // lblInputPW
            // 
            this.lblInputPW.AutoSize = true;
            this.lblInputPW.BackColor = System.Drawing.Color.Transparent;
            this.lblInputPW.Location = new System.Drawing.Point(31, 69);
            this.lblInputPW.Name = "lblInputPW";
            this.lblInputPW.Size = new System.Drawing.Size(77, 12);
            this.lblInputPW.TabIndex = 7;
            this.lblInputPW.Text = "#请输入密码:";
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.BackColor = System.Drawing.Color.Transparent;
            this.btnOK.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnOK.Location = new System.Drawing.Point(187, 155);
            this.btnOK.Name = "btnOK";
            this.btnOK.ndAutoSize = false;
            this.btnOK.ndIconHoldPlace = true;
            this.btnOK.ndIconImage = null;
            this.btnOK.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnOK.ndIconMore = false;
            this.btnOK.ndShowToolTipOnButton = false;
            this.btnOK.ndSplit = "3,3,3,3";
            this.btnOK.ndText = "确定";
            this.btnOK.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnOK.ndTextColor = System.Drawing.Color.White;
            this.btnOK.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnOK.ndToolTip = "";
            this.btnOK.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnOK.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 10;
            this.btnOK.TabStop = false;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.BackColor = System.Drawing.Color.Transparent;
            this.btnCancel.Font = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnCancel.Location = new System.Drawing.Point(268, 155);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.ndAutoSize = false;
            this.btnCancel.ndIconHoldPlace = true;
            this.btnCancel.ndIconImage = null;
            this.btnCancel.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnCancel.ndIconMore = false;
            this.btnCancel.ndShowToolTipOnButton = false;
            this.btnCancel.ndSplit = "3,3,3,3";
            this.btnCancel.ndText = "取消";
            this.btnCancel.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnCancel.ndTextColor = System.Drawing.Color.White;
            this.btnCancel.ndTextFont = new System.Drawing.Font("宋体", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.btnCancel.ndToolTip = "";
            this.btnCancel.ndToolTipColor = System.Drawing.Color.FromArgb(((int)(((byte)(122)))), ((int)(((byte)(117)))), ((int)(((byte)(117)))));
            this.btnCancel.ndToolTipFont = new System.Drawing.Font("宋体", 9F);
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 11;
            this.btnCancel.TabStop = false;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // PwdInputForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(359, 190);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.txtPassword);
            this.Controls.Add(this.lblInputPW);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MinimumSize = new System.Drawing.Size(200, 115);
            this.Name = "PwdInputForm";
            this.ndGuiPositionData = "180,60,20,55";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Resize += new System.EventHandler(this.PwdInputForm_Resize);
            this.Controls.SetChildIndex(this.lblInputPW, 0);
            this.Controls.SetChildIndex(this.txtPassword, 0);
            this.Controls.SetChildIndex(this.btnOK, 0);
            this.Controls.SetChildIndex(this.btnCancel, 0);
            this.Controls.SetChildIndex(this.btn_minimize, 0);
            this.Controls.SetChildIndex(this.btn_maximize, 0);
            this.Controls.SetChildIndex(this.btn_close, 0);
            ((System.ComponentModel.ISupportInitialize)(this.btn_close)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_maximize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btn_minimize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnOK)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnCancel)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
