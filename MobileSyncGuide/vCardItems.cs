/*
 * Models vCard lines as Item objects in an ItemCollection and builds typed views over them for
 * telephone numbers, addresses and e-mail addresses. Item.Parse turns one unfolded text line into
 * a name, a semicolon-joined parameter list and a decoded value, and ToItemString writes it back
 * in plain, quoted-printable or folded BASE64 form. The typed classes map known parameter names to
 * bit flags by array position and keep a reference to their Item. The phone and address
 * collections read their lines from the owner's Items once, and their Add and Remove change both
 * lists so the two stay in step.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace MobileSyncGuide
{
    /// <summary>
    /// vCard 的一行：名称、参数（以 ';' 分隔，如 "HOME;VOICE"）和值（已解码的文字；BASE64 时为编码文字）
    /// </summary>
    [Serializable]
    public class Item
    {
        /// <summary>
        /// This field is never null, because the Value setter turns null into an empty string, so
        /// members use m_Value without checks.
        /// </summary>
        private string m_Value = string.Empty;

        public Item(string name, string parametersString, string value)
        {
            Name = name;
            ParametersString = parametersString ?? string.Empty;
            Value = value;
        }

        public string Name { get; private set; }

        public string ParametersString { get; set; }

        public string Value
        {
            get { return m_Value; }
            set { m_Value = value ?? string.Empty; }
        }

        /// <summary>
        /// 参数中是否有 parameter（不分大小写）
        /// </summary>
        public bool HasParameter(string parameter)
        {
            // An empty ParametersString splits into one empty string, so HasParameter returns
            // false for every non-empty name.
            foreach (string p in ParametersString.Split(';'))
            {
                if (string.Equals(p.Trim(), parameter, StringComparison.OrdinalIgnoreCase))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// 读一行（已合并续行）。"item1." 这样的分组前缀被去掉，"TYPE=a,b" 变为 "a;b"；
        /// QUOTED-PRINTABLE 的值按 CHARSET（默认 UTF-8）解码，BASE64 的值保持编码。
        /// </summary>
        public static Item Parse(string line)
        {
            // The first colon separates head from value, so colons inside the value stay in it. A
            // line with no colon makes IndexOf return -1, and Substring(0, -1) below then throws
            // ArgumentOutOfRangeException.
            int colon = line.IndexOf(':');
            string value = line.Substring(colon + 1);
            string[] parts = line.Substring(0, colon).Split(';');
            string name = parts[0].Trim();
            // Only the part after the last dot is kept, so "item1.TEL" becomes "TEL".
            if (name.Contains("."))
            {
                name = name.Substring(name.LastIndexOf('.') + 1);
            }
            List<string> parameters = new List<string>();
            bool qp = false;
            bool base64 = false;
            string charset = null;
            // Index 0 is the name, so parameters start at 1. ENCODING and CHARSET parameters are
            // consumed here and not copied to the result.
            for (int i = 1; i < parts.Length; i++)
            {
                string p = parts[i].Trim();
                string upper = p.ToUpperInvariant();
                if (upper == "QUOTED-PRINTABLE" || upper == "ENCODING=QUOTED-PRINTABLE")
                {
                    qp = true;
                }
                else if (upper == "BASE64" || upper == "ENCODING=BASE64" || upper == "ENCODING=B")
                {
                    base64 = true;
                }
                else if (upper.StartsWith("CHARSET="))
                {
                    charset = p.Substring(8);
                }
                else if (upper.StartsWith("TYPE="))
                {
                    // For example, "TYPE=HOME,VOICE" adds "HOME" and "VOICE", and the empty
                    // entries in "TYPE=HOME,," are dropped.
                    parameters.AddRange(p.Substring(5).Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries));
                }
                else if (p.Length > 0)
                {
                    parameters.Add(p);
                }
            }
            // BASE64 wins if both encodings are named. Its marker is put back as the first
            // parameter so that ToItemString recognizes it, and spaces and tabs left over from
            // folded lines are removed from the value.
            if (base64)
            {
                parameters.Insert(0, "ENCODING=BASE64");
                value = value.Replace(" ", string.Empty).Replace("\t", string.Empty);
            }
            else if (qp)
            {
                // The decoded value carries no encoding marker, so ToItemString decides afresh how
                // to write it.
                value = DecodeQuotedPrintable(value, charset);
            }
            return new Item(name, string.Join(";", parameters.ToArray()), value);
        }

        /// <summary>
        /// 写成 vCard 2.1 的一行（以 CRLF 结束）
        /// </summary>
        public string ToItemString()
        {
            // Name and parameters are joined as in "TEL;HOME;VOICE", or the name stands alone when
            // there are no parameters.
            string head = ParametersString.Length > 0 ? Name + ";" + ParametersString : Name;
            if (HasParameter("ENCODING=BASE64"))
            {
                // BASE64 的值折成以空格开头的行，最后一个空行结束
                StringBuilder sb = new StringBuilder(head + ":\r\n");
                // For example, a 150-character value gives chunks of 72, 72 and 6 characters, each
                // on its own line.
                for (int i = 0; i < m_Value.Length; i += 72)
                {
                    sb.Append(' ').Append(m_Value.Substring(i, Math.Min(72, m_Value.Length - i))).Append("\r\n");
                }
                return sb.Append("\r\n").ToString();
            }
            // Any character outside 32 to 126, including CR, LF and all non-ASCII characters,
            // switches to quoted-printable; otherwise the value is written unchanged.
            foreach (char c in m_Value)
            {
                if (c < 32 || c > 126)
                {
                    // 41 is the length of ";ENCODING=QUOTED-PRINTABLE;CHARSET=UTF-8:", so with
                    // head.Length added the encoder knows how much of the first line is already
                    // taken. For "TEL;HOME" that is 49, leaving at most 26 encoded characters
                    // before the first soft break. Existing parameters are kept, and these two are
                    // appended.
                    return head + ";ENCODING=QUOTED-PRINTABLE;CHARSET=UTF-8:" + EncodeQuotedPrintable(m_Value, head.Length + 41) + "\r\n";
                }
            }
            return head + ":" + m_Value + "\r\n";
        }

        /// <summary>
        /// UTF-8 字节的 QUOTED-PRINTABLE 编码，行长不超过 76（软换行 "="）
        /// </summary>
        private static string EncodeQuotedPrintable(string text, int used)
        {
            StringBuilder sb = new StringBuilder();
            byte[] bytes = Encoding.UTF8.GetBytes(text);
            int lineLength = used;
            for (int i = 0; i < bytes.Length; i++)
            {
                byte b = bytes[i];
                // Bytes 33 to 126 other than '=' stay literal, and a space stays literal unless it
                // is the last byte. Everything else becomes "=" plus two hex digits, so a tab
                // becomes "=09" and a trailing space "=20".
                string s = (b > 32 && b < 127 && b != '=') || (b == ' ' && i < bytes.Length - 1) ? ((char)b).ToString() : "=" + b.ToString("X2");
                // Breaking when the line would pass 75 leaves room for the "=" soft break, so no
                // line exceeds 76 characters. If used is already past 75, the output starts with a
                // break.
                if (lineLength + s.Length > 75)
                {
                    sb.Append("=\r\n");
                    lineLength = 0;
                }
                sb.Append(s);
                lineLength += s.Length;
            }
            return sb.ToString();
        }

        private static string DecodeQuotedPrintable(string text, string charset)
        {
            List<byte> bytes = new List<byte>();
            for (int i = 0; i < text.Length; i++)
            {
                byte b;
                // Only "=" followed by two hex digits is read as a byte, and any other "=" is kept
                // as text. The i + 2 < Length test makes sure both digits exist, so "a=4" keeps
                // "=4" literally.
                if (text[i] == '=' && i + 2 < text.Length && byte.TryParse(text.Substring(i + 1, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out b))
                {
                    bytes.Add(b);
                    // Skips the two hex digits; the loop's own increment moves past the "=".
                    i += 2;
                }
                else
                {
                    // Other characters are added as their UTF-8 bytes, and all bytes are decoded
                    // together below, so a multi-byte character spread over several =XX escapes
                    // comes out whole.
                    bytes.AddRange(Encoding.UTF8.GetBytes(text[i].ToString()));
                }
            }
            Encoding encoding = Encoding.UTF8;
            try
            {
                // A null or empty CHARSET keeps UTF-8. An unknown name makes GetEncoding throw
                // ArgumentException, which is caught so that decoding falls back to UTF-8.
                if (!string.IsNullOrEmpty(charset))
                {
                    encoding = Encoding.GetEncoding(charset);
                }
            }
            catch (ArgumentException)
            {
            }
            return encoding.GetString(bytes.ToArray());
        }
    }

    /// <summary>
    /// vCard 的各行，保持原来的顺序
    /// </summary>
    [Serializable]
    public class ItemCollection : IEnumerable
    {
        /// <summary>
        /// Keeps lines in the order they were added, and Get and GetFirst return matches in that
        /// order.
        /// </summary>
        private readonly List<Item> m_pItems = new List<Item>();

        public int Count
        {
            get { return m_pItems.Count; }
        }

        /// <summary>
        /// 名称为 name 的各行（不分大小写）
        /// </summary>
        public Item[] Get(string name)
        {
            // Returns an empty array, not null, when nothing matches.
            return m_pItems.FindAll(i => string.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase)).ToArray();
        }

        public Item GetFirst(string name)
        {
            // Returns null when no line has that name.
            return m_pItems.Find(i => string.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        public Item Add(string name, string parametersString, string value)
        {
            Item item = new Item(name, parametersString, value);
            m_pItems.Add(item);
            return item;
        }

        internal void Add(Item item)
        {
            // The Item is stored by reference, so later changes to it show up in this collection.
            m_pItems.Add(item);
        }

        public void Remove(Item item)
        {
            m_pItems.Remove(item);
        }

        /// <summary>
        /// 设置第一行名称为 name 的值；没有时添加，值为空时删除这些行
        /// </summary>
        public void SetValue(string name, string value)
        {
            Item item = GetFirst(name);
            // A null or empty value removes every line with that name, not just the first.
            if (string.IsNullOrEmpty(value))
            {
                m_pItems.RemoveAll(i => string.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase));
            }
            else if (item != null)
            {
                // Only the first match changes; other lines with that name keep their values, and
                // the first line keeps its parameters.
                item.Value = value;
            }
            else
            {
                // A new line gets no parameters.
                Add(name, string.Empty, value);
            }
        }

        public IEnumerator GetEnumerator()
        {
            // Enumerates the live list, so adding or removing lines inside a foreach over it
            // throws InvalidOperationException.
            return m_pItems.GetEnumerator();
        }
    }

    /// <summary>
    /// 一个电话号码（TEL）
    /// </summary>
    [Serializable]
    public class PhoneNumber
    {
        /// <summary>
        /// Position i stands for flag bit 1 &lt;&lt; i, so PREF is bit 0, HOME bit 1 and VOICE bit
        /// 4. Parse and PhoneTypeToString both rely on this order.
        /// </summary>
        private static readonly string[] m_Names = { "PREF", "HOME", "MSG", "WORK", "VOICE", "FAX", "CELL", "VIDEO", "PAGER", "BBS", "MODEM", "CAR", "ISDN", "PCS" };

        public PhoneNumber(Item item, PhoneNumberType_enum type, string number)
        {
            Item = item;
            NumberType = type;
            Number = number;
        }

        public Item Item { get; private set; }

        public PhoneNumberType_enum NumberType { get; private set; }

        public string Number { get; private set; }

        public static PhoneNumber Parse(Item item)
        {
            PhoneNumberType_enum type = PhoneNumberType_enum.NotSpecified;
            for (int i = 0; i < m_Names.Length; i++)
            {
                if (item.HasParameter(m_Names[i]))
                {
                    // For example, parameters "HOME;VOICE" set bits 1 and 4, giving 2 | 16 = 18.
                    type |= (PhoneNumberType_enum)(1 << i);
                }
            }
            return new PhoneNumber(item, type, item.Value);
        }

        public static string PhoneTypeToString(PhoneNumberType_enum type)
        {
            return FlagsToString((int)type, m_Names);
        }

        internal static string FlagsToString(int flags, string[] names)
        {
            List<string> list = new List<string>();
            for (int i = 0; i < names.Length; i++)
            {
                // Bits at or above names.Length are ignored, and flags of 0 give an empty string,
                // so such a number is written with no parameters. Names come out in array order,
                // so 18 with the phone names gives "HOME;VOICE".
                if ((flags & (1 << i)) != 0)
                {
                    list.Add(names[i]);
                }
            }
            return string.Join(";", list.ToArray());
        }
    }

    /// <summary>
    /// vCard 的电话号码，与所属 vCardTool 的 TEL 行一致
    /// </summary>
    [Serializable]
    public class PhoneNumberCollection : IEnumerable
    {
        private readonly vCardTool m_pOwner;
        private readonly List<PhoneNumber> m_pCollection = new List<PhoneNumber>();

        internal PhoneNumberCollection(vCardTool owner)
        {
            m_pOwner = owner;
            // Reads the owner's TEL lines once, so TEL lines added to owner.Items directly
            // afterwards are not seen here.
            foreach (Item item in owner.Items.Get("TEL"))
            {
                m_pCollection.Add(PhoneNumber.Parse(item));
            }
        }

        public PhoneNumber Add(PhoneNumberType_enum type, string number)
        {
            // The line goes into the owner's Items first, and the PhoneNumber keeps a reference to
            // it so that Remove deletes that same line.
            Item item = m_pOwner.Items.Add("TEL", PhoneNumber.PhoneTypeToString(type), number);
            PhoneNumber phone = new PhoneNumber(item, type, number);
            m_pCollection.Add(phone);
            return phone;
        }

        public void Remove(PhoneNumber item)
        {
            // Item does not override Equals, so this removes the exact line by reference and
            // leaves another TEL line with the same number alone.
            m_pOwner.Items.Remove(item.Item);
            m_pCollection.Remove(item);
        }

        public int Count
        {
            get { return m_pCollection.Count; }
        }

        public PhoneNumber this[int index]
        {
            get { return m_pCollection[index]; }
        }

        public IEnumerator GetEnumerator()
        {
            return m_pCollection.GetEnumerator();
        }
    }

    /// <summary>
    /// 一个地址（ADR）：邮政信箱;扩展地址;街道;城市;省;邮编;国家
    /// </summary>
    [Serializable]
    public class DeliveryAddress
    {
        /// <summary>
        /// This uses the same bit scheme as PhoneNumber, with position i as bit 1 &lt;&lt; i; for
        /// example, HOME is bit 5 and WORK is bit 6.
        /// </summary>
        private static readonly string[] m_Names = { "PREF", "DOM", "INTL", "POSTAL", "PARCEL", "HOME", "WORK" };

        public DeliveryAddress(Item item, DeliveryAddressType_enum type, string postOfficeAddress, string extendedAddress, string street, string locality, string region, string postalCode, string country)
        {
            Item = item;
            AddressType = type;
            PostOfficeAddress = postOfficeAddress ?? string.Empty;
            ExtendedAddress = extendedAddress ?? string.Empty;
            Street = street ?? string.Empty;
            Locality = locality ?? string.Empty;
            Region = region ?? string.Empty;
            PostalCode = postalCode ?? string.Empty;
            Country = country ?? string.Empty;
        }

        public Item Item { get; private set; }

        public DeliveryAddressType_enum AddressType { get; private set; }

        public string PostOfficeAddress { get; private set; }

        public string ExtendedAddress { get; private set; }

        public string Street { get; private set; }

        public string Locality { get; private set; }

        public string Region { get; private set; }

        public string PostalCode { get; private set; }

        public string Country { get; private set; }

        public static DeliveryAddress Parse(Item item)
        {
            DeliveryAddressType_enum type = DeliveryAddressType_enum.NotSpecified;
            for (int i = 0; i < m_Names.Length; i++)
            {
                if (item.HasParameter(m_Names[i]))
                {
                    type |= (DeliveryAddressType_enum)(1 << i);
                }
            }
            // Fields are positional. A value "a;b" fills only the first two fields and the rest
            // become empty, and parts after the seventh are ignored.
            string[] parts = item.Value.Split(';');
            Func<int, string> part = i => i < parts.Length ? parts[i] : string.Empty;
            return new DeliveryAddress(item, type, part(0), part(1), part(2), part(3), part(4), part(5), part(6));
        }

        public static string AddressTypeToString(DeliveryAddressType_enum type)
        {
            return PhoneNumber.FlagsToString((int)type, m_Names);
        }
    }

    /// <summary>
    /// vCard 的地址，与所属 vCardTool 的 ADR 行一致
    /// </summary>
    [Serializable]
    public class DeliveryAddressCollection : IEnumerable
    {
        private readonly vCardTool m_pOwner;
        private readonly List<DeliveryAddress> m_pCollection = new List<DeliveryAddress>();

        internal DeliveryAddressCollection(vCardTool owner)
        {
            m_pOwner = owner;
            // Addresses are parsed once from the owner's ADR lines, and only this class's Add and
            // Remove keep them in step afterwards.
            foreach (Item item in owner.Items.Get("ADR"))
            {
                m_pCollection.Add(DeliveryAddress.Parse(item));
            }
        }

        public DeliveryAddress Add(DeliveryAddressType_enum type, string postOfficeAddress, string extendedAddress, string street, string locality, string region, string postalCode, string country)
        {
            // string.Join treats null parts as empty, so the line always has seven fields with six
            // semicolons, and the constructor also stores nulls as empty.
            string value = string.Join(";", new string[] { postOfficeAddress, extendedAddress, street, locality, region, postalCode, country });
            Item item = m_pOwner.Items.Add("ADR", DeliveryAddress.AddressTypeToString(type), value);
            DeliveryAddress address = new DeliveryAddress(item, type, postOfficeAddress, extendedAddress, street, locality, region, postalCode, country);
            m_pCollection.Add(address);
            return address;
        }

        public void Remove(DeliveryAddress item)
        {
            // Removes the line from the owner as well, which keeps both lists in step.
            m_pOwner.Items.Remove(item.Item);
            m_pCollection.Remove(item);
        }

        public int Count
        {
            get { return m_pCollection.Count; }
        }

        public DeliveryAddress this[int index]
        {
            get { return m_pCollection[index]; }
        }

        public IEnumerator GetEnumerator()
        {
            return m_pCollection.GetEnumerator();
        }
    }

    /// <summary>
    /// 一个电子邮件地址（EMAIL）
    /// </summary>
    [Serializable]
    public class EmailAddress
    {
        /// <summary>
        /// Bits are PREF 0, INTERNET 1 and X400 2, and Parse and EmailTypeToString both depend on
        /// this order.
        /// </summary>
        private static readonly string[] m_Names = { "PREF", "INTERNET", "X400" };

        public EmailAddress(Item item, EmailAddressType_enum type, string email)
        {
            Item = item;
            EmailType = type;
            Email = email;
        }

        public Item Item { get; private set; }

        public EmailAddressType_enum EmailType { get; private set; }

        public string Email { get; private set; }

        public static EmailAddress Parse(Item item)
        {
            EmailAddressType_enum type = EmailAddressType_enum.NotSpecified;
            for (int i = 0; i < m_Names.Length; i++)
            {
                if (item.HasParameter(m_Names[i]))
                {
                    type |= (EmailAddressType_enum)(1 << i);
                }
            }
            // The value is stored as given, without any check of the address format.
            return new EmailAddress(item, type, item.Value);
        }

        public static string EmailTypeToString(EmailAddressType_enum type)
        {
            return PhoneNumber.FlagsToString((int)type, m_Names);
        }
    }
}
