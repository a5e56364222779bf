/*
 * Windows Forms utilities that share no state. They detect encoding from a byte-order mark,
 * replace characters Windows forbids in file names, load an image without keeping its file open
 * and format sizes for people. They also open a URL with a fallback to xdg-open and toggle
 * ListView column sorts. ListViewSort installs a fresh private ListViewColumnSorter on each call
 * and reads the previous sorter's column and order to choose the new direction.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace PriviZo.SDK.Utility
{
    /// <summary>
    /// 通用方法：文本文件编码、合法文件名、不锁定文件地读取图片
    /// </summary>
    public static class Common
    {
        /// <summary>
        /// 按文件开头的字节顺序标记判断编码：EF BB BF 为 UTF-8，FF FE 为 Unicode，FE FF 为
        /// BigEndianUnicode；没有标记或读不了文件时为 Encoding.Default。
        /// </summary>
        public static Encoding CheckEncoding(string file)
        {
            byte[] bom = new byte[3];
            int count;
            try
            {
                using (FileStream fs = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                {
                    // Up to three bytes are read; count guards short files, whose unfilled buffer
                    // bytes are zero and must not be taken for a mark.
                    count = fs.Read(bom, 0, bom.Length);
                }
            }
            catch
            {
                return Encoding.Default;
            }
            // UTF-8 needs all three mark bytes, so a file holding only EF BB falls to
            // Encoding.Default.
            if (count >= 3 && bom[0] == 0xEF && bom[1] == 0xBB && bom[2] == 0xBF)
            {
                return Encoding.UTF8;
            }
            if (count >= 2 && bom[0] == 0xFF && bom[1] == 0xFE)
            {
                return Encoding.Unicode;
            }
            if (count >= 2 && bom[0] == 0xFE && bom[1] == 0xFF)
            {
                return Encoding.BigEndianUnicode;
            }
            return Encoding.Default;
        }

        /// <summary>
        /// 把 Windows 文件名中不允许的字符 \ / : * ? " &lt; &gt; | 和制表、换行符换成下划线
        /// </summary>
        public static string GetLegalWinName(string name)
        {
            if (string.IsNullOrEmpty(name))
            {
                return string.Empty;
            }
            StringBuilder sb = new StringBuilder(name);
            // Each forbidden character is replaced in place in turn; the length is unchanged, so
            // "a:b?.txt" becomes "a_b_.txt".
            foreach (char c in "\\/:*?\"<>|\t\n\r")
            {
                sb.Replace(c, '_');
            }
            return sb.ToString();
        }

        /// <summary>
        /// 读出图片后立即关闭文件，文件不被锁定；不能读时返回 null
        /// </summary>
        public static Image GetImageFormFile(string file)
        {
            try
            {
                using (FileStream fs = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                using (Image image = Image.FromStream(fs))
                {
                    // Image.FromStream needs its stream for the image's lifetime, so the pixels
                    // are copied into a new Bitmap before both the image and the file are
                    // disposed; the caller owns the returned copy and must dispose it.
                    return new Bitmap(image);
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// 文件大小：1023 为 "1023 bytes"，1536 为 "1.50 KB"，再往上为 MB、GB
        /// </summary>
        public static string FormatFileSize(long fileSize)
        {
            if (fileSize < 1024)
            {
                return string.Format("{0} bytes", fileSize);
            }
            string[] units = { "KB", "MB", "GB" };
            double size = fileSize / 1024.0;
            int i = 0;
            // Divides by 1024 until the value is under 1024 or GB is reached: 1048576 gives "1.00
            // MB", and 5 TB stays in GB as "5120.00 GB".
            while (size >= 1024 && i < units.Length - 1)
            {
                size /= 1024;
                i++;
            }
            return string.Format("{0:F2} {1}", size, units[i]);
        }

        /// <summary>
        /// 打开网址；Process.Start 打不开时（Mono 下抛 Win32Exception）交给 xdg-open
        /// </summary>
        public static void OpenUrl(string url)
        {
            try
            {
                System.Diagnostics.Process.Start(url);
            }
            catch (System.ComponentModel.Win32Exception)
            {
                // The URL is quoted as one argument; if xdg-open cannot start either, its
                // exception reaches the caller, as do exceptions other than Win32Exception from
                // the first attempt.
                System.Diagnostics.Process.Start("xdg-open", "\"" + url + "\"");
            }
        }

        /// <summary>
        /// 按一列排序列表；同一列再排一次就反过来，所以连排两次保持原来的顺序。isNumber 时按该列
        /// 单元格 Tag 中的数（没有时为 -1）比较，否则按文字比较。
        /// </summary>
        public static void ListViewSort(int column, ListView lv, bool isNumber)
        {
            ListViewColumnSorter sorter = lv.ListViewItemSorter as ListViewColumnSorter;
            // Descending only when the same column was last sorted ascending; a new column, or a
            // sorter of another type, starts ascending.
            SortOrder order = sorter != null && sorter.Column == column && sorter.Order == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending;
            lv.ListViewItemSorter = new ListViewColumnSorter { Column = column, Order = order, IsNumber = isNumber };
            lv.Sort();
        }

        private class ListViewColumnSorter : System.Collections.IComparer
        {
            public int Column;
            public SortOrder Order;
            public bool IsNumber;

            public int Compare(object x, object y)
            {
                ListViewItem.ListViewSubItem a = Cell(x), b = Cell(y);
                // Convert.ToInt64 throws for a Tag it cannot convert; text comparison uses the
                // current culture.
                int result = IsNumber ? Convert.ToInt64(a.Tag ?? -1L).CompareTo(Convert.ToInt64(b.Tag ?? -1L)) : string.Compare(a.Text, b.Text, StringComparison.CurrentCulture);
                return Order == SortOrder.Descending ? -result : result;
            }

            private ListViewItem.ListViewSubItem Cell(object item)
            {
                ListViewItem lvi = (ListViewItem)item;
                // An item with fewer cells than Column compares as an empty cell: text "" and,
                // with no Tag, -1.
                return Column < lvi.SubItems.Count ? lvi.SubItems[Column] : new ListViewItem.ListViewSubItem();
            }
        }
    }
}
