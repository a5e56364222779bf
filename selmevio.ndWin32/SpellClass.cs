/*
 * Maps each character of a string either to itself or, for first-level GB2312 hanzi, to the
 * initial of its pinyin. Each character is encoded with code page 936 into a two-byte code. That
 * code is looked up in a sorted table of range starts, which pairs index by index with a 23-letter
 * string.
 */
using System;
using System.Text;

namespace selmevio.ndWin32
{
    /// <summary>
    /// MakeSpellCode 的拼写方式
    /// </summary>
    public enum SpellOptions
    {
        /// <summary>
        /// 每个汉字取拼音首字母
        /// </summary>
        ndSimple
    }

    /// <summary>
    /// 汉字转拼音首字母（GB2312 一级汉字按拼音排序，按区位码所在的范围取首字母）
    /// </summary>
    public static class SpellClass
    {
        /// <summary>
        /// 各首字母在 GB2312 中的起始区位码（高字节 × 256 + 低字节），与 Letters 一一对应
        /// </summary>
        private static readonly int[] AreaCodes =
        {
            0xB0A1, 0xB0C5, 0xB2C1, 0xB4EE, 0xB6EA, 0xB7A2, 0xB8C1, 0xB9FE, 0xBBF7, 0xBFA6, 0xC0AC,
            0xC2E8, 0xC4C3, 0xC5B6, 0xC5BE, 0xC6DA, 0xC8BB, 0xC8F6, 0xCBFA, 0xCDDA, 0xCEF4, 0xD1B9, 0xD4D1
        };

        /// <summary>
        /// I, U and V are absent, so the 23 letters match the 23 table entries.
        /// </summary>
        private const string Letters = "ABCDEFGHJKLMNOPQRSTWXYZ";

        /// <summary>
        /// 一级汉字的结束区位码
        /// </summary>
        private const int LastCode = 0xD7F9;

        /// <summary>
        /// ndSimple：每个一级汉字换成拼音首字母（大写），其它字符不变，如 "张三abc" 得 "ZSabc"
        /// </summary>
        public static string MakeSpellCode(string text, SpellOptions options)
        {
            if (string.IsNullOrEmpty(text))
            {
                return string.Empty;
            }
            // The output has one character per input char, so its length equals text.Length.
            Encoding gb2312 = Encoding.GetEncoding(936);
            StringBuilder sb = new StringBuilder(text.Length);
            foreach (char c in text)
            {
                sb.Append(FirstLetter(c, gb2312));
            }
            return sb.ToString();
        }

        private static char FirstLetter(char c, Encoding gb2312)
        {
            // ASCII passes through untouched.
            if (c < 0x80)
            {
                return c;
            }
            byte[] bytes = gb2312.GetBytes(new char[] { c });
            // A character the code page turns into a single byte, such as an unmappable one, is
            // returned unchanged.
            if (bytes.Length < 2)
            {
                return c;
            }
            // The high byte comes first: bytes 0xC1 and 0xA2 give 0xC1A2.
            int code = bytes[0] * 256 + bytes[1];
            if (code < AreaCodes[0] || code > LastCode)
            {
                return c;
            }
            int i = AreaCodes.Length - 1;
            // Walks down from the last range start to the first one that is not above code; the
            // range check above guarantees it stops by index 0. A code equal to AreaCodes[2] stops
            // at 2 and yields 'C'.
            while (code < AreaCodes[i])
            {
                i--;
            }
            return Letters[i];
        }
    }
}
