/*
 * Holds four public integer fields that callers read and set directly.
 */
using Microsoft.Win32;

namespace WindowsCommon
{
    public class PassInfo
    {
        public int dwType;
        public int hWnd;
        public int dwID;
        public int dwDWORD;

        /// <summary>
        /// Leaves every field at zero.
        /// </summary>
        public PassInfo()
        {
        }
    }
}
