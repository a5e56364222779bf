/*
 * Flashes a window's title bar and taskbar button through the user32 FlashWindowEx function.
 * FlashWindowEx fills the native FLASHWINFO structure and calls the import. A missing library or
 * entry point becomes a false result.
 */
using System;
using System.Runtime.InteropServices;

namespace WindowsComputer
{
    /// <summary>
    /// 电脑上的窗口操作
    /// </summary>
    public static class Window
    {
        /// <summary>
        /// Sequential layout keeps the fields in the order the native structure expects.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        private struct FLASHWINFO
        {
            public uint cbSize;
            public IntPtr hwnd;
            public uint dwFlags;
            public uint uCount;
            public uint dwTimeout;
        }

        /// <summary>
        /// 标题栏和任务栏按钮一起闪烁
        /// </summary>
        private const uint FLASHW_ALL = 3;

        [DllImport("user32.dll", EntryPoint = "FlashWindowEx")]
        private static extern bool NativeFlashWindowEx(ref FLASHWINFO pwfi);

        /// <summary>
        /// 让窗口闪烁 count 次以提醒用户；没有 user32 的系统（Mono 下的 Linux）上不闪烁，返回 false
        /// </summary>
        public static bool FlashWindowEx(IntPtr hWnd, int count)
        {
            FLASHWINFO info = new FLASHWINFO();
            // The native function requires the structure's size in cbSize, so it is taken from the
            // marshalled size of the struct.
            info.cbSize = (uint)Marshal.SizeOf(typeof(FLASHWINFO));
            info.hwnd = hWnd;
            info.dwFlags = FLASHW_ALL;
            info.uCount = (uint)count;
            // A timeout of zero uses the default flash rate.
            info.dwTimeout = 0;
            try
            {
                return NativeFlashWindowEx(ref info);
            }
            catch (DllNotFoundException)
            {
                return false;
            }
            catch (EntryPointNotFoundException)
            {
                return false;
            }
        }
    }
}
