// Stand-in for the COM server "Outlook.Application" (Microsoft Outlook), which doesn't exist here.
// Not part of the product.
//
// Visual Basic's CreateObject("Outlook.Application") under Mono makes the class, among the
// assemblies in the program folder, whose ProgId attribute fits; this DLL beside the program plugs
// in there. It has what 008's OutlookContact and OutlookAppointmentItem call: the MAPI namespace,
// the default Contacts (10) and Calendar (9) folders, their items and subfolders, Find/FindNext on
// "[Field]=\"value\"", GetItemFromID, CreateItem(olContactItem) and a contact's fields, picture
// and Save.
//
// Outlook's data is the folder named by the environment variable PCSUITE_OUTLOOK (unset: the
// folder "Outlook" under the local application data folder). Contacts\ is the Contacts folder: one
// file "<EntryID>.txt" of "Field=value" lines per contact, "<EntryID>.jpg" its picture, and each
// subfolder a contacts subfolder. Calendar\ is the Calendar folder.
// Outlook itself is found through the registry key HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\
// App Paths\OUTLOOK.EXE, which an installed Outlook writes; add it to use this stand-in.
// The objects are managed ones, so Marshal.ReleaseComObject refuses them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace Stubs.Outlook
{
    /// <summary>
    /// The application object.
    /// </summary>
    [ProgId("Outlook.Application")]
    public class Application
    {
        internal static string Root
        {
            get
            {
                string root = Environment.GetEnvironmentVariable("PCSUITE_OUTLOOK");
                if (string.IsNullOrEmpty(root))
                {
                    root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Outlook");
                }
                return root;
            }
        }

        /// <summary>
        /// The "MAPI" namespace, the only one Outlook has.
        /// </summary>
        public object GetNamespace(string type)
        {
            if (!string.Equals(type, "MAPI", StringComparison.OrdinalIgnoreCase))
            {
                throw new ArgumentException("Unknown namespace " + type);
            }
            return new NameSpace();
        }

        /// <summary>
        /// A new, unsaved item; olContactItem (2) is the only kind kept here. Save puts it in Contacts.
        /// </summary>
        public object CreateItem(int itemType)
        {
            if (itemType != 2)
            {
                throw new ArgumentException("Item type " + itemType + " is not kept by this stand-in");
            }
            return new ContactItem(Path.Combine(NameSpace.Folder(10), Guid.NewGuid().ToString("N").ToUpperInvariant() + ".txt"));
        }
    }

    /// <summary>
    /// The MAPI namespace: the default folders and items by their EntryID.
    /// </summary>
    public class NameSpace
    {
        internal static string Folder(int folderType)
        {
            string name;
            switch (folderType)
            {
                case 9: name = "Calendar"; break;
                case 10: name = "Contacts"; break;
                default: throw new ArgumentException("Folder " + folderType + " is not kept by this stand-in");
            }
            string path = Path.Combine(Application.Root, name);
            Directory.CreateDirectory(path);
            return path;
        }

        public object GetDefaultFolder(int folderType)
        {
            return new MAPIFolder(Folder(folderType));
        }

        /// <summary>
        /// The contact with this EntryID; throws as Outlook does when there is none.
        /// </summary>
        public object GetItemFromID(string entryID, string storeID)
        {
            string[] found = Directory.GetFiles(Application.Root, entryID + ".txt", SearchOption.AllDirectories);
            if (found.Length == 0)
            {
                throw new COMException("The item could not be found.");
            }
            return new ContactItem(found[0]);
        }
    }

    /// <summary>
    /// A folder: its items (the .txt files) and its subfolders.
    /// </summary>
    public class MAPIFolder
    {
        private readonly string path;

        public MAPIFolder(string path)
        {
            this.path = path;
        }

        public string Name
        {
            get { return Path.GetFileName(path); }
        }

        /// <summary>
        /// The store the folder is in: Outlook's data folder.
        /// </summary>
        public string StoreID
        {
            get { return Application.Root; }
        }

        public Items Items
        {
            get
            {
                List<object> list = new List<object>();
                string[] files = Directory.GetFiles(path, "*.txt");
                Array.Sort(files, StringComparer.Ordinal);
                foreach (string file in files)
                {
                    list.Add(new ContactItem(file));
                }
                return new Items(list);
            }
        }

        public Items Folders
        {
            get
            {
                List<object> list = new List<object>();
                string[] dirs = Directory.GetDirectories(path);
                Array.Sort(dirs, StringComparer.Ordinal);
                foreach (string dir in dirs)
                {
                    list.Add(new MAPIFolder(dir));
                }
                return new Items(list);
            }
        }
    }

    /// <summary>
    /// A collection indexed from 1, as Outlook's are; Find/FindNext take "[Field]=\"value\"", a
    /// quote in the value doubled.
    /// </summary>
    public class Items : IEnumerable
    {
        private readonly List<object> list;
        private string findField;
        private string findValue;
        private int findNext;

        public Items(List<object> list)
        {
            this.list = list;
        }

        public int Count
        {
            get { return list.Count; }
        }

        public object this[int index]
        {
            get { return list[index - 1]; }
        }

        public IEnumerator GetEnumerator()
        {
            return list.GetEnumerator();
        }

        /// <summary>
        /// The first item whose field has the value; null when none.
        /// </summary>
        public object Find(string filter)
        {
            int close = filter.IndexOf(']');
            int eq = filter.IndexOf('=', close);
            findField = filter.Substring(1, close - 1).Trim();
            string quoted = filter.Substring(eq + 1).Trim();
            findValue = quoted.Substring(1, quoted.Length - 2).Replace("\"\"", "\"");
            findNext = 0;
            return FindNext();
        }

        /// <summary>
        /// The next item that fits the last Find; null when no more.
        /// </summary>
        public object FindNext()
        {
            while (findField != null && findNext < list.Count)
            {
                ContactItem item = list[findNext++] as ContactItem;
                if (item != null && item.Get(findField) == findValue)
                {
                    return item;
                }
            }
            return null;
        }
    }

    /// <summary>
    /// A picture attached to a contact.
    /// </summary>
    public class Attachment
    {
        private readonly string file;

        public Attachment(string file)
        {
            this.file = file;
        }

        public string DisplayName
        {
            get { return "ContactPicture.jpg"; }
        }

        public void SaveAsFile(string path)
        {
            File.Copy(file, path, true);
        }
    }

    /// <summary>
    /// A contact, kept in its file as "Field=value" lines; changes are kept by Save.
    /// </summary>
    public class ContactItem
    {
        private static readonly DateTime NoDate = new DateTime(4501, 1, 1);
        private readonly string file;
        private readonly Dictionary<string, string> fields = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private byte[] newPicture;

        public ContactItem(string file)
        {
            this.file = file;
            if (File.Exists(file))
            {
                foreach (string line in File.ReadAllLines(file, Encoding.UTF8))
                {
                    int p = line.IndexOf('=');
                    if (p > 0)
                    {
                        fields[line.Substring(0, p)] = line.Substring(p + 1).Replace("\\n", "\n");
                    }
                }
            }
        }

        internal string Get(string name)
        {
            string value;
            return fields.TryGetValue(name, out value) ? value : string.Empty;
        }

        private void Set(string name, string value)
        {
            fields[name] = value ?? string.Empty;
        }

        private string PictureFile
        {
            get { return Path.ChangeExtension(file, ".jpg"); }
        }

        /// <summary>
        /// Empty until the item is saved.
        /// </summary>
        public string EntryID
        {
            get { return File.Exists(file) ? Path.GetFileNameWithoutExtension(file) : string.Empty; }
        }

        public bool HasPicture
        {
            get { return File.Exists(PictureFile); }
        }

        public IEnumerable Attachments
        {
            get { return HasPicture ? new object[] { new Attachment(PictureFile) } : new object[0]; }
        }

        /// <summary>
        /// Reads the picture now, as Outlook does; it is kept with the contact on Save.
        /// </summary>
        public void AddPicture(string path)
        {
            newPicture = File.ReadAllBytes(path);
        }

        public void Save()
        {
            StringBuilder sb = new StringBuilder();
            foreach (KeyValuePair<string, string> field in fields)
            {
                sb.Append(field.Key).Append('=').Append(field.Value.Replace("\r", "").Replace("\n", "\\n")).Append('\n');
            }
            File.WriteAllText(file, sb.ToString(), Encoding.UTF8);
            if (newPicture != null)
            {
                File.WriteAllBytes(PictureFile, newPicture);
                newPicture = null;
            }
        }

        /// <summary>
        /// 4501-01-01 stands for no birthday, as in Outlook.
        /// </summary>
        public DateTime Birthday
        {
            get { DateTime d; return DateTime.TryParse(Get("Birthday"), out d) ? d : NoDate; }
            set { Set("Birthday", value == NoDate ? string.Empty : value.ToString("yyyy-MM-dd HH:mm:ss")); }
        }

        public string AssistantName { get { return Get("AssistantName"); } set { Set("AssistantName", value); } }
        public string AssistantTelephoneNumber { get { return Get("AssistantTelephoneNumber"); } set { Set("AssistantTelephoneNumber", value); } }
        public string Body { get { return Get("Body"); } set { Set("Body", value); } }
        public string BusinessAddress { get { return Get("BusinessAddress"); } set { Set("BusinessAddress", value); } }
        public string BusinessAddressCity { get { return Get("BusinessAddressCity"); } set { Set("BusinessAddressCity", value); } }
        public string BusinessAddressCountry { get { return Get("BusinessAddressCountry"); } set { Set("BusinessAddressCountry", value); } }
        public string BusinessAddressPostalCode { get { return Get("BusinessAddressPostalCode"); } set { Set("BusinessAddressPostalCode", value); } }
        public string BusinessAddressState { get { return Get("BusinessAddressState"); } set { Set("BusinessAddressState", value); } }
        public string BusinessAddressStreet { get { return Get("BusinessAddressStreet"); } set { Set("BusinessAddressStreet", value); } }
        public string BusinessFaxNumber { get { return Get("BusinessFaxNumber"); } set { Set("BusinessFaxNumber", value); } }
        public string BusinessTelephoneNumber { get { return Get("BusinessTelephoneNumber"); } set { Set("BusinessTelephoneNumber", value); } }
        public string CarTelephoneNumber { get { return Get("CarTelephoneNumber"); } set { Set("CarTelephoneNumber", value); } }
        public string Categories { get { return Get("Categories"); } set { Set("Categories", value); } }
        public string Children { get { return Get("Children"); } set { Set("Children", value); } }
        public string CompanyName { get { return Get("CompanyName"); } set { Set("CompanyName", value); } }
        public string Department { get { return Get("Department"); } set { Set("Department", value); } }
        public string Email1Address { get { return Get("Email1Address"); } set { Set("Email1Address", value); } }
        public string Email2Address { get { return Get("Email2Address"); } set { Set("Email2Address", value); } }
        public string FileAs { get { return Get("FileAs"); } set { Set("FileAs", value); } }
        public string FirstName { get { return Get("FirstName"); } set { Set("FirstName", value); } }
        public string HomeAddress { get { return Get("HomeAddress"); } set { Set("HomeAddress", value); } }
        public string HomeAddressCity { get { return Get("HomeAddressCity"); } set { Set("HomeAddressCity", value); } }
        public string HomeAddressCountry { get { return Get("HomeAddressCountry"); } set { Set("HomeAddressCountry", value); } }
        public string HomeAddressPostalCode { get { return Get("HomeAddressPostalCode"); } set { Set("HomeAddressPostalCode", value); } }
        public string HomeAddressState { get { return Get("HomeAddressState"); } set { Set("HomeAddressState", value); } }
        public string HomeAddressStreet { get { return Get("HomeAddressStreet"); } set { Set("HomeAddressStreet", value); } }
        public string HomeTelephoneNumber { get { return Get("HomeTelephoneNumber"); } set { Set("HomeTelephoneNumber", value); } }
        public string JobTitle { get { return Get("JobTitle"); } set { Set("JobTitle", value); } }
        public string LastName { get { return Get("LastName"); } set { Set("LastName", value); } }
        public string MailingAddressCity { get { return Get("MailingAddressCity"); } set { Set("MailingAddressCity", value); } }
        public string MobileTelephoneNumber { get { return Get("MobileTelephoneNumber"); } set { Set("MobileTelephoneNumber", value); } }
        public string NickName { get { return Get("NickName"); } set { Set("NickName", value); } }
        public string OtherAddress { get { return Get("OtherAddress"); } set { Set("OtherAddress", value); } }
        public string OtherAddressCity { get { return Get("OtherAddressCity"); } set { Set("OtherAddressCity", value); } }
        public string OtherAddressCountry { get { return Get("OtherAddressCountry"); } set { Set("OtherAddressCountry", value); } }
        public string OtherAddressPostalCode { get { return Get("OtherAddressPostalCode"); } set { Set("OtherAddressPostalCode", value); } }
        public string OtherAddressState { get { return Get("OtherAddressState"); } set { Set("OtherAddressState", value); } }
        public string OtherAddressStreet { get { return Get("OtherAddressStreet"); } set { Set("OtherAddressStreet", value); } }
        public string PagerNumber { get { return Get("PagerNumber"); } set { Set("PagerNumber", value); } }
        public string PrimaryTelephoneNumber { get { return Get("PrimaryTelephoneNumber"); } set { Set("PrimaryTelephoneNumber", value); } }
        public string Spouse { get { return Get("Spouse"); } set { Set("Spouse", value); } }
        public string Suffix { get { return Get("Suffix"); } set { Set("Suffix", value); } }
        public string WebPage { get { return Get("WebPage"); } set { Set("WebPage", value); } }
    }
}
