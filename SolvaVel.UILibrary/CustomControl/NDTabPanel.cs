/*
 * Draws a one-pixel frame around a panel in BorderColor, leaving a gap in the top edge where the
 * current tab joins it; no frame is drawn while BorderColor is empty.
 */
using System.Drawing;
using System.Windows.Forms;

namespace SolvaVel.UILibrary.CustomControl
{
    /// <summary>
    /// 标签页的内容面板：边框为 BorderColor，TabLocation 是与当前标签相接、不画边框的一段（相对面板顶边）。
    /// </summary>
    public class NDTabPanel : Panel
    {
        private Color m_BorderColor = Color.Empty;
        private Rectangle m_TabLocation = Rectangle.Empty;

        public NDTabPanel()
        {
            this.DoubleBuffered = true;
            this.ResizeRedraw = true;
        }

        public Color BorderColor
        {
            get { return m_BorderColor; }
            set { m_BorderColor = value; Invalidate(); }
        }

        public Rectangle TabLocation
        {
            get { return m_TabLocation; }
            set { m_TabLocation = value; Invalidate(); }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (m_BorderColor.IsEmpty)
            {
                return;
            }
            using (Pen pen = new Pen(m_BorderColor))
            {
                int right = this.Width - 1, bottom = this.Height - 1;
                e.Graphics.DrawLine(pen, 0, 0, 0, bottom);
                e.Graphics.DrawLine(pen, 0, bottom, right, bottom);
                e.Graphics.DrawLine(pen, right, 0, right, bottom);
                // The top edge is split at the tab: with a width of 300 and TabLocation at x 20
                // with width 80, the lines run from 0 to 20 and from 100 to 299. An empty
                // TabLocation leaves no gap.
                e.Graphics.DrawLine(pen, 0, 0, m_TabLocation.Left, 0);
                e.Graphics.DrawLine(pen, m_TabLocation.Right, 0, right, 0);
            }
        }
    }
}
