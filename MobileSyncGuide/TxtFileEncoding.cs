/*
 * Detects a text file's encoding from its byte-order mark and otherwise returns a fallback, which
 * the one-argument overloads set to Encoding.Default. The path overloads open a shared read-only
 * stream and pass it to the stream overload. That overload reads up to four leading bytes, matches
 * them against the UTF-16 big-endian, UTF-16 little-endian and UTF-8 marks, and restores the
 * stream position. A file without one of these marks gets the fallback whatever its content.
 */
using System;
using System.Text;
using System.IO;

namespace MobileSyncGuide
{
    /// <summary>
    /// 获取文件编码类型
    /// </summary>
    public class TxtFileEncoding
    {
        #region 构造函数
        public TxtFileEncoding()
        {
        }
        #endregion

        #region GetEncoding 获取文本文件的编码类型
        /// <summary>
        /// 给定文件的路径，读取文件的二进制数据，判断文件的编码类型
        /// </summary>
        /// <param name="fileName">文件路径</param>
        /// <returns>文件的编码类型</returns>
        public static System.Text.Encoding GetEncoding(string fileName)
        {
            return GetEncoding(fileName, System.Text.Encoding.Default);
        }

        /// <summary>
        /// 通过给定的文件流，判断文件的编码类型
        /// </summary>
        /// <param name="stream">文件流</param>
        /// <returns>文件的编码类型</returns>
        public static System.Text.Encoding GetEncoding(FileStream stream)
        {
            return GetEncoding(stream, System.Text.Encoding.Default);
        }

        /// <summary>
        /// 给定文件的路径，读取文件的二进制数据，判断文件的编码类型
        /// </summary>
        /// <param name="fileName">文件路径</param>
        /// <param name="defaultEncoding">默认编码类型</param>
        /// <returns>文件的编码类型</returns>
        public static System.Text.Encoding GetEncoding(string fileName, System.Text.Encoding defaultEncoding)
        {
            // The file is opened for reading only and shared, so read-only or open files can be inspected.
            FileStream fs = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
            System.Text.Encoding targetEncoding = GetEncoding(fs, defaultEncoding);
            fs.Close();
            return targetEncoding;
        }

        /// <summary>
        /// 通过给定的文件流，判断文件的编码类型
        /// </summary>
        /// <param name="stream">文件流</param>
        /// <param name="defaultEncoding">默认编码类型</param>
        /// <returns>文件的编码类型</returns>
        public static System.Text.Encoding GetEncoding(FileStream stream, System.Text.Encoding defaultEncoding)
        {
            System.Text.Encoding targetEncoding = defaultEncoding;
            // A null stream or one shorter than two bytes returns the fallback unchanged.
            if (stream != null && stream.Length >= 2)
            {
                byte byte1 = 0;
                byte byte2 = 0;
                byte byte3 = 0;
                byte byte4 = 0;
                // The caller's position is saved and restored below, so reading the header does
                // not move the stream.
                long origPos = stream.Position;
                stream.Seek(0, SeekOrigin.Begin);

                int nByte = stream.ReadByte();
                // ReadByte gives -1 at end of stream, which Convert.ToByte would reject, so it is
                // mapped to 0.
                byte1 = Convert.ToByte((nByte == -1) ? 0 : nByte);
                byte2 = Convert.ToByte(stream.ReadByte());
                // Bytes past the end stay 0, so a two-byte file FF FE still matches UTF-16 LE,
                // while the UTF-8 mark needs all three bytes.
                if (stream.Length >= 3)
                {
                    byte3 = Convert.ToByte(stream.ReadByte());
                }
                if (stream.Length >= 4)
                {
                    byte4 = Convert.ToByte(stream.ReadByte());
                }
                if (byte1 == 0xfe && byte2 == 0xff)//UnicodeBe
                {
                    targetEncoding = Encoding.BigEndianUnicode;
                }
                // FF FE followed by a third byte of FF is not taken as UTF-16 LE and falls through
                // to the fallback.
                if (byte1 == 0xff && byte2 == 0xfe && byte3 != 0xff)//Unicode
                {
                    targetEncoding = Encoding.Unicode;
                }
                if (byte1 == 0xef && byte2 == 0xbb && byte3 == 0xbf)//UTF8
                {
                    targetEncoding=Encoding.UTF8;
                }
                stream.Seek(origPos, SeekOrigin.Begin);
            }
            return targetEncoding;
        }
        #endregion
    }
}
