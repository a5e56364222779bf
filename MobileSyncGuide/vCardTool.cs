/*
 * Models one contact card as an ordered list of property lines in an item collection, and every
 * typed property reads or rewrites the matching line by name, so those lines are the only store of
 * data. ParseString replaces the whole list from text: it unfolds continuation lines and keeps the
 * lines of the first card. ToVCardString wraps each item's own text between fixed BEGIN, VERSION
 * 2.1 and END lines. The phone, address and e-mail collections are built lazily over this instance
 * and are dropped on every parse, so the next access builds fresh ones.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Text;

namespace MobileSyncGuide
{
    /// <summary>
    /// 一张 vCard（联系人名片）：按行保存在 Items 中，属性读写对应的行。
    /// ToFile 写成 vCard 2.1（Windows Mobile 的“存储为 vCard 2.1”）：非 ASCII 文字和多行文字用
    /// QUOTED-PRINTABLE（UTF-8）编码，照片为 BASE64 的 JPEG。Parse 读 vCard 2.1 和 3.0 文件。
    /// </summary>
    [Serializable]
    public class vCardTool
    {
        /// <summary>
        /// ParseString replaces this list rather than clearing it, so a reference taken from Items
        /// before a parse keeps pointing at the old lines.
        /// </summary>
        private ItemCollection m_pItems = new ItemCollection();
        /// <summary>
        /// Built on first access to PhoneNumbers and set back to null by ParseString; the address
        /// and e-mail fields below follow the same rule.
        /// </summary>
        private PhoneNumberCollection m_pPhoneNumbers;
        private DeliveryAddressCollection m_pAddresses;
        private EmailAddressCollection m_pEmailAddresses;

        public ItemCollection Items
        {
            get { return m_pItems; }
        }

        #region 属性

        /// <summary>
        /// 姓名（N）
        /// </summary>
        public Name Name
        {
            get
            {
                // Only the first N line is read; a value of "Smith;John" gives LastName Smith,
                // FirstName John and empty remaining parts.
                Item item = m_pItems.GetFirst("N");
                return item == null ? null : Name.Parse(item.Value);
            }
            // A null Name passes null to SetValue; otherwise the five parts are joined with ';'.
            set { m_pItems.SetValue("N", value == null ? null : value.ToValueString()); }
        }

        /// <summary>
        /// 显示名（FN）
        /// </summary>
        public string FormattedName
        {
            get { return GetValue("FN"); }
            set { m_pItems.SetValue("FN", value); }
        }

        public string NickName
        {
            get { return GetValue("NICKNAME"); }
            set { m_pItems.SetValue("NICKNAME", value); }
        }

        /// <summary>
        /// 单位（ORG），各部分以 ';' 分隔
        /// </summary>
        public string Organization
        {
            get { return GetValue("ORG"); }
            set { m_pItems.SetValue("ORG", value); }
        }

        public string Title
        {
            get { return GetValue("TITLE"); }
            set { m_pItems.SetValue("TITLE", value); }
        }

        public string NoteText
        {
            get { return GetValue("NOTE"); }
            set { m_pItems.SetValue("NOTE", value); }
        }

        public string Category
        {
            get { return GetValue("CATEGORIES"); }
            set { m_pItems.SetValue("CATEGORIES", value); }
        }

        /// <summary>
        /// 生日（BDAY）；没有时为 DateTime.MinValue
        /// </summary>
        public DateTime BirthDate
        {
            get
            {
                // A missing BDAY gives DateTime.MinValue, which the setter below treats as
                // "clear", so the two round-trip.
                string value = GetValue("BDAY");
                if (value == null)
                {
                    return DateTime.MinValue;
                }
                DateTime date;
                // Exact formats cover date-only and date-time forms, with and without separators;
                // "19800315" matches yyyyMMdd and gives 15 March 1980. Anything else falls back to
                // a lenient invariant-culture parse, and MinValue is returned only when that also
                // fails.
                string[] formats = { "yyyy-MM-dd", "yyyyMMdd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ssZ", "yyyyMMddTHHmmss", "yyyyMMddTHHmmssZ" };
                if (DateTime.TryParseExact(value.Trim(), formats, CultureInfo.InvariantCulture, DateTimeStyles.None, out date))
                {
                    return date;
                }
                return DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, out date) ? date : DateTime.MinValue;
            }
            // Always written as yyyy-MM-dd, so a time part read from a date-time BDAY is not
            // written back; MinValue passes null instead.
            set { m_pItems.SetValue("BDAY", value == DateTime.MinValue ? null : value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)); }
        }

        public string HomeURL
        {
            // Returns the first URL line that carries a HOME parameter; a URL line with neither
            // HOME nor WORK is reachable only through Items.
            get { return GetTypedValue("URL", "HOME"); }
            set { SetTypedValue("URL", "HOME", value); }
        }

        public string WorkURL
        {
            get { return GetTypedValue("URL", "WORK"); }
            set { SetTypedValue("URL", "WORK", value); }
        }

        /// <summary>
        /// 照片（PHOTO，BASE64），设置时存为 JPEG
        /// </summary>
        public Image Photo
        {
            get
            {
                Item item = m_pItems.GetFirst("PHOTO");
                // A missing or empty PHOTO gives null; the value is decoded as base64 whatever its
                // ENCODING parameter says.
                if (item == null || item.Value.Length == 0)
                {
                    return null;
                }
                try
                {
                    using (MemoryStream memory = new MemoryStream(Convert.FromBase64String(item.Value)))
                    using (Image image = Image.FromStream(memory))
                    {
                        // Copies into a new Bitmap because Image.FromStream needs its stream open
                        // for the image's lifetime, and both the stream and the decoded image are
                        // disposed when this block ends.
                        return new Bitmap(image);
                    }
                }
                catch (FormatException)
                {
                    return null;
                }
                catch (ArgumentException)
                {
                    return null;
                }
            }
            set
            {
                // All existing PHOTO lines are removed first, so the card ends with at most one
                // photo, or with none when value is null.
                foreach (Item item in m_pItems.Get("PHOTO"))
                {
                    m_pItems.Remove(item);
                }
                if (value != null)
                {
                    using (MemoryStream memory = new MemoryStream())
                    {
                        // Re-encodes as JPEG whatever the source format was, matching the
                        // TYPE=JPEG parameter written with it.
                        value.Save(memory, ImageFormat.Jpeg);
                        m_pItems.Add("PHOTO", "ENCODING=BASE64;TYPE=JPEG", Convert.ToBase64String(memory.ToArray()));
                    }
                }
            }
        }

        /// <summary>
        /// 电话（TEL）
        /// </summary>
        public PhoneNumberCollection PhoneNumbers
        {
            get
            {
                if (m_pPhoneNumbers == null)
                {
                    m_pPhoneNumbers = new PhoneNumberCollection(this);
                }
                return m_pPhoneNumbers;
            }
        }

        /// <summary>
        /// 地址（ADR）
        /// </summary>
        public DeliveryAddressCollection Addresses
        {
            get
            {
                if (m_pAddresses == null)
                {
                    m_pAddresses = new DeliveryAddressCollection(this);
                }
                return m_pAddresses;
            }
        }

        /// <summary>
        /// 电子邮件（EMAIL）
        /// </summary>
        public EmailAddressCollection EmailAddresses
        {
            get
            {
                if (m_pEmailAddresses == null)
                {
                    m_pEmailAddresses = new EmailAddressCollection(this);
                }
                return m_pEmailAddresses;
            }
        }

        #endregion

        #region 读写

        /// <summary>
        /// 写成 vCard 2.1 文件（覆盖已有文件）
        /// </summary>
        public void ToFile(string file)
        {
            // Writes UTF-8 without a byte-order mark and overwrites any existing file.
            File.WriteAllText(file, ToVCardString(), new UTF8Encoding(false));
        }

        /// <summary>
        /// vCard 2.1 文本
        /// </summary>
        public string ToVCardString()
        {
            StringBuilder sb = new StringBuilder();
            // The header is fixed; VERSION lines are never stored in Items because ParseString
            // skips them, so only this one is written.
            sb.Append("BEGIN:VCARD\r\nVERSION:2.1\r\n");
            foreach (Item item in m_pItems)
            {
                sb.Append(item.ToItemString());
            }
            sb.Append("END:VCARD\r\n");
            return sb.ToString();
        }

        /// <summary>
        /// 读入 vCard 文件中的第一张名片，取代现有的内容
        /// </summary>
        public void Parse(string file)
        {
            ParseString(File.ReadAllText(file));
        }

        public void ParseString(string text)
        {
            // All state is reset before reading, including the lazily built collections, so
            // nothing from the previous card survives.
            m_pItems = new ItemCollection();
            m_pPhoneNumbers = null;
            m_pAddresses = null;
            m_pEmailAddresses = null;

            // CRLF and lone CR are normalised to LF, so each physical line becomes one array
            // entry.
            string[] lines = text.Replace("\r\n", "\n").Replace('\r', '\n').Split('\n');
            bool inCard = false;
            for (int i = 0; i < lines.Length; i++)
            {
                string line = lines[i];
                int colon = line.IndexOf(':');
                // Blank lines and lines whose colon is missing or in first position are skipped
                // outright; joining happens only in the loop below, for lines that follow a kept
                // line.
                if (line.Trim().Length == 0 || colon <= 0)
                {
                    continue;
                }
                // 续行：以空白开头的行（折行、BASE64），或 QUOTED-PRINTABLE 值末尾的 "="
                bool qp = line.Substring(0, colon).ToUpperInvariant().Contains("QUOTED-PRINTABLE");
                // For quoted-printable a trailing '=' is a soft break: it is dropped and the next
                // line is appended as is. Otherwise a next line that starts with a space or tab is
                // a folded continuation, appended without its first whitespace character
                // (quoted-printable keeps it). For example "NOTE;ENCODING=QUOTED-PRINTABLE:a="
                // followed by "b" becomes "NOTE;ENCODING=QUOTED-PRINTABLE:ab".
                while (i + 1 < lines.Length)
                {
                    string next = lines[i + 1];
                    if (qp && line.EndsWith("="))
                    {
                        line = line.Substring(0, line.Length - 1) + next;
                    }
                    else if (next.Length > 0 && (next[0] == ' ' || next[0] == '\t'))
                    {
                        line += qp ? next : next.Substring(1);
                    }
                    else
                    {
                        break;
                    }
                    i++;
                }
                // The fully unfolded line is handed whole to Item.Parse.
                Item item = Item.Parse(line);
                string name = item.Name.ToUpperInvariant();
                // BEGIN only marks that a card has started, and the line itself is not stored.
                if (name == "BEGIN")
                {
                    inCard = true;
                }
                else if (name == "END")
                {
                    // The first END after a BEGIN stops reading, so later cards in the text are
                    // ignored. An END before any BEGIN is skipped, and property lines before BEGIN
                    // are still stored, since inCard is not checked for them.
                    if (inCard)
                    {
                        break;
                    }
                }
                else if (name != "VERSION")
                {
                    m_pItems.Add(item);
                }
            }
        }

        #endregion

        /// <summary>
        /// Value of the first line with this name, or null when there is none.
        /// </summary>
        private string GetValue(string name)
        {
            Item item = m_pItems.GetFirst(name);
            return item == null ? null : item.Value;
        }

        private string GetTypedValue(string name, string type)
        {
            foreach (Item item in m_pItems.Get(name))
            {
                if (item.HasParameter(type))
                {
                    return item.Value;
                }
            }
            return null;
        }

        /// <summary>
        /// Removes every line of this name that carries the type parameter, then adds one line with
        /// the type as its parameter text; a null or empty value only clears.
        /// </summary>
        private void SetTypedValue(string name, string type, string value)
        {
            foreach (Item item in m_pItems.Get(name))
            {
                if (item.HasParameter(type))
                {
                    m_pItems.Remove(item);
                }
            }
            if (!string.IsNullOrEmpty(value))
            {
                m_pItems.Add(name, type, value);
            }
        }
    }

    /// <summary>
    /// vCard 的 N：姓;名;其他名;前缀;后缀
    /// </summary>
    [Serializable]
    public class Name
    {
        public Name(string lastName, string firstName, string additionalNames, string honorificPrefix, string honorificSuffix)
        {
            // Null parts become empty strings, so ToValueString always yields exactly four
            // semicolons.
            LastName = lastName ?? string.Empty;
            FirstName = firstName ?? string.Empty;
            AdditionalNames = additionalNames ?? string.Empty;
            HonorificPrefix = honorificPrefix ?? string.Empty;
            HonorificSuffix = honorificSuffix ?? string.Empty;
        }

        public string LastName { get; private set; }

        public string FirstName { get; private set; }

        public string AdditionalNames { get; private set; }

        public string HonorificPrefix { get; private set; }

        public string HonorificSuffix { get; private set; }

        public string ToValueString()
        {
            return LastName + ";" + FirstName + ";" + AdditionalNames + ";" + HonorificPrefix + ";" + HonorificSuffix;
        }

        public static Name Parse(string value)
        {
            // Missing trailing parts become empty and parts beyond the fifth are dropped: "A;B"
            // gives LastName A, FirstName B, and "A;B;C;D;E;F" keeps A to E.
            string[] parts = (value ?? string.Empty).Split(';');
            Func<int, string> part = i => i < parts.Length ? parts[i] : string.Empty;
            return new Name(part(0), part(1), part(2), part(3), part(4));
        }
    }
}
