using System;
using System.Drawing;
using System.IO;
using System.Text;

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
                    count = fs.Read(bom, 0, bom.Length);
                }
            }
            catch
            {
                return Encoding.Default;
            }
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
                    return new Bitmap(image);
                }
            }
            catch
            {
                return null;
            }
        }
    }
}
