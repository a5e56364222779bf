using System.Collections.Generic;
using System.Text;
using Stubs.Phone;

namespace WindowsMobile
{
    /// <summary>
    /// What the connected phone says about itself. Values are read once and kept until
    /// ClearAllInfo (or the phone goes); a value the phone does not give is -1, or empty text,
    /// which Contains tells apart.
    /// </summary>
    public static class DeviceInformation
    {
        private const int Unknown = -1;
        /// <summary>RefreshByType: the group of storage values (free sizes, card).</summary>
        private const int StorageInfo = 4;
        private static readonly object sync = new object();
        private static Dictionary<string, string> device;
        private static Dictionary<string, object> storage = new Dictionary<string, object>();

        /// <summary>Forgets everything read, so the next use asks the phone again.</summary>
        public static void ClearAllInfo()
        {
            lock (sync)
            {
                device = null;
                storage.Clear();
            }
        }

        /// <summary>Forgets one group of values; 4 is the storage (FreeSize, CardFreeSize, CardName).</summary>
        public static void RefreshByType(int type)
        {
            lock (sync)
            {
                if (type == StorageInfo)
                    storage.Clear();
                else
                    device = null;
            }
        }

        /// <summary>True when the phone gave this value.</summary>
        public static bool Contains(int value)
        {
            return value != Unknown;
        }

        public static bool Contains(string value)
        {
            return !string.IsNullOrEmpty(value);
        }

        /// <summary>The IMEI.</summary>
        public static string Serial
        {
            get { return Text("Serial"); }
        }

        /// <summary>The IMEI's digits alone.</summary>
        public static string SerialFilter
        {
            get { return FilterNumber(Serial); }
        }

        public static string Model
        {
            get { return Text("Model"); }
        }

        /// <summary>0 a Smartphone, 1 a Pocket PC.</summary>
        public static int Param
        {
            get { return Number("Platform"); }
        }

        public static int MajorVersion
        {
            get { return Number("MajorVersion"); }
        }

        public static int MinorVersion
        {
            get { return Number("MinorVersion"); }
        }

        public static int CXScreen
        {
            get { return Number("CXScreen"); }
        }

        public static int CYScreen
        {
            get { return Number("CYScreen"); }
        }

        /// <summary>Height of the menu bar.</summary>
        public static int CYMenu
        {
            get { return Number("CYMenu"); }
        }

        /// <summary>Height of the title (navigation) bar.</summary>
        public static int CYShell
        {
            get { return Number("CYShell"); }
        }

        /// <summary>The phone line: 0 when the radio is off.</summary>
        public static int Line
        {
            get { return Number("Line"); }
        }

        /// <summary>The phone's own number.</summary>
        public static string Subscriber
        {
            get { return Text("Subscriber"); }
        }

        /// <summary>The owner's name as set on the phone (HKCU\ControlPanel\Owner, Name).</summary>
        public static string OwnerName
        {
            get
            {
                RegistryKey key = new RegistryKey(Registry.CurrentUser, AutoRegister.OwnerKey, RegistryType.KEY_READ);
                return key.GetString(AutoRegister.OwnerValue);
            }
        }

        /// <summary>Free space of the main store, in KB.</summary>
        public static long FreeSize
        {
            get { return (long)Storage("FreeSize"); }
        }

        /// <summary>Free space of the storage card in KB; 0 without a card.</summary>
        public static long CardFreeSize
        {
            get { return (long)Storage("CardFreeSize"); }
        }

        /// <summary>The storage card's folder, e.g. "\Storage Card"; empty without a card.</summary>
        public static string CardName
        {
            get { return (string)Storage("CardName"); }
        }

        /// <summary>Keeps the digits of a number, e.g. "35-209900-176148-1" gives "352099001761481".</summary>
        public static string FilterNumber(string number)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char c in number ?? string.Empty)
            {
                if (c >= '0' && c <= '9')
                    sb.Append(c);
            }
            return sb.ToString();
        }

        private static string Text(string key)
        {
            lock (sync)
            {
                if (device == null)
                {
                    List<Dictionary<string, string>> list = AgentStore.List("device", null, null);
                    if (list.Count == 0)
                        return string.Empty;
                    device = list[0];
                }
                return AgentStore.Get(device, key);
            }
        }

        private static int Number(string key)
        {
            int n;
            return int.TryParse(Text(key), out n) ? n : Unknown;
        }

        /// <summary>
        /// The storage card is the root folder that carries the temporary attribute; free sizes
        /// come from the store that holds the folder.
        /// </summary>
        private static object Storage(string key)
        {
            lock (sync)
            {
                if (storage.Count == 0 && Phone.IsConnected)
                {
                    string card = string.Empty;
                    foreach (FileItem item in DirectoryDevice.GetDirectorys("\\"))
                    {
                        if ((item.FileAttributes & (int)System.IO.FileAttributes.Temporary) != 0)
                        {
                            card = item.FileFullPath.TrimEnd('\\');
                            break;
                        }
                    }
                    storage["CardName"] = card;
                    storage["FreeSize"] = Phone.GetFreeSpace("\\") / 1024;
                    storage["CardFreeSize"] = card.Length > 0 ? Phone.GetFreeSpace(card) / 1024 : 0L;
                }
                if (storage.Count == 0)
                    return key == "CardName" ? (object)string.Empty : 0L;
                return storage[key];
            }
        }
    }
}
