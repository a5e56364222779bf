/*
 * Loads a language file of key=value lines into a case-insensitive dictionary and hands out text
 * by key, falling back to the caller's default. GetInstance builds the file path from Resource's
 * language folder and current language and keeps one shared instance, which it replaces under a
 * lock whenever that path changes. Callers should therefore fetch the instance each time rather
 * than hold on to one.
 */
using System;
using System.Collections.Generic;
using System.IO;
using selmevio.ndWin32;

namespace MobileSyncGuide
{
    /// <summary>
    /// 语言包中的文字。语言包与 selmevio.ndWin32.Resource 读的相同（每行 "键=值"，空行和以 ' ; /
    /// 开头的行是注释，\n 表示换行）；GetInstance() 取当前界面语言的语言包。
    /// </summary>
    public class LanguageManager
    {
        private static LanguageManager m_Instance;
        private static readonly object m_Lock = new object();

        private readonly string m_File;
        private readonly Dictionary<string, string> m_Strings = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public LanguageManager(string langFile)
        {
            m_File = langFile;
            // A missing or empty path leaves the dictionary empty, so every GetString call returns
            // its default.
            if (string.IsNullOrEmpty(langFile) || !File.Exists(langFile))
            {
                return;
            }
            foreach (string raw in File.ReadAllLines(langFile, PriviZo.SDK.Utility.Common.CheckEncoding(langFile)))
            {
                string line = raw.Trim();
                int p = line.IndexOf('=');
                // The p <= 0 test drops lines without '=' and lines whose key would be empty, such
                // as "=abc".
                if (line.Length == 0 || line[0] == '\'' || line[0] == ';' || line[0] == '/' || p <= 0)
                {
                    continue;
                }
                string key = line.Substring(0, p).Trim();
                // When a key appears twice, the first line wins and later ones are ignored.
                if (!m_Strings.ContainsKey(key))
                {
                    // The literal \r\n is replaced before \n, because in the other order "\r\n"
                    // would leave a stray "\r" in front of the new line.
                    m_Strings.Add(key, line.Substring(p + 1).Trim().Replace("\\r\\n", Environment.NewLine).Replace("\\n", Environment.NewLine));
                }
            }
        }

        /// <summary>
        /// 当前界面语言（Resource.GetInstance().CurrentLang）的语言包；语言改变后重新读入
        /// </summary>
        public static LanguageManager GetInstance()
        {
            string file = Resource.LanguageFolder + Resource.GetInstance().CurrentLang + ".lang";
            lock (m_Lock)
            {
                if (m_Instance == null || m_Instance.m_File != file)
                {
                    m_Instance = new LanguageManager(file);
                }
                return m_Instance;
            }
        }

        /// <summary>
        /// key 的文字；语言包中没有时返回 defaultText
        /// </summary>
        public string GetString(string key, string defaultText)
        {
            string value;
            // A null key returns the default; other keys are trimmed, which matches the trimmed
            // keys the constructor stores.
            return key != null && m_Strings.TryGetValue(key.Trim(), out value) ? value : defaultText;
        }
    }
}
