/*
 * Lets a list view drag its items onto windows outside the application by simulating the mouse.
 * When an item drag starts and EnableCustomDrop is set, it shows a 1x1 helper button on the parent
 * form, gives that button mouse capture and injects a left press on it, so the button receives the
 * moves and the release. On release it reads the caption and class of the window under the cursor
 * and raises FinishEvent if that window qualifies. FinishDropFile then runs DoDragDrop with a file
 * list, while a helper thread injects the clicks that complete the drop.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Runtime.InteropServices;

namespace selmevio.iPhone.PcSuite
{
    /// <summary>
    /// listview类，实现拖动文件到文件夹内的功能
    /// </summary>
    public class PowerListView : System.Windows.Forms.ListView
    {
        private const int WM_DROPFILES = 0x0233;
        /// <summary>
        /// True only between the helper button's mouse down and mouse up; while it is false, moves
        /// and releases are ignored.
        /// </summary>
        private bool EnableFindingWnd = false;
        //成员变量
        private WndInfo WindowInfo;
        /// <summary>
        /// Reset to false when each drag starts and set to true only for a RichEdit target;
        /// FinishDropFile reads it to choose Copy or Move.
        /// </summary>
        private Boolean IsCopy;

        public PowerListView() : base()
        {            
        }

        [DllImport("user32.dll")]
        public static extern void SetForegroundWindow(IntPtr hwnd);//此api可使窗口显示在最上方。

        /// <summary>
        /// The declarations below are plain user32 calls, used to read the cursor position, inject
        /// clicks, and identify the window under the cursor.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SendMessageA")]
        public static extern int SendMessage(IntPtr hwnd, int wMsg, int wParam, IntPtr lParam);

        //获取光标位置的api函数
        [DllImport("user32", CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern bool GetCursorPos(out Point lpPoint);

        [DllImport("user32.dll", CharSet = CharSet.Ansi)]
        private static extern void mouse_event(MouseEventFlag flags, int dx, int dy, uint data, UIntPtr extraInfo);

        [DllImport("user32.dll", CharSet = CharSet.Ansi)]
        private static extern bool SetCursorPos(int X, int Y);
        [DllImport("User32.dll", CharSet = CharSet.Ansi)]
        private static extern bool GetWindowRect(HandleRef hwnd, out RECT rect);

        #region 相关外部函数调用
        [DllImport("user32", SetLastError = true, CharSet = CharSet.Ansi)]
        public static extern int GetWindowText(int hWnd, StringBuilder lpString, int nMaxCount);

        [DllImport("user32", SetLastError = true, CharSet = CharSet.Ansi)]
        public static extern UInt32 RealGetWindowClass(Int32 hWnd, StringBuilder pszType, UInt32 cchType);

        [DllImport("user32", SetLastError = true, CharSet = CharSet.Ansi)]
        public static extern int WindowFromPoint(Point Point);

        #endregion

        /// <summary>
        /// Snapshot of a window returned by GetWndInfo and passed to FinishEvent handlers; the
        /// handle is stored as int.
        /// </summary>
        public struct WndInfo
        {
            public int hWnd;
            public string Caption;
            public string WndClassName;
        }

        /// <summary>
        /// The fields follow the Win32 RECT order, so GetWindowRect can fill them in screen
        /// coordinates.
        /// </summary>
        public struct RECT
        {
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;
            public RECT(int _left, int _top, int _right, int _bottom)
            {
                Left = _left; Top = _top; Right = _right; Bottom = _bottom;
            }

        }

        /// <summary>
        /// A window handle that is accepted as a drop target in addition to the caption and class
        /// checks in the mouse-up handler.
        /// </summary>
        public IntPtr MatchHandle;
        /// <summary>
        /// 条件传轮函数
        /// </summary>
        /// <param name="Info"></param>
        public delegate void FinishHander(WndInfo Info);
        /// <summary>
        /// 开始执行符合条件的函数。
        /// </summary>
        public event FinishHander FinishEvent;
        /// <summary>
        /// 当找到符合条件的函数时执行此函数。
        /// </summary>
        /// <param name="e">条件结构体</param>
        private void OnFinishEvent(WndInfo e)
        {
            // Runs on whatever thread delivered the mouse-up, which is the form's UI thread.
            if (FinishEvent != null)
            {
                FinishEvent(e);
            }
        }

        /// <summary>
        /// Reached through the left press that the item-drag handler injects, which switches on
        /// window finding for the rest of the press.
        /// </summary>
        private void btnForDropFile_MouseDown(object sender, MouseEventArgs e)
        {
            EnableFindingWnd = true;
            btnForDropFile.Location = new Point(0, 0);
        }
        /// <summary>
        /// Shared cursor position: set when the drag starts, updated on each move, used on release
        /// to find the target window, and read by the helper thread in MouserClick.
        /// </summary>
        Point CurrentPoint = new Point(0, 0);

        private void btnForDropFile_MouseMove(object sender, MouseEventArgs e)
        {
            if (EnableFindingWnd)
            {
                // GetCursorPos gives screen coordinates, which is what WindowFromPoint expects on
                // release.
                GetCursorPos(out CurrentPoint);                
            }
        }

        private void btnForDropFile_MouseUp(object sender, MouseEventArgs e)
        {
            // The cursor is restored and the button hidden on every release, even when no target
            // matched, so the next ItemDrag can pass its Visible check.
            this.Cursor = Cursors.Default;
            btnForDropFile.Visible = false;

            if (EnableFindingWnd)
            {
                EnableFindingWnd = false;
                WindowInfo = GetWndInfo(PowerListView.WindowFromPoint(CurrentPoint));//得到光标下窗口句柄和类名                 
                // A target qualifies by caption "FolderView", by a class name containing
                // "RichEdit" (for example "RichEdit20W"), or by a handle equal to MatchHandle; any
                // other window ends the drag silently.
                if (WindowInfo.Caption == "FolderView" || WindowInfo.WndClassName.IndexOf("RichEdit") != -1 || WindowInfo.hWnd == (int)MatchHandle)
                {
                    if (WindowInfo.WndClassName.IndexOf("RichEdit") != -1)
                    {
                        IsCopy = true;//当为粘贴框时是复制，其他均为移动
                    }
                    OnFinishEvent(WindowInfo);
                }
            }
            // Releases the capture taken when the drag started, so ordinary mouse input goes back
            // to the other controls.
            btnForDropFile.Capture = false; //改变自身的捕获状态，不再捕获            
        }

        /// <summary>
        /// When false, ItemDrag returns at once and no simulated drag takes place.
        /// </summary>
        public Boolean EnableCustomDrop;

        /// <summary>
        /// Created on the first drag and then reused; it stays null if the list view is not yet on
        /// a form.
        /// </summary>
        public Button btnForDropFile=null;
        private void PowerListView_ItemDrag(object sender, ItemDragEventArgs e)
        {
            // IsCopy is reset only after this check, so a disabled drag leaves the previous value
            // in place.
            if (EnableCustomDrop == false) return;
            IsCopy = false;
            if (btnForDropFile == null)
            {
                System.Windows.Forms.Form currentForm = this.FindForm();
                if (currentForm != null)
                {
                    // The button is 1x1 and hidden, so adding it to the form does not change the
                    // visible layout.
                    btnForDropFile = new Button();                    
                    btnForDropFile.MouseMove += new MouseEventHandler(btnForDropFile_MouseMove);
                    btnForDropFile.MouseDown += new MouseEventHandler(btnForDropFile_MouseDown);                   
                    btnForDropFile.MouseUp += new MouseEventHandler(btnForDropFile_MouseUp);              
                        btnForDropFile.Visible = false;
                    btnForDropFile.Size = new Size(1, 1);
                    currentForm.Controls.Add(btnForDropFile);
                }
            }
            // The Visible check prevents a second simulated drag while one is still in progress.
            if (btnForDropFile != null && btnForDropFile.Visible == false)
            {
                this.Cursor = Cursors.NoMove2D;//更改光标的样式
                btnForDropFile.Capture = true;
                btnForDropFile.Visible = true;             
                RECT rect;
                Point pt = new Point(0, 0);
                GetCursorPos(out CurrentPoint);//获取当前光标位置
                GetWindowRect(new HandleRef(this, btnForDropFile.Handle), out rect);
                // Centre of the button, found by averaging its edges; for example, Left 100 and
                // Right 101 give X = 100, which keeps the injected press inside a 1-pixel button.
                pt.X = (rect.Left + rect.Right) / 2;
                pt.Y = (rect.Top + rect.Bottom) / 2;
                // The cursor is moved onto the button only for the injected press and then put
                // back at the drag's start point; capture keeps later moves going to the button.
                SetCursorPos(pt.X, pt.Y);                
                mouse_event(MouseEventFlag.LeftDown,0, 0, 0, UIntPtr.Zero);                
                SetCursorPos(CurrentPoint.X, CurrentPoint.Y);                
            }  
        }

        /// <summary>
        /// 完成事件接口函数
        /// </summary>
        /// <param name="filelist"></param>
        public void FinishDropFile(object filelist)
        {             
            // The click thread is started first because DoDragDrop blocks until the drag ends, so
            // the clicks that finish the drop must come from another thread.
            new System.Threading.Thread(new System.Threading.ThreadStart(this.MouserClick)).Start(); 
            if (IsCopy)
            {
                // The effect offered depends on the target picked on release: Copy for a RichEdit
                // box, Move for any other target.
                this.DoDragDrop(new System.Windows.Forms.DataObject(DataFormats.FileDrop, filelist), DragDropEffects.Copy);
            }
            else
            {
                this.DoDragDrop(new System.Windows.Forms.DataObject(DataFormats.FileDrop, filelist), DragDropEffects.Move);
            }
        }

        private void MouserClick()
        {
            // The 0.2 s wait gives DoDragDrop time to start its drag loop before the clicks
            // arrive.
            System.Threading.Thread.Sleep(TimeSpan.FromSeconds(0.2));
            Application.DoEvents();
            // Releasing the button and then clicking again at the cursor position ends the drag
            // loop over the target window.
            mouse_event(MouseEventFlag.LeftUp, CurrentPoint.X, CurrentPoint.Y, 0, UIntPtr.Zero);
            mouse_event(MouseEventFlag.LeftDown, 0, 0, 0, UIntPtr.Zero);
            mouse_event(MouseEventFlag.LeftUp, 0, 0, 0, UIntPtr.Zero);
        }
        

        /// <summary>
        /// Values match the Win32 MOUSEEVENTF flags, so they can be passed to mouse_event directly.
        /// </summary>
        [Flags]
        private enum MouseEventFlag : uint
        {
            Move = 0x0001,
            LeftDown = 0x0002,
            LeftUp = 0x0004,
            RightDown = 0x0008,
            RightUp = 0x0010,
            MiddleDown = 0x0020,
            MiddleUp = 0x0040,
            XDown = 0x0080,
            XUp = 0x0100,
            Wheel = 0x0800,
            VirtualDesk = 0x4000,
            Absolute = 0x8000
        }



        /// <summary>
        /// Reuses one 256-character buffer, so a caption or class name longer than the buffer is
        /// cut short; a window with no text gives an empty caption.
        /// </summary>
        public WndInfo GetWndInfo(int hwnd)
        {

            StringBuilder nameBuilder = new StringBuilder(256);

            RECT rect = new RECT(0, 0, 0, 0);

            WndInfo Info;
            Info.hWnd = hwnd;
            PowerListView.GetWindowText(hwnd, nameBuilder, 256);
            Info.Caption = nameBuilder.ToString();
            // RealGetWindowClass overwrites the buffer, so the caption must be taken out before
            // this call.
            PowerListView.RealGetWindowClass(hwnd, nameBuilder, 256);
            Info.WndClassName = nameBuilder.ToString();
            return Info;
        }        
    }
}
