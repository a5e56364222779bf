/*
 * Reads and writes INI files by loading all lines into a list and finding a section header, then a
 * key line between that header and the next header. Reads change nothing. Each write rewrites the
 * whole file in the encoding detected from it. Only the first section with a given name is
 * searched, and keys match ignoring case.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using PriviZo.SDK.Utility;

namespace selmevio.ndWin32
{
    /// <summary>
    /// INI 文件读写（托管实现）：节名和键名不分大小写，值去掉首尾空格，以 ; 开头的行是注释。
    /// </summary>
    public static class IniClass
    {
        /// <summary>
        /// 读取 [section] 中 key 的值；文件、节或键不存在时返回空字符串
        /// </summary>
        public static string GetIniSectionKey(string section, string key, string file)
        {
            List<string> lines = ReadLines(file);
            int index = FindKey(lines, section, key);
            if (index < 0)
            {
                return string.Empty;
            }
            string line = lines[index];
            // The value is everything after the first '=', so "Path=a=b" returns "a=b".
            return line.Substring(line.IndexOf('=') + 1).Trim();
        }

        /// <summary>
        /// 写入 [section] 中 key 的值：有这个键时替换，没有时加在节的末尾，没有节时加在文件末尾
        /// </summary>
        public static void SetIniSectionKey(string section, string key, string value, string file)
        {
            // The encoding is detected before the lines are read; a new file is written with
            // Encoding.Default.
            Encoding encoding = File.Exists(file) ? Common.CheckEncoding(file) : Encoding.Default;
            List<string> lines = ReadLines(file);
            string entry = key + "=" + value;
            int index = FindKey(lines, section, key);
            if (index >= 0)
            {
                // Replaces the whole line, so the key's old spelling, spacing and any trailing
                // text all become exactly key=value.
                lines[index] = entry;
            }
            else
            {
                int start = FindSection(lines, section);
                if (start < 0)
                {
                    // A missing section is appended at the end. For a missing file, the list
                    // starts empty and File.WriteAllLines creates the file.
                    lines.Add("[" + section + "]");
                    lines.Add(entry);
                }
                else
                {
                    int end = start + 1;
                    while (end < lines.Count && !IsSection(lines[end]))
                    {
                        end++;
                    }
                    // The entry goes after the section's last non-empty line.
                    while (end > start + 1 && lines[end - 1].Trim().Length == 0)
                    {
                        end--;
                    }
                    // Example: for lines "[A]", "a=1", "", "[B]" and a new key b, end stops at
                    // "[B]" (index 3), then backs over the blank line to 2. So "b=2" lands after
                    // "a=1", keeping the blank line before "[B]".
                    lines.Insert(end, entry);
                }
            }
            File.WriteAllLines(file, lines.ToArray(), encoding);
        }

        /// <summary>
        /// 文件中的全部节名，以 \0 分隔；文件不存在时返回空字符串
        /// </summary>
        public static string GetIniAllSection(string file)
        {
            List<string> names = new List<string>();
            foreach (string line in ReadLines(file))
            {
                if (IsSection(line))
                {
                    names.Add(SectionName(line));
                }
            }
            // Each header adds a name, so a repeated section appears twice; with no sections the
            // result is an empty string.
            return string.Join("\0", names.ToArray());
        }

        private static List<string> ReadLines(string file)
        {
            // A missing file reads as no lines, so lookups return empty and a write starts a new
            // file.
            if (!File.Exists(file))
            {
                return new List<string>();
            }
            return new List<string>(File.ReadAllLines(file, Common.CheckEncoding(file)));
        }

        private static bool IsSection(string line)
        {
            string s = line.Trim();
            return s.StartsWith("[") && s.EndsWith("]");
        }

        private static string SectionName(string line)
        {
            string s = line.Trim();
            // Strips the brackets and the inner spaces: "[ Config ]" gives "Config".
            return s.Substring(1, s.Length - 2).Trim();
        }

        private static int FindSection(List<string> lines, string section)
        {
            for (int i = 0; i < lines.Count; i++)
            {
                if (IsSection(lines[i]) && string.Equals(SectionName(lines[i]), section.Trim(), StringComparison.OrdinalIgnoreCase))
                {
                    return i;
                }
            }
            return -1;
        }

        private static int FindKey(List<string> lines, string section, string key)
        {
            int start = FindSection(lines, section);
            if (start < 0)
            {
                return -1;
            }
            for (int i = start + 1; i < lines.Count && !IsSection(lines[i]); i++)
            {
                string line = lines[i].Trim();
                int p = line.IndexOf('=');
                // p > 0 skips lines with no '=' or with '=' first. Lines starting with ';' count
                // as comments even when they contain a key.
                if (p > 0 && !line.StartsWith(";") && string.Equals(line.Substring(0, p).Trim(), key.Trim(), StringComparison.OrdinalIgnoreCase))
                {
                    return i;
                }
            }
            return -1;
        }
    }
}
