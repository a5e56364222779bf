/*
 * A PictureBox-derived button that swaps among three state pictures as the mouse enters, presses,
 * releases and leaves, paints the current picture itself and draws an optional caption on top. The
 * mouse overrides update the m_Hover and m_Down flags and call ShowStateImage, which assigns the
 * chosen picture through the Image property. That setter resizes the control when ndAutoSize is on
 * and invalidates it. OnPaint then draws m_Image according to SizeMode, handing m_Split to
 * ndGuiForm.DrawSplitImage in Normal and AutoSize modes, and draws LabelText last.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace selmevio.ndWin32
{
    /// <summary>
    /// 图片按钮：鼠标按下、悬停、离开时分别显示 MouseDownImage、MouseHoverImage、MouseLeaveImage，
    /// 图片按 ndGuiPositionData（左,上,右,下）九宫格拉伸到按钮大小，LabelText 画在图片上。
    /// </summary>
    public class ndPictureButton : PictureBox
    {
        /// <summary>
        /// Backs the hiding Image property: OnPaint draws this picture, and this class never
        /// assigns the base PictureBox's own image.
        /// </summary>
        private Image m_Image;
        private Image m_DownImage;
        private Image m_HoverImage;
        private Image m_LeaveImage;
        /// <summary>
        /// The four split offsets in ndGuiPositionData order; there are always four entries,
        /// because the setter builds a new array each time.
        /// </summary>
        private int[] m_Split = new int[4];
        private string m_LabelText = string.Empty;
        private Font m_LabelFont;
        private ContentAlignment m_LabelTextAlign = ContentAlignment.MiddleCenter;
        private Color m_LabelTextColor = Color.Black;
        private bool m_AutoSize = false;
        private bool m_Hover = false;
        private bool m_Down = false;

        public ndPictureButton()
        {
            this.DoubleBuffered = true;
        }

        public ndPictureButton(IContainer container) : this()
        {
            // Lets a designer container own the control, so it is disposed together with that
            // container.
            container.Add(this);
        }

        #region 属性

        /// <summary>
        /// 当前显示的图片
        /// </summary>
        [Category("PriviZo 属性"), DefaultValue(null)]
        public new Image Image
        {
            get { return m_Image; }
            set
            {
                m_Image = value;
                ResetSize();
                Invalidate();
            }
        }

        [Category("PriviZo 属性"), Description("鼠标按下时显示的图片"), DefaultValue(null)]
        public Image MouseDownImage
        {
            get { return m_DownImage; }
            set
            {
                m_DownImage = value;
                // Takes effect at once if the button is already in this state; for example,
                // setting MouseLeaveImage while the pointer is outside makes it the shown Image.
                ShowStateImage();
            }
        }

        [Category("PriviZo 属性"), Description("鼠标悬停时显示的图片"), DefaultValue(null)]
        public Image MouseHoverImage
        {
            get { return m_HoverImage; }
            set
            {
                m_HoverImage = value;
                ShowStateImage();
            }
        }

        [Category("PriviZo 属性"), Description("鼠标离开时显示的图片"), DefaultValue(null)]
        public Image MouseLeaveImage
        {
            get { return m_LeaveImage; }
            set
            {
                m_LeaveImage = value;
                ShowStateImage();
            }
        }

        /// <summary>
        /// 图片的切割位置（左,上,右,下），四角保持原大小
        /// </summary>
        [Category("PriviZo 属性")]
        public string ndGuiPositionData
        {
            get { return string.Join(",", Array.ConvertAll(m_Split, i => i.ToString())); }
            set
            {
                // Parses up to four comma-separated ints. " 4, 6 ,x" gives [4,6,0,0]: Trim drops
                // the spaces, a failed TryParse leaves 0, and missing entries stay 0. Parts past
                // the fourth are ignored, and null yields all zeros.
                int[] split = new int[4];
                string[] parts = (value ?? string.Empty).Split(',');
                for (int i = 0; i < 4 && i < parts.Length; i++)
                {
                    int.TryParse(parts[i].Trim(), out split[i]);
                }
                m_Split = split;
                Invalidate();
            }
        }

        [Category("PriviZo 属性"), Description("按钮上的文字")]
        public string LabelText
        {
            get { return m_LabelText; }
            set
            {
                m_LabelText = value ?? string.Empty;
                Invalidate();
            }
        }

        [Category("PriviZo 属性")]
        public Font LabelFont
        {
            // Falls back to the control's Font while unset, so assigning null makes the caption
            // follow Font again.
            get { return m_LabelFont ?? this.Font; }
            set
            {
                m_LabelFont = value;
                Invalidate();
            }
        }

        [Category("PriviZo 属性"), DefaultValue(ContentAlignment.MiddleCenter)]
        public ContentAlignment LabelTextAlign
        {
            get { return m_LabelTextAlign; }
            set
            {
                m_LabelTextAlign = value;
                Invalidate();
            }
        }

        [Category("PriviZo 属性")]
        public Color LabelTextColor
        {
            get { return m_LabelTextColor; }
            set
            {
                m_LabelTextColor = value;
                Invalidate();
            }
        }

        /// <summary>
        /// 是否按图片大小调整按钮大小
        /// </summary>
        [Category("PriviZo 属性"), DefaultValue(false)]
        public bool ndAutoSize
        {
            get { return m_AutoSize; }
            set
            {
                m_AutoSize = value;
                ResetSize();
            }
        }

        #endregion

        /// <summary>
        /// Only ever sets Size from the image; turning ndAutoSize off or clearing Image leaves the
        /// current size as it is.
        /// </summary>
        private void ResetSize()
        {
            if (m_AutoSize && m_Image != null)
            {
                this.Size = m_Image.Size;
            }
        }

        /// <summary>
        /// 按鼠标状态换图片；该状态没有图片时保留当前图片
        /// </summary>
        private void ShowStateImage()
        {
            // Pressed beats hover, and hover beats leave. If the chosen state has no picture, the
            // shown one stays: pressing with no MouseDownImage keeps the hover picture up.
            // Assigning through Image rather than m_Image also resizes and repaints.
            Image image = m_Down ? m_DownImage : (m_Hover ? m_HoverImage : m_LeaveImage);
            if (image != null)
            {
                this.Image = image;
            }
        }

        protected override void OnMouseEnter(EventArgs e)
        {
            m_Hover = true;
            ShowStateImage();
            base.OnMouseEnter(e);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            m_Hover = false;
            // Leaving clears m_Down too, so a press dragged off the control shows the leave
            // picture.
            m_Down = false;
            ShowStateImage();
            base.OnMouseLeave(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            // Only the left button switches to the pressed picture, but OnMouseUp clears m_Down
            // for any button.
            if (e.Button == MouseButtons.Left)
            {
                m_Down = true;
                ShowStateImage();
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            m_Down = false;
            // Hover is recomputed from the release point, so releasing outside the client area
            // shows the leave picture rather than the hover one.
            m_Hover = this.ClientRectangle.Contains(e.Location);
            ShowStateImage();
            base.OnMouseUp(e);
        }

        protected override void OnEnabledChanged(EventArgs e)
        {
            base.OnEnabledChanged(e);
            // Repaints so the caption switches to or from SystemColors.GrayText; the pictures
            // themselves are drawn unchanged while disabled.
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs pe)
        {
            if (m_Image != null)
            {
                if (this.SizeMode == PictureBoxSizeMode.Normal || this.SizeMode == PictureBoxSizeMode.AutoSize)
                {
                    ndGuiForm.DrawSplitImage(pe.Graphics, m_Image, this.ClientRectangle, m_Split);
                }
                else if (this.SizeMode == PictureBoxSizeMode.CenterImage)
                {
                    // Drawn at natural size and centred: a 60x20 image in a 100x40 control lands
                    // at (20,10), while a larger image gets negative offsets and is cropped
                    // evenly.
                    pe.Graphics.DrawImage(m_Image, (this.Width - m_Image.Width) / 2, (this.Height - m_Image.Height) / 2, m_Image.Width, m_Image.Height);
                }
                else
                {
                    // StretchImage, Zoom and any other mode fill the whole client area, so Zoom
                    // does not keep the aspect ratio here.
                    pe.Graphics.DrawImage(m_Image, this.ClientRectangle);
                }
            }
            if (m_LabelText.Length > 0)
            {
                Color color = this.Enabled ? m_LabelTextColor : SystemColors.GrayText;
                TextRenderer.DrawText(pe.Graphics, m_LabelText, this.LabelFont, this.ClientRectangle, color, TextFlags(m_LabelTextAlign));
            }
            // Runs after the custom drawing, so the control's Paint handlers draw over the picture
            // and caption.
            base.OnPaint(pe);
        }

        private static TextFormatFlags TextFlags(ContentAlignment align)
        {
            // Always one line, cut with an ellipsis when too wide; MiddleCenter and any unlisted
            // value fall to the centred default.
            TextFormatFlags flags = TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis;
            switch (align)
            {
                case ContentAlignment.TopLeft: return flags | TextFormatFlags.Top | TextFormatFlags.Left;
                case ContentAlignment.TopCenter: return flags | TextFormatFlags.Top | TextFormatFlags.HorizontalCenter;
                case ContentAlignment.TopRight: return flags | TextFormatFlags.Top | TextFormatFlags.Right;
                case ContentAlignment.MiddleLeft: return flags | TextFormatFlags.VerticalCenter | TextFormatFlags.Left;
                case ContentAlignment.MiddleRight: return flags | TextFormatFlags.VerticalCenter | TextFormatFlags.Right;
                case ContentAlignment.BottomLeft: return flags | TextFormatFlags.Bottom | TextFormatFlags.Left;
                case ContentAlignment.BottomCenter: return flags | TextFormatFlags.Bottom | TextFormatFlags.HorizontalCenter;
                case ContentAlignment.BottomRight: return flags | TextFormatFlags.Bottom | TextFormatFlags.Right;
                default: return flags | TextFormatFlags.VerticalCenter | TextFormatFlags.HorizontalCenter;
            }
        }
    }
}
