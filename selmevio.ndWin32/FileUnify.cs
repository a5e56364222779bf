/*
 * Turns byte counts into short size text and picks a list colour from a file's extension, using
 * two stateless static helpers.
 */
using System;
using System.Drawing;
using System.IO;

namespace selmevio.ndWin32
{
    /// <summary>
    /// 文件列表的统一显示：大小的写法和文件名的颜色
    /// </summary>
    public static class FileUnify
    {
        /// <summary>
        /// 大小的显示文字，如 "512 bytes"、"2.42 MB"
        /// </summary>
        public static string GetSize(long fileSize)
        {
            if (fileSize < 1024)
            {
                return string.Format("{0} bytes", fileSize);
            }
            // The boundaries are inclusive, so exactly 1048576 bytes prints as "1024.00 KB" and
            // 1073741824 bytes as "1024.00 MB". Negative sizes fall into the bytes branch. F2
            // rounds to two places and uses the current culture's decimal mark.
            if (fileSize <= 1048576)
            {
                return string.Format("{0:F2} KB", fileSize / 1024.0);
            }
            if (fileSize <= 1073741824)
            {
                return string.Format("{0:F2} MB", fileSize / 1024.0 / 1024);
            }
            return string.Format("{0:F2} GB", fileSize / 1024.0 / 1024 / 1024);
        }

        /// <summary>
        /// 文件名的颜色：能装到手机上的安装包（.cab、.zip、.rar）为蓝色，其余为窗口文字颜色
        /// </summary>
        public static Color GetColor(string fileName)
        {
            // A null name becomes empty, which has an empty extension, so it gets the default
            // colour. Matching ignores case, so "SETUP.CAB" is blue.
            switch (Path.GetExtension(fileName ?? string.Empty).ToLower())
            {
                case ".cab":
                case ".zip":
                case ".rar":
                    return Color.Blue;
                default:
                    return SystemColors.WindowText;
            }
        }
    }
}
