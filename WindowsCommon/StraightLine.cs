/*
 * Draws one separator line through the middle of the control, either horizontal or vertical, in
 * ForeColor with LineWidth as the pen width. Each property setter invalidates the control so the
 * line is redrawn at once. ResizeRedraw repaints it when the control's size changes.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WindowsCommon
{
    /// <summary>
    /// 分隔线：在控件中间画一条 ForeColor 颜色、LineWidth 粗细的横线或竖线
    /// </summary>
    public class StraightLine : Control
    {
        /// <summary>
        /// 线的方向
        /// </summary>
        public enum StraightLineStyle
        {
            Horizontal,
            Vertical
        }

        private StraightLineStyle lineStyle = StraightLineStyle.Horizontal;
        private int lineWidth = 1;

        public StraightLine()
        {
            // UserPaint with AllPaintingInWmPaint lets OnPaint do all the drawing.
            // SupportsTransparentBackColor allows a transparent BackColor behind the line.
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.ResizeRedraw, true);
            // The control is neither selectable nor a tab stop, so focus passes over the line.
            SetStyle(ControlStyles.Selectable, false);
            TabStop = false;
        }

        [DefaultValue(StraightLineStyle.Horizontal)]
        public StraightLineStyle LineStyle
        {
            get { return lineStyle; }
            set { lineStyle = value; Invalidate(); }
        }

        [DefaultValue(1)]
        public int LineWidth
        {
            get { return lineWidth; }
            set { lineWidth = value; Invalidate(); }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            using (Pen pen = new Pen(ForeColor, lineWidth))
            {
                if (lineStyle == StraightLineStyle.Horizontal)
                {
                    // Integer division centres the line; with Height 5 it is drawn at y = 2.
                    e.Graphics.DrawLine(pen, 0, Height / 2, Width, Height / 2);
                }
                else
                {
                    e.Graphics.DrawLine(pen, Width / 2, 0, Width / 2, Height);
                }
            }
        }
    }
}
