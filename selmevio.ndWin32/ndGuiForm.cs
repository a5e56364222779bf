/*
 * Base class for borderless skinned forms. It paints a background image as nine stretched cells
 * set by four split numbers and runs a fixed chain of virtual setup steps when the form loads. It
 * also lets a subclass veto closing and moves the window when the left button is dragged on its
 * own surface. The image and the split numbers are read on every background paint, so changing
 * either one calls Invalidate.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace selmevio.ndWin32
{
    /// <summary>
    /// 皮肤窗体：无边框，背景 ndGuiBackground 按 ndSplit（Width1,Height1,Width2,Height2）九宫格拉伸绘制，
    /// 按住空白处可拖动。Load 时依次调用 InitControls、SetInterface、SetSkinInterface、BeforeFormShow，
    /// 关闭前调用 BeforeFormClose。名为 btn_close、btn_minimize、btn_exit 的子控件没有自己的处理时，
    /// 分别关闭、最小化、关闭窗体。
    /// </summary>
    public class ndGuiForm : Form
    {
        private Image m_Background;
        /// <summary>
        /// Always four values: left width, top height, right width and bottom height. All zero
        /// means one cell stretched over the whole client area.
        /// </summary>
        private int[] m_Split = new int[4];
        /// <summary>
        /// The client point where the drag started. Moving the form by the cursor's offset from
        /// this point keeps it under the cursor.
        /// </summary>
        private Point m_DragStart;
        private bool m_Dragging;

        public ndGuiForm()
        {
            this.FormBorderStyle = FormBorderStyle.None;
            // Double buffering reduces flicker, and ResizeRedraw repaints the whole stretched
            // background on every size change.
            this.DoubleBuffered = true;
            this.ResizeRedraw = true;
        }

        /// <summary>
        /// 窗体背景图片
        /// </summary>
        [Category("PriviZo 属性"), Description("窗体背景图片"), DefaultValue(null)]
        public Image ndGuiBackground
        {
            get { return m_Background; }
            set
            {
                m_Background = value;
                Invalidate();
            }
        }

        /// <summary>
        /// 背景图片的切割位置，如 "140,60,20,55"：左、上边保留的宽高和右、下边保留的宽高
        /// </summary>
        [Category("PriviZo 属性"), Description("背景图片的切割位置（Width1,Height1,Width2,Height2）")]
        public string ndSplit
        {
            get { return string.Join(",", Array.ConvertAll(m_Split, i => i.ToString())); }
            set
            {
                int[] split = new int[4];
                // Parsing is lenient: missing or non-numeric parts become 0 and extra parts are
                // ignored. So "140,60" gives 140,60,0,0, and null gives all zeros.
                string[] parts = (value ?? string.Empty).Split(',');
                for (int i = 0; i < 4 && i < parts.Length; i++)
                {
                    int.TryParse(parts[i].Trim(), out split[i]);
                }
                m_Split = split;
                Invalidate();
            }
        }

        #region 子类重写的步骤

        /// <summary>
        /// Load 时最先调用：创建和填充控件
        /// </summary>
        protected virtual void InitControls()
        {
        }

        /// <summary>
        /// InitControls 之后调用：设置界面文字
        /// </summary>
        protected virtual void SetInterface()
        {
        }

        /// <summary>
        /// SetInterface 之后调用：设置皮肤图片
        /// </summary>
        protected virtual void SetSkinInterface()
        {
        }

        /// <summary>
        /// 前三步之后、Load 事件之前调用
        /// </summary>
        protected virtual void BeforeFormShow()
        {
        }

        /// <summary>
        /// 窗体关闭前调用，置 pblnCancelClose 为 true 则不关闭
        /// </summary>
        protected virtual void BeforeFormClose(ref bool pblnCancelClose)
        {
        }

        #endregion

        /// <summary>
        /// 给名为 btn_close、btn_minimize、btn_exit 的子控件接上关闭和最小化
        /// </summary>
        protected virtual void SetTitleButtons()
        {
            // Only the first control found with each name, searched through all nested children,
            // gets the handler; a missing name is skipped.
            WireButton("btn_close", delegate { this.Close(); });
            WireButton("btn_exit", delegate { this.Close(); });
            WireButton("btn_minimize", delegate { this.WindowState = FormWindowState.Minimized; });
        }

        private void WireButton(string name, EventHandler handler)
        {
            Control[] found = this.Controls.Find(name, true);
            if (found.Length > 0)
            {
                found[0].Click += handler;
            }
        }

        protected override void OnLoad(EventArgs e)
        {
            // Setup is skipped in the designer, so subclass init code does not run there. The
            // order matters: text and skin are applied to the controls InitControls created, title
            // buttons are wired after that, and base.OnLoad raises the Load event last.
            if (!this.DesignMode)
            {
                InitControls();
                SetInterface();
                SetSkinInterface();
                SetTitleButtons();
                BeforeFormShow();
            }
            base.OnLoad(e);
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // Starts from the current Cancel, so an earlier veto stands unless the subclass clears
            // it; the FormClosing event then sees the result.
            bool cancel = e.Cancel;
            BeforeFormClose(ref cancel);
            e.Cancel = cancel;
            base.OnFormClosing(e);
        }

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            // The base fills with BackColor first, so areas the image leaves uncovered or
            // transparent show that colour.
            base.OnPaintBackground(e);
            if (m_Background != null)
            {
                DrawSplitImage(e.Graphics, m_Background, this.ClientRectangle, m_Split);
            }
        }

        /// <summary>
        /// 九宫格绘制：四角保持原大小，四边单向拉伸，中间双向拉伸。
        /// The ImageAttributes overload is used because libgdiplus ignores the scaling of the plain
        /// source-rectangle overload.
        /// </summary>
        public static void DrawSplitImage(Graphics g, Image image, Rectangle bounds, int[] split)
        {
            using (ImageAttributes attributes = new ImageAttributes())
            {
                // The TileFlipXY wrap mode makes sampling past a cell's source edge mirror the
                // image instead of fading out, which keeps seams between stretched cells from
                // showing.
                attributes.SetWrapMode(WrapMode.TileFlipXY);
                DrawSplitImage(g, image, bounds, split, attributes);
            }
        }

        private static void DrawSplitImage(Graphics g, Image image, Rectangle bounds, int[] split, ImageAttributes attributes)
        {
            int w1 = split[0], h1 = split[1], w2 = split[2], h2 = split[3];
            // xs and ys are the cell edges on the form; sx and sy are the matching edges in the
            // image. Example: image 200×100, split 20,10,30,15, client 400×300. Columns 0–20,
            // 20–370 and 370–400 take image columns 0–20, 20–170 and 170–200. Rows 0–10, 10–285
            // and 285–300 take image rows 0–10, 10–85 and 85–100.
            int[] xs = { bounds.Left, bounds.Left + w1, bounds.Right - w2, bounds.Right };
            int[] ys = { bounds.Top, bounds.Top + h1, bounds.Bottom - h2, bounds.Bottom };
            int[] sx = { 0, w1, image.Width - w2, image.Width };
            int[] sy = { 0, h1, image.Height - h2, image.Height };
            for (int i = 0; i < 3; i++)
            {
                for (int j = 0; j < 3; j++)
                {
                    Rectangle dest = Rectangle.FromLTRB(xs[i], ys[j], xs[i + 1], ys[j + 1]);
                    Rectangle source = Rectangle.FromLTRB(sx[i], sy[j], sx[i + 1], sy[j + 1]);
                    // Empty or inverted cells are not drawn. This happens with a split of 0 on one
                    // side, or a form narrower than w1 + w2.
                    if (dest.Width > 0 && dest.Height > 0 && source.Width > 0 && source.Height > 0)
                    {
                        g.DrawImage(image, dest, source.X, source.Y, source.Width, source.Height, GraphicsUnit.Pixel, attributes);
                    }
                }
            }
        }

        #region 拖动窗体

        protected override void OnMouseDown(MouseEventArgs e)
        {
            // The base runs first, so MouseDown handlers fire before dragging starts. Only presses
            // on the form's own surface reach here, since child controls receive their own mouse
            // events. A maximized or minimized form is not dragged.
            base.OnMouseDown(e);
            if (e.Button == MouseButtons.Left && this.WindowState == FormWindowState.Normal)
            {
                m_Dragging = true;
                m_DragStart = e.Location;
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (m_Dragging)
            {
                // e is in client coordinates, which move with the form. Pressed at (50,10), a move
                // to (60,15) shifts the form 10 right and 5 down, after which the cursor is at
                // client (50,10) again.
                this.Location = new Point(this.Left + e.X - m_DragStart.X, this.Top + e.Y - m_DragStart.Y);
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            // Cleared after the MouseUp event, on any button release.
            m_Dragging = false;
        }

        #endregion
    }
}
