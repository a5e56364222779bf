/*
 * Extends the skinned borderless form with three picture title buttons, skin presets for two kinds
 * of window, helpers that build buttons, Esc-to-close and an optional bottom-right resize grip.
 * The constructor creates the title buttons and their Click handlers. Later, the base form's Load
 * sequence calls the overridden SetTitleButtons, which shows the buttons and lines them up. The
 * skin presets load images by name through MyResourceDLL and write them into the inherited
 * background and the buttons. A left press inside the grip starts a resize and is kept from the
 * base, so the window is resized rather than dragged.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using PriviZo.Windows.Controls;

namespace selmevio.ndWin32
{
    /// <summary>
    /// 带标题按钮的皮肤窗体：btn_close 关闭，btn_maximize 最大化/还原，btn_minimize 最小化。
    /// 按钮的显示跟随 CloseBox、MaximizeBox、MinimizeBox；SetButton 为 true 时 Load 时把显示的按钮
    /// 从 btn_close 起向左排成一行。ndGuiPositionData 是背景的切割位置（左,上,右,下）。
    /// </summary>
    public class GuiBaseForm : ndGuiForm
    {
        /// <summary>
        /// 右下角可拖动改变大小的范围
        /// </summary>
        private const int GripSize = 8;

        /// <summary>
        /// Created in the constructor, so they already exist when a subclass's InitControls runs;
        /// subclasses may restyle or move them.
        /// </summary>
        protected ndPictureButton btn_close;
        protected ndPictureButton btn_maximize;
        protected ndPictureButton btn_minimize;

        private bool m_CloseBox = true;
        private bool m_SetButton = true;
        private bool m_PressEscCanClose = true;
        private bool m_Resizeable = false;
        /// <summary>
        /// Set only by a left press inside the grip and cleared on every mouse up. While it is set,
        /// mouse moves resize the form instead of passing to the base drag.
        /// </summary>
        private bool m_Resizing = false;
        /// <summary>
        /// The screen position of the press and the form size at that moment. Each move computes
        /// the new size from these, so the size depends only on the cursor's total travel.
        /// </summary>
        private Point m_ResizeStart;
        private Size m_SizeStart;

        public GuiBaseForm()
        {
            // The second argument is the gap from the client's right edge to the button's left
            // edge. The values 31, 52 and 73 place three 21-pixel buttons side by side, with close
            // rightmost. The buttons use the client width at construction time and are anchored
            // top-right, so they follow later width changes.
            btn_close = NewTitleButton("btn_close", 31);
            btn_maximize = NewTitleButton("btn_maximize", 52);
            btn_minimize = NewTitleButton("btn_minimize", 73);
            btn_close.Click += delegate { this.Close(); };
            // Toggles between maximized and normal; from minimized, a click goes to maximized.
            btn_maximize.Click += delegate
            {
                this.WindowState = this.WindowState == FormWindowState.Maximized ? FormWindowState.Normal : FormWindowState.Maximized;
            };
            btn_minimize.Click += delegate { this.WindowState = FormWindowState.Minimized; };
        }

        /// <summary>
        /// 标题按钮用皮肤中的 close、minimize 图片（按下 _d、悬停 _h、平时无后缀），maximize 为 true 时也设最大化按钮
        /// </summary>
        protected void SetTitleButtonImages(bool maximize)
        {
            SetButtonImages(btn_close, "close");
            SetButtonImages(btn_minimize, "minimize");
            if (maximize)
            {
                SetButtonImages(btn_maximize, "maximize");
            }
        }

        /// <summary>
        /// 白色小窗体（背景 background_white_small）的皮肤：buttons 用 button 图片，标题按钮用皮肤图片，
        /// 窗体按背景的形状裁剪，改变大小时重新裁剪
        /// </summary>
        protected void SetDialogSkin(params ndButton[] buttons)
        {
            // The background must be set before the first cut below, because the region is built
            // from ndGuiBackground.
            this.ndGuiBackground = MyResourceDLL.GetImage("background_white_small");
            foreach (ndButton button in buttons)
            {
                button.ndImageMouseDown = MyResourceDLL.GetImage("button_d");
                button.ndImageMouseHover = MyResourceDLL.GetImage("button_h");
                button.ndImageMouseLeave = MyResourceDLL.GetImage("button");
            }
            SetTitleButtonImages(false);
            // Cuts once now for the current size, then again after each Resize.
            CutToBackground(this, EventArgs.Empty);
            this.Resize += CutToBackground;
        }

        private void CutToBackground(object sender, EventArgs e)
        {
            // The region is rebuilt only here, so a background set afterwards is not used for the
            // region until the next Resize.
            BitmapRegion.CreateControlRegion(this, this.ndGuiBackground);
        }

        /// <summary>
        /// 列表窗体（背景 bgr_white）的皮肤：buttons 中的 btn_exit 用 button 图片，其余用 button1 图片；
        /// 标题按钮用皮肤图片，maximize 为 true 时也设最大化按钮
        /// </summary>
        protected void SetListSkin(bool maximize, params ndPictureButton[] buttons)
        {
            this.ndGuiBackground = MyResourceDLL.GetImage("bgr_white");
            foreach (ndPictureButton button in buttons)
            {
                // Only a button named "btn_exit" gets the "button" images; every other button,
                // named or not, gets "button1".
                SetButtonImages(button, button.Name == "btn_exit" ? "button" : "button1");
            }
            SetTitleButtonImages(maximize);
        }

        /// <summary>
        /// 列表窗体按钮栏上的按钮：文字取自语言包的 key
        /// </summary>
        protected void AddButton(Control panel, string name, string key, EventHandler click)
        {
            // A plain WinForms Button rather than a skinned one. AutoSize lets the language-pack
            // text set its width, and its position is left to the panel. An unknown key gives
            // empty text, because Resource.GetString returns an empty string in that case.
            Button button = new Button();
            button.Name = name;
            button.Text = Resource.GetInstance().GetString(key);
            button.AutoSize = true;
            button.Click += click;
            panel.Controls.Add(button);
        }

        /// <summary>
        /// 白色小窗体上的文字按钮
        /// </summary>
        protected void InitButton(ndButton button, string name, Point location, Size size)
        {
            button.Name = name;
            button.BackColor = Color.Transparent;
            button.Location = location;
            button.Size = size;
            button.ndAutoSize = false;
            button.ndSplit = "3,3,3,3";
            button.ndTextAlign = ContentAlignment.MiddleCenter;
            button.ndTextColor = Color.White;
            button.TabStop = false;
        }

        /// <summary>
        /// 列表窗体上的图片按钮
        /// </summary>
        protected void InitButton(ndPictureButton button, string name, Point location, Size size)
        {
            button.Location = location;
            button.Name = name;
            button.ndGuiPositionData = "20,9,20,9";
            button.Size = size;
        }

        private static void SetButtonImages(ndPictureButton button, string name)
        {
            // For example, the name "close" loads "close_d", "close_h" and "close".
            button.MouseDownImage = MyResourceDLL.GetImage(name + "_d");
            button.MouseHoverImage = MyResourceDLL.GetImage(name + "_h");
            button.MouseLeaveImage = MyResourceDLL.GetImage(name);
        }

        private ndPictureButton NewTitleButton(string name, int right)
        {
            ndPictureButton button = new ndPictureButton();
            button.Name = name;
            button.Size = new Size(21, 21);
            // The button is a fixed 21×21 at the top edge. For example, a client width of 400 and
            // right 31 gives Left 369.
            button.Location = new Point(this.ClientSize.Width - right, 0);
            button.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            button.BackColor = Color.Transparent;
            button.TabStop = false;
            // Added to Controls here, so every derived form has the three title buttons as
            // children even while they are hidden.
            this.Controls.Add(button);
            return button;
        }

        #region 属性

        /// <summary>
        /// 背景图片的切割位置，如 "185,70,39,73"（与 ndSplit 相同）
        /// </summary>
        [Category("PriviZo 属性"), Description("背景图片的切割位置（左,上,右,下）")]
        public string ndGuiPositionData
        {
            // Alias of the inherited ndSplit; both names read and write the same four numbers.
            get { return ndSplit; }
            set { ndSplit = value; }
        }

        /// <summary>
        /// 是否显示关闭按钮
        /// </summary>
        [Category("PriviZo 属性"), DefaultValue(true)]
        public bool CloseBox
        {
            get { return m_CloseBox; }
            set { m_CloseBox = value; }
        }

        /// <summary>
        /// 为 false 时标题按钮的显示和位置由子类自己设置
        /// </summary>
        [Category("PriviZo 属性"), DefaultValue(true)]
        public bool SetButton
        {
            get { return m_SetButton; }
            set { m_SetButton = value; }
        }

        /// <summary>
        /// 按 Esc 是否关闭窗体
        /// </summary>
        [Category("PriviZo 属性"), DefaultValue(true)]
        public bool PressEscCanClose
        {
            get { return m_PressEscCanClose; }
            set { m_PressEscCanClose = value; }
        }

        /// <summary>
        /// 是否可以拖动右下角改变窗体大小
        /// </summary>
        [Category("PriviZo 属性"), DefaultValue(false)]
        public bool Resizeable
        {
            get { return m_Resizeable; }
            set { m_Resizeable = value; }
        }

        #endregion

        /// <summary>
        /// 窗体底部的按钮：固定在窗体右下角，窗体改变大小时跟着移动
        /// </summary>
        public void AddToControl(Control control)
        {
            // Only sets the anchor; the control must already be placed in a container, because
            // this method does not add it.
            control.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
        }

        /// <summary>
        /// 标题按钮已在构造时接好；这里按 CloseBox、MaximizeBox、MinimizeBox 显示，按窗体的实际宽度从右上角起排列
        /// </summary>
        protected override void SetTitleButtons()
        {
            // Does not call the base, so ndGuiForm's name-based wiring is not applied. Each title
            // button keeps only the single Click handler from the constructor.
            if (!m_SetButton)
            {
                return;
            }
            btn_close.Visible = m_CloseBox;
            btn_maximize.Visible = this.MaximizeBox;
            btn_minimize.Visible = this.MinimizeBox;
            // Close sits 10 pixels in from the right edge, and each visible button is placed
            // directly left of the previous one; a hidden button leaves no gap. With client width
            // 400, close goes to 369, maximize to 348 and minimize to 327. With close hidden,
            // right starts at close's Right (390), so maximize goes to 369.
            btn_close.Left = this.ClientSize.Width - btn_close.Width - 10;
            int right = btn_close.Visible ? btn_close.Left : btn_close.Right;
            if (btn_maximize.Visible)
            {
                btn_maximize.Left = right - btn_maximize.Width;
                right = btn_maximize.Left;
            }
            if (btn_minimize.Visible)
            {
                btn_minimize.Left = right - btn_minimize.Width;
            }
        }

        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            // Returning true marks Esc as handled, so the key goes no further. With
            // PressEscCanClose false, the key passes on to the base.
            if (keyData == Keys.Escape && m_PressEscCanClose)
            {
                this.Close();
                return true;
            }
            return base.ProcessCmdKey(ref msg, keyData);
        }

        #region 改变大小

        private bool InGrip(Point p)
        {
            // The grip is the bottom-right GripSize square of the client area. It is active only
            // when Resizeable is true and the window is neither maximized nor minimized. For
            // example, a 400×300 client needs X ≥ 392 and Y ≥ 292.
            return m_Resizeable && this.WindowState == FormWindowState.Normal
                && p.X >= this.ClientSize.Width - GripSize && p.Y >= this.ClientSize.Height - GripSize;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            // Returning without calling the base stops ndGuiForm from starting a window drag for
            // the same press, and skips the MouseDown event for it.
            if (e.Button == MouseButtons.Left && InGrip(e.Location))
            {
                m_Resizing = true;
                m_ResizeStart = this.PointToScreen(e.Location);
                m_SizeStart = this.Size;
                return;
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (m_Resizing)
            {
                Point p = this.PointToScreen(e.Location);
                // The new size is the start size plus the total cursor travel. Starting at 400×300
                // with the cursor at screen (500,400), a move to (520,390) gives 420×290. Moves
                // during a resize don't reach the base, so there is no drag and no MouseMove
                // event.
                this.Size = new Size(m_SizeStart.Width + p.X - m_ResizeStart.X, m_SizeStart.Height + p.Y - m_ResizeStart.Y);
                return;
            }
            if (m_Resizeable)
            {
                // The cursor is managed only when Resizeable is true; otherwise it is left as it
                // is.
                this.Cursor = InGrip(e.Location) ? Cursors.SizeNWSE : Cursors.Default;
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            // Cleared on every button release, whichever button it is and wherever the press
            // started.
            m_Resizing = false;
            base.OnMouseUp(e);
        }

        #endregion
    }
}
