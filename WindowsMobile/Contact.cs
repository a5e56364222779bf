/*
 * Moves contacts between the phone and the computer. GetContact turns each record of the agent's
 * "contacts" store into a ContactItem, and Add turns ContactItems back into records and hands them
 * to the store in one call. A ContactItem keeps its text fields in one case-insensitive dictionary
 * keyed by field name, which the properties and GetItem reach through Get and Set. The picture is
 * held apart as bytes and is base64-encoded only in ToRecord. A record's id is dropped on reading,
 * so the records built for Add carry none.
 */
using System;
using System.Collections.Generic;

namespace WindowsMobile
{
    /// <summary>The phone's contacts.</summary>
    public static class Contact
    {
        /// <summary>
        /// One ContactItem per record, in the order the store gives them; because the record
        /// constructor is used, none of them keeps its id.
        /// </summary>
        public static List<ContactItem> GetContact()
        {
            List<ContactItem> list = new List<ContactItem>();
            foreach (Dictionary<string, string> record in AgentStore.List("contacts", null, null))
                list.Add(new ContactItem(record));
            return list;
        }

        /// <summary>Adds the contacts to the phone.</summary>
        public static void Add(List<ContactItem> contacts)
        {
            // Every contact is turned into a record before the store is called, so all of them go
            // to the phone in a single AgentStore.Add call.
            List<Dictionary<string, string>> records = new List<Dictionary<string, string>>();
            foreach (ContactItem contact in contacts)
                records.Add(contact.ToRecord());
            AgentStore.Add("contacts", records);
        }
    }

    /// <summary>
    /// A contact. Each field is text, empty when not set; the phone keeps them under the property
    /// names, the picture as base64. Birthday is "yyyy-MM-dd" or "yyyy-MM-dd HH:mm:ss".
    /// </summary>
    public class ContactItem
    {
        /// <summary>
        /// Keys match regardless of case, and an entry keeps the spelling it was first stored with.
        /// A field read from the phone keeps the phone's spelling when set again, while one first
        /// set here goes out under the property's name.
        /// </summary>
        private Dictionary<string, string> fields = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public ContactItem()
        {
        }

        internal ContactItem(Dictionary<string, string> record)
        {
            // Keys other than Picture and id are copied as given, empty or null values included.
            foreach (KeyValuePair<string, string> field in record)
            {
                // Convert.FromBase64String throws a FormatException on text that is not base64,
                // which fails the whole constructor. Dropping id means ToRecord of this item
                // carries no id.
                if (field.Key.Equals("Picture", StringComparison.OrdinalIgnoreCase))
                    Picture = Convert.FromBase64String(field.Value);
                else if (!field.Key.Equals("id", StringComparison.OrdinalIgnoreCase))
                    fields[field.Key] = field.Value;
            }
        }

        internal Dictionary<string, string> ToRecord()
        {
            // The copy uses the default, case-sensitive comparer rather than that of fields. Since
            // fields never holds a Picture key, the entry below adds a key rather than replacing
            // one.
            Dictionary<string, string> record = new Dictionary<string, string>(fields);
            // A null or empty picture leaves the key out rather than sending empty text.
            if (Picture != null && Picture.Length > 0)
                record["Picture"] = Convert.ToBase64String(Picture);
            return record;
        }

        private string Get(string name)
        {
            string value;
            // A missing key and a null value both read as empty text, so the text properties never
            // return null.
            return fields.TryGetValue(name, out value) && value != null ? value : string.Empty;
        }

        private void Set(string name, string value)
        {
            // Clearing a field removes its key, so ToRecord leaves it out instead of sending empty
            // text, and the next Get reads empty.
            if (string.IsNullOrEmpty(value))
                fields.Remove(name);
            else
                fields[name] = value;
        }

        /// <summary>The phone field with this id, e.g. a telephone number; empty when not set.</summary>
        public string GetItem(PIMPR_CONTACT id)
        {
            // The member's name is the key, so PIMPR_CONTACT.PagerNumber reads the same field as
            // PagerNumber. A value outside the enum becomes its digits, such as "99", and reads
            // that key.
            return Get(id.ToString());
        }

        /// <summary>The categories, lower-cased, as Categories lists them (separated by "," or ";").</summary>
        public List<string> CategoriesList
        {
            get
            {
                List<string> list = new List<string>();
                foreach (string part in Categories.Split(new char[] { ',', ';' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    string name = part.Trim().ToLower();
                    // RemoveEmptyEntries keeps pieces made only of spaces, hence the length check
                    // after Trim. Duplicates are compared after lowering and the first place is
                    // kept, so "Work; family,work" gives work, family.
                    if (name.Length > 0 && !list.Contains(name))
                        list.Add(name);
                }
                return list;
            }
        }

        /// <summary>Data kept with the contact on the computer (e.g. the desktop item's id).</summary>
        public object Tag { get; set; }

        /// <summary>The photo (JPEG), or null.</summary>
        public byte[] Picture { get; set; }

        /// <summary>
        /// The whole address: street, then city, state and code, then country, one line each, from
        /// its parts; without parts, the text it was given.
        /// </summary>
        private string Address(string kind)
        {
            // Only non-empty parts are joined: with City and Code set and State empty, this line
            // is those two separated by one space. With no street or country, that line is the
            // whole result.
            string city = Join(" ", Get(kind + "AddressCity"), Get(kind + "AddressState"), Get(kind + "AddressCode"));
            string address = Join("\r\n", Get(kind + "AddressStreet"), city, Get(kind + "AddressCountry"));
            // The parts win when any of them is set, so a value given to the BusinessAddress,
            // HomeAddress or OtherAddress setter is read back only while all five parts are empty.
            return address.Length > 0 ? address : Get(kind + "Address");
        }

        private static string Join(string separator, params string[] parts)
        {
            // Get never returns null, so p.Length is safe here; with every part empty the result
            // is empty text.
            return string.Join(separator, Array.FindAll(parts, p => p.Length > 0));
        }

        /// <summary>
        /// Each property reads and writes the key of its own name; the case-insensitive fields also
        /// match a phone key spelled differently, such as Department for DepartMent.
        /// </summary>
        public string FileAs { get { return Get("FileAs"); } set { Set("FileAs", value); } }
        public string FirstName { get { return Get("FirstName"); } set { Set("FirstName", value); } }
        public string LastName { get { return Get("LastName"); } set { Set("LastName", value); } }
        public string NickName { get { return Get("NickName"); } set { Set("NickName", value); } }
        public string Suffix { get { return Get("Suffix"); } set { Set("Suffix", value); } }
        public string CompanyName { get { return Get("CompanyName"); } set { Set("CompanyName", value); } }
        public string DepartMent { get { return Get("DepartMent"); } set { Set("DepartMent", value); } }
        public string OfficeLocation { get { return Get("OfficeLocation"); } set { Set("OfficeLocation", value); } }
        public string JobTitle { get { return Get("JobTitle"); } set { Set("JobTitle", value); } }
        public string AssistantName { get { return Get("AssistantName"); } set { Set("AssistantName", value); } }
        public string Spouse { get { return Get("Spouse"); } set { Set("Spouse", value); } }
        public string Children { get { return Get("Children"); } set { Set("Children", value); } }
        public string Birthday { get { return Get("Birthday"); } set { Set("Birthday", value); } }
        public string WebPage { get { return Get("WebPage"); } set { Set("WebPage", value); } }
        public string BodyText { get { return Get("BodyText"); } set { Set("BodyText", value); } }
        public string Categories { get { return Get("Categories"); } set { Set("Categories", value); } }

        public string MobileTelephoneNumber { get { return Get("MobileTelephoneNumber"); } set { Set("MobileTelephoneNumber", value); } }
        public string HomeTelephoneNumber { get { return Get("HomeTelephoneNumber"); } set { Set("HomeTelephoneNumber", value); } }
        public string BusinessTelephoneNumber { get { return Get("BusinessTelephoneNumber"); } set { Set("BusinessTelephoneNumber", value); } }
        public string BusinessFaxNumber { get { return Get("BusinessFaxNumber"); } set { Set("BusinessFaxNumber", value); } }
        public string CarTelephoneNumber { get { return Get("CarTelephoneNumber"); } set { Set("CarTelephoneNumber", value); } }
        public string RadioTelephoneNumber { get { return Get("RadioTelephoneNumber"); } set { Set("RadioTelephoneNumber", value); } }
        public string PagerNumber { get { return Get("PagerNumber"); } set { Set("PagerNumber", value); } }
        public string AssistantTelephoneNumber { get { return Get("AssistantTelephoneNumber"); } set { Set("AssistantTelephoneNumber", value); } }

        public string Email1Address { get { return Get("Email1Address"); } set { Set("Email1Address", value); } }
        public string Email2Address { get { return Get("Email2Address"); } set { Set("Email2Address", value); } }
        public string Email3Address { get { return Get("Email3Address"); } set { Set("Email3Address", value); } }

        public string BusinessAddress { get { return Address("Business"); } set { Set("BusinessAddress", value); } }
        public string BusinessAddressStreet { get { return Get("BusinessAddressStreet"); } set { Set("BusinessAddressStreet", value); } }
        public string BusinessAddressCity { get { return Get("BusinessAddressCity"); } set { Set("BusinessAddressCity", value); } }
        public string BusinessAddressState { get { return Get("BusinessAddressState"); } set { Set("BusinessAddressState", value); } }
        public string BusinessAddressCode { get { return Get("BusinessAddressCode"); } set { Set("BusinessAddressCode", value); } }
        public string BusinessAddressCountry { get { return Get("BusinessAddressCountry"); } set { Set("BusinessAddressCountry", value); } }

        public string HomeAddress { get { return Address("Home"); } set { Set("HomeAddress", value); } }
        public string HomeAddressStreet { get { return Get("HomeAddressStreet"); } set { Set("HomeAddressStreet", value); } }
        public string HomeAddressCity { get { return Get("HomeAddressCity"); } set { Set("HomeAddressCity", value); } }
        public string HomeAddressState { get { return Get("HomeAddressState"); } set { Set("HomeAddressState", value); } }
        public string HomeAddressCode { get { return Get("HomeAddressCode"); } set { Set("HomeAddressCode", value); } }
        public string HomeAddressCountry { get { return Get("HomeAddressCountry"); } set { Set("HomeAddressCountry", value); } }

        public string OtherAddress { get { return Address("Other"); } set { Set("OtherAddress", value); } }
        public string OtherAddressStreet { get { return Get("OtherAddressStreet"); } set { Set("OtherAddressStreet", value); } }
        public string OtherAddressCity { get { return Get("OtherAddressCity"); } set { Set("OtherAddressCity", value); } }
        public string OtherAddressState { get { return Get("OtherAddressState"); } set { Set("OtherAddressState", value); } }
        public string OtherAddressCode { get { return Get("OtherAddressCode"); } set { Set("OtherAddressCode", value); } }
        public string OtherAddressCountry { get { return Get("OtherAddressCountry"); } set { Set("OtherAddressCountry", value); } }
    }

    /// <summary>The telephone fields of a contact that GetItem gives; the phone keeps each under this name.</summary>
    public enum PIMPR_CONTACT
    {
        /// <summary>
        /// GetItem uses the names, not the numbers (which run 1 to 11), so renaming a member
        /// changes the field it reads. HomeTelephoneNumber2, HomeFaxNumber and
        /// CompanyMainTelephoneNumber have no property of their own.
        /// </summary>
        MobileTelephoneNumber = 1,
        HomeTelephoneNumber,
        HomeTelephoneNumber2,
        HomeFaxNumber,
        BusinessTelephoneNumber,
        BusinessTelephoneNumber2,
        BusinessFaxNumber,
        CompanyMainTelephoneNumber,
        CarTelephoneNumber,
        RadioTelephoneNumber,
        PagerNumber
    }
}
