/*
 * Gives a borderless form a skinned background and lets the user move it by its title area or
 * resize it from the bottom-right corner. A press records the mouse position and form size and
 * decides which drag it starts, mouse moves act on that choice, and release ends both. Painting
 * draws the skin, then the icon, then lets base painting and Paint handlers draw on top.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SolvaVel.UILibrary.CustomControl
{
    /// <summary>
    /// 皮肤窗体：无边框，SkinBackgroundImage 按 SkinImageReserveRect（左,上,右,下 不拉伸的边）九宫格绘制；
    /// 在 TitleAreaRect 内按住鼠标可拖动窗体，IsResizable 时可拖动右下角改变大小，IsDrawIcon 时在标题区画图标。
    /// </summary>
    public class CustomForm : Form
    {
        /// <summary>
        /// Side, in pixels, of the square corner zone that starts a resize.
        /// </summary>
        private const int GripSize = 8;
        private Image m_SkinBackgroundImage;
        private Padding m_SkinImageReserveRect = Padding.Empty;
        private Rectangle m_TitleAreaRect = Rectangle.Empty;
        private bool m_IsDrawIcon = true;
        private bool m_IsResizable = true;
        private Point m_DragStart;
        private Size m_SizeStart;
        private bool m_Moving;
        private bool m_Resizing;

        public CustomForm()
        {
            this.FormBorderStyle = FormBorderStyle.None;
            this.DoubleBuffered = true;
            // The split skin depends on the whole size, so a resize repaints everything rather
            // than only the newly exposed strip.
            this.SetStyle(ControlStyles.ResizeRedraw, true);
        }

        [Category("Skin")]
        public Image SkinBackgroundImage
        {
            get { return m_SkinBackgroundImage; }
            set { m_SkinBackgroundImage = value; Invalidate(); }
        }

        [Category("Skin")]
        public Padding SkinImageReserveRect
        {
            get { return m_SkinImageReserveRect; }
            set { m_SkinImageReserveRect = value; Invalidate(); }
        }

        [Category("Skin")]
        public Rectangle TitleAreaRect
        {
            get { return m_TitleAreaRect; }
            set { m_TitleAreaRect = value; }
        }

        [Category("Skin"), DefaultValue(true)]
        public bool IsDrawIcon
        {
            get { return m_IsDrawIcon; }
            set { m_IsDrawIcon = value; Invalidate(); }
        }

        [Category("Skin"), DefaultValue(true)]
        public bool IsResizable
        {
            get { return m_IsResizable; }
            set { m_IsResizable = value; }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (m_SkinBackgroundImage != null)
            {
                Padding r = m_SkinImageReserveRect;
                selmevio.ndWin32.ndGuiForm.DrawSplitImage(e.Graphics, m_SkinBackgroundImage, this.ClientRectangle, new[] { r.Left, r.Top, r.Right, r.Bottom });
            }
            if (m_IsDrawIcon && this.Icon != null)
            {
                // Drawn at 16 by 16 pixels, 4 pixels in from the title area's top-left corner.
                e.Graphics.DrawIcon(this.Icon, new Rectangle(m_TitleAreaRect.Left + 4, m_TitleAreaRect.Top + 4, 16, 16));
            }
            base.OnPaint(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left)
            {
                return;
            }
            // Screen coordinates are used because the form itself moves during a drag, which would
            // shift client coordinates under the mouse.
            m_DragStart = Control.MousePosition;
            m_SizeStart = this.Size;
            // The corner wins over the title area: in a 400 by 300 client, a press at (395, 295)
            // resizes even if the title area covers that point. An empty TitleAreaRect contains no
            // point, so the form then cannot be moved.
            m_Resizing = m_IsResizable && e.X >= this.ClientSize.Width - GripSize && e.Y >= this.ClientSize.Height - GripSize;
            m_Moving = !m_Resizing && m_TitleAreaRect.Contains(e.Location);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            Point now = Control.MousePosition;
            if (m_Moving)
            {
                this.Location = new Point(this.Location.X + now.X - m_DragStart.X, this.Location.Y + now.Y - m_DragStart.Y);
                // Moving is incremental, so the start point follows the mouse after each step.
                m_DragStart = now;
            }
            else if (m_Resizing)
            {
                // Resizing measures from the press, not from the last step: starting at 400 by 300
                // and moving 20 right and 10 down gives 420 by 310.
                this.Size = new Size(m_SizeStart.Width + now.X - m_DragStart.X, m_SizeStart.Height + now.Y - m_DragStart.Y);
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            m_Moving = false;
            m_Resizing = false;
        }
    }
}
