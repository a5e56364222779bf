/*
 * Loads UI strings from per-language files and serves them by key through one lazily created
 * instance. The constructor lists the available .lang files and then picks the starting language.
 * Assigning CurrentLang swaps in that language's whole key table, which GetString reads. A null or
 * unknown key returns an empty string instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using PriviZo.SDK.Utility;

namespace selmevio.ndWin32
{
    /// <summary>
    /// 界面语言包：程序目录 Language\ 下每个 "语言名.lang" 文件是一种语言（如 en-US.lang、zh-CN.lang），
    /// 每行 "键=值"，空行和以 ' ; / 开头的行是注释，值中的 \n 表示换行。
    /// 当前语言取程序设置 Settings.ini 中 [Config] Language；没有设置或没有该语言包时取系统界面语言，
    /// 仍没有时中文系统用 zh-CN，其余用 en-US。
    /// </summary>
    public class Resource
    {
        private static Resource m_Instance;
        private static readonly object m_Lock = new object();

        private readonly List<LangInfo> m_LangPack = new List<LangInfo>();
        private Dictionary<string, string> m_Strings = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private string m_CurrentLang = string.Empty;

        /// <summary>
        /// 语言包所在目录
        /// </summary>
        public static string LanguageFolder
        {
            get { return Folder.AppFolder + "Language\\"; }
        }

        private Resource()
        {
            // With no Language folder the list stays empty, every FindLang fails and the text
            // table is empty.
            if (Directory.Exists(LanguageFolder))
            {
                foreach (string file in Directory.GetFiles(LanguageFolder, "*.lang"))
                {
                    string name = Path.GetFileNameWithoutExtension(file);
                    m_LangPack.Add(new LangInfo(name, DisplayName(name)));
                }
            }
            // The fallback order is the saved setting, then the exact UI culture name such as
            // "zh-TW", then zh-CN or en-US by prefix. The last choice is used even if no such file
            // exists.
            string lang = IniClass.GetIniSectionKey("Config", "Language", Folder.AppFolder + "Settings.ini");
            if (FindLang(lang) == null)
            {
                lang = CultureInfo.CurrentUICulture.Name;
            }
            if (FindLang(lang) == null)
            {
                lang = CultureInfo.CurrentUICulture.Name.StartsWith("zh") ? "zh-CN" : "en-US";
            }
            CurrentLang = lang;
        }

        public static Resource GetInstance()
        {
            // The lock makes creation happen only once, even when the first calls come from
            // several threads. Later calls still take the lock.
            lock (m_Lock)
            {
                if (m_Instance == null)
                {
                    m_Instance = new Resource();
                }
                return m_Instance;
            }
        }

        /// <summary>
        /// 可选的语言
        /// </summary>
        public List<LangInfo> LangPack
        {
            get { return m_LangPack; }
        }

        /// <summary>
        /// 当前语言名，如 "en-US"；设置时读入该语言包
        /// </summary>
        public string CurrentLang
        {
            get { return m_CurrentLang; }
            set
            {
                LangInfo info = FindLang(value);
                // An unknown name leaves an empty table, so every GetString returns "" while
                // CurrentLang reports the name as given. A known name takes the pack's own
                // spelling, so setting "EN-us" stores "en-US" if that file exists.
                m_Strings = info == null ? new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase) : Load(LanguageFolder + info.LangName + ".lang");
                m_CurrentLang = info == null ? value : info.LangName;
            }
        }

        /// <summary>
        /// 当前语言中 key 的文字；没有这个键时返回空字符串
        /// </summary>
        public string GetString(string key)
        {
            string value;
            // The key is trimmed and matched ignoring case, so " ok " finds "OK".
            return key != null && m_Strings.TryGetValue(key.Trim(), out value) ? value : string.Empty;
        }

        private LangInfo FindLang(string name)
        {
            return m_LangPack.Find(l => string.Equals(l.LangName, name, StringComparison.OrdinalIgnoreCase));
        }

        private static string DisplayName(string name)
        {
            try
            {
                // A file name that is not a culture name makes CultureInfo throw an
                // ArgumentException-derived exception, and the file name itself is shown instead.
                return new CultureInfo(name).NativeName;
            }
            catch (ArgumentException)
            {
                return name;
            }
        }

        /// <summary>
        /// 读语言包；同一个键出现多次时取第一个
        /// </summary>
        private static Dictionary<string, string> Load(string file)
        {
            Dictionary<string, string> strings = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string raw in File.ReadAllLines(file, Common.CheckEncoding(file)))
            {
                string line = raw.Trim();
                // The line is trimmed first, so indented comments are also skipped.
                if (line.Length == 0 || line[0] == '\'' || line[0] == ';' || line[0] == '/')
                {
                    continue;
                }
                int p = line.IndexOf('=');
                // p <= 0 skips lines with no '=' or with an empty key.
                if (p <= 0)
                {
                    continue;
                }
                string key = line.Substring(0, p).Trim();
                if (!strings.ContainsKey(key))
                {
                    // "\r\n" is replaced before "\n". Otherwise its "\n" half would be replaced
                    // first, leaving a literal "\r". For example, "Msg=Line1\nLine2" gives two
                    // lines.
                    strings.Add(key, line.Substring(p + 1).Trim().Replace("\\r\\n", Environment.NewLine).Replace("\\n", Environment.NewLine));
                }
            }
            return strings;
        }
    }

    /// <summary>
    /// 一种界面语言：LangName 是语言名（语言包文件名），LangDisplayName 是显示给用户的名称
    /// </summary>
    public class LangInfo
    {
        public LangInfo(string langName, string langDisplayName)
        {
            LangName = langName;
            LangDisplayName = langDisplayName;
        }

        /// <summary>
        /// Private setters keep each LangInfo fixed after construction.
        /// </summary>
        public string LangName { get; private set; }

        public string LangDisplayName { get; private set; }
    }
}
