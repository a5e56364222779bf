/*
 * Reads a file's version string and compares version strings numerically, segment by segment.
 * CompareVersion splits both strings on dots and commas and compares the leading digits of each
 * segment. Missing segments count as zero, so "2.1" equals "2.1.0".
 */
using System;
using System.Diagnostics;

namespace WindowsComputer
{
    /// <summary>
    /// 电脑上的文件
    /// </summary>
    public static class FileComputer
    {
        /// <summary>
        /// 程序文件的文件版本；没有版本信息或读取失败时返回空字符串
        /// </summary>
        public static string GetAppVersion(string fileName)
        {
            try
            {
                string version = FileVersionInfo.GetVersionInfo(fileName).FileVersion;
                return version == null ? string.Empty : version.Trim();
            }
            catch
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// 比较两个版本号，逐段按数字比较（"2.0.10" 比 "2.0.9" 新，缺的段当作 0，段之间用 . 或 , 分隔）
        /// </summary>
        /// <returns>version 不比 target 旧（新于或等于）时返回 true</returns>
        public static bool CompareVersion(string version, string target)
        {
            string[] a = Split(version);
            string[] b = Split(target);
            for (int i = 0; i < Math.Max(a.Length, b.Length); i++)
            {
                long x = i < a.Length ? Number(a[i]) : 0;
                long y = i < b.Length ? Number(b[i]) : 0;
                if (x != y)
                {
                    // The first differing segment decides. "2.0.10" against "2.0.9" differs at
                    // index 2, and 10 > 9 gives true.
                    return x > y;
                }
            }
            // Equal versions count as not older.
            return true;
        }

        private static string[] Split(string version)
        {
            // Empty segments are dropped, so "2..1" reads as "2.1", and a null version has no
            // segments and so compares as all zeros.
            return (version ?? string.Empty).Split(new char[] { '.', ',' }, StringSplitOptions.RemoveEmptyEntries);
        }

        /// <summary>
        /// 一段版本号开头的数字，没有数字时为 0
        /// </summary>
        private static long Number(string part)
        {
            part = part.Trim();
            int n = 0;
            // At most 18 digits are taken, which keeps long.Parse within range. Trailing text is
            // ignored, so "3beta" reads as 3.
            while (n < part.Length && n < 18 && part[n] >= '0' && part[n] <= '9')
            {
                n++;
            }
            return n == 0 ? 0 : long.Parse(part.Substring(0, n));
        }
    }
}
