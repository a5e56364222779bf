/*
 * Draws a flat button entirely by itself, picking a background image from its enabled, pressed and
 * hovered state and laying the icon, caption, menu arrow and border over it. The mouse handlers
 * only update two flags and invalidate, and OnPaint reads those flags through StateImage on each
 * repaint. Layers are painted in a fixed order, each covering the earlier ones: back color,
 * BackgroundImage, state image or hover tint, icon, text, arrow, border.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SolvaVel.UILibrary.CustomControl
{
    /// <summary>
    /// 图片按钮：背景图按状态取 ImageNormal / ImageMouseHover / ImageMouseDown / ImageInactive（没有时取
    /// ImageNormal，再没有时用 BackgroundImage），图标 TitleIcon 按 ImageAlign 放置，标题 Title 按 TextAlign 放置。
    /// </summary>
    public class NDImageButton : Button
    {
        private Image m_ImageNormal;
        private Image m_ImageMouseHover;
        private Image m_ImageMouseDown;
        private Image m_ImageInactive;
        private Image m_TitleIcon;
        private string m_Title = string.Empty;
        private Color m_HoverColor = Color.Empty;
        private Color m_BorderColor = Color.Empty;
        private int m_BorderWidth;
        private bool m_IsGradient;
        private bool m_MenuVisible;
        private bool m_OffsetPressedContent;
        private bool m_StretchImage;
        private bool m_Hover;
        private bool m_Down;

        public NDImageButton()
        {
            // User painting with all work done in WM_PAINT means OnPaint draws everything, and
            // transparent back color support lets BackColor carry an alpha below 255, which
            // OnPaint checks.
            this.SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint, true);
            this.FlatStyle = FlatStyle.Flat;
            this.FlatAppearance.BorderSize = 0;
        }

        public Image ImageNormal { get { return m_ImageNormal; } set { m_ImageNormal = value; Invalidate(); } }
        public Image ImageMouseHover { get { return m_ImageMouseHover; } set { m_ImageMouseHover = value; Invalidate(); } }
        public Image ImageMouseDown { get { return m_ImageMouseDown; } set { m_ImageMouseDown = value; Invalidate(); } }
        public Image ImageInactive { get { return m_ImageInactive; } set { m_ImageInactive = value; Invalidate(); } }
        public Image TitleIcon { get { return m_TitleIcon; } set { m_TitleIcon = value; Invalidate(); } }
        public string Title { get { return m_Title; } set { m_Title = value; Invalidate(); } }
        public Color BackgroundColorOnMonseHover { get { return m_HoverColor; } set { m_HoverColor = value; } }
        public Color BorderColor { get { return m_BorderColor; } set { m_BorderColor = value; Invalidate(); } }
        public int BorderWidth { get { return m_BorderWidth; } set { m_BorderWidth = value; Invalidate(); } }
        public bool IsGradient { get { return m_IsGradient; } set { m_IsGradient = value; Invalidate(); } }
        /// <summary>
        /// 有菜单（ContextMenuStrip）时是否在右边画下拉箭头
        /// </summary>
        public bool MenuVisible { get { return m_MenuVisible; } set { m_MenuVisible = value; Invalidate(); } }
        /// <summary>
        /// 按下时内容是否向右下偏移一个像素
        /// </summary>
        public bool OffsetPressedContent { get { return m_OffsetPressedContent; } set { m_OffsetPressedContent = value; } }
        /// <summary>
        /// 背景图拉伸到整个按钮，否则按原大小居中
        /// </summary>
        public bool StretchImage { get { return m_StretchImage; } set { m_StretchImage = value; Invalidate(); } }

        protected override void OnMouseEnter(EventArgs e) { m_Hover = true; Invalidate(); base.OnMouseEnter(e); }
        /// <summary>
        /// Leaving also clears the pressed flag, so dragging out while pressed does not keep the
        /// pressed look.
        /// </summary>
        protected override void OnMouseLeave(EventArgs e) { m_Hover = false; m_Down = false; Invalidate(); base.OnMouseLeave(e); }
        /// <summary>
        /// Only the left button counts as a press; any other button clears it.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e) { m_Down = e.Button == MouseButtons.Left; Invalidate(); base.OnMouseDown(e); }
        protected override void OnMouseUp(MouseEventArgs e) { m_Down = false; Invalidate(); base.OnMouseUp(e); }

        /// <summary>
        /// Falls back step by step: disabled uses ImageInactive, pressed uses ImageMouseDown or
        /// else ImageMouseHover, hovered uses ImageMouseHover, and anything still null becomes
        /// ImageNormal, which may itself be null.
        /// </summary>
        private Image StateImage()
        {
            Image image = null;
            if (!this.Enabled)
            {
                image = m_ImageInactive;
            }
            else if (m_Down)
            {
                image = m_ImageMouseDown ?? m_ImageMouseHover;
            }
            else if (m_Hover)
            {
                image = m_ImageMouseHover;
            }
            return image ?? m_ImageNormal;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            if (this.Parent != null && this.BackColor.A < 255)
            {
                // 透明背景：先画父控件的背景
                this.InvokePaintBackground(this, e);
            }
            else
            {
                g.Clear(this.BackColor);
            }
            if (this.BackgroundImage != null)
            {
                // BackgroundImage is drawn at its own size, centered, beneath the state image: for
                // an 80 by 24 button and a 64 by 16 image it starts at (8, 4), and larger images
                // get negative offsets and are clipped.
                g.DrawImage(this.BackgroundImage, (this.Width - this.BackgroundImage.Width) / 2, (this.Height - this.BackgroundImage.Height) / 2, this.BackgroundImage.Width, this.BackgroundImage.Height);
            }
            Image state = StateImage();
            if (state != null)
            {
                if (m_StretchImage)
                {
                    g.DrawImage(state, this.ClientRectangle);
                }
                else
                {
                    g.DrawImage(state, (this.Width - state.Width) / 2, (this.Height - state.Height) / 2, state.Width, state.Height);
                }
            }
            else if (m_Hover && this.Enabled && !m_HoverColor.IsEmpty)
            {
                // The hover tint appears only when no state image was found; an alpha of 80 out of
                // 255 lets the background show through.
                using (Brush brush = new SolidBrush(Color.FromArgb(80, m_HoverColor)))
                {
                    g.FillRectangle(brush, this.ClientRectangle);
                }
            }
            // Icon and text are placed inside the client area less Padding.
            Rectangle content = new Rectangle(this.Padding.Left, this.Padding.Top, this.Width - this.Padding.Horizontal, this.Height - this.Padding.Vertical);
            if (m_Down && m_OffsetPressedContent)
            {
                // The pressed offset moves the icon and text one pixel right and down, while
                // images and border stay put.
                content.Offset(1, 1);
            }
            if (m_TitleIcon != null)
            {
                Point p = PriviZo.SDK.Utility.GraphicSupport.GetPointAligned(m_TitleIcon.Size, content.Location, content.Size, 0, 0, 0, 0, this.ImageAlign);
                g.DrawImage(m_TitleIcon, p.X, p.Y, m_TitleIcon.Width, m_TitleIcon.Height);
            }
            // An empty Title falls back to the control's Text.
            string text = string.IsNullOrEmpty(m_Title) ? this.Text : m_Title;
            PriviZo.SDK.Utility.GraphicSupport.WriteText(g, text, this.Font, this.Enabled, this.TextAlign, this.ForeColor, content.X, content.Y, content.Width, content.Height);
            if (m_MenuVisible && this.ContextMenuStrip != null)
            {
                // The arrow sits 10 pixels from the right edge and is centered vertically: for an
                // 80 by 24 button the triangle's corners are (67,10), (74,10) and (70,14).
                int x = this.Width - 10, y = this.Height / 2;
                g.FillPolygon(new SolidBrush(this.ForeColor), new[] { new Point(x - 3, y - 2), new Point(x + 4, y - 2), new Point(x, y + 2) });
            }
            if (m_BorderWidth > 0 && !m_BorderColor.IsEmpty)
            {
                using (Pen pen = new Pen(m_BorderColor, m_BorderWidth))
                {
                    // Width and height minus one put the right and bottom lines on the last
                    // visible pixel column and row.
                    g.DrawRectangle(pen, 0, 0, this.Width - 1, this.Height - 1);
                }
            }
        }
    }
}
