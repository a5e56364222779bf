using System.Collections.Generic;
using System.Text;
using Stubs.Phone;

namespace WindowsMobile
{
    /// <summary>The phone's registry hives.</summary>
    public enum Registry
    {
        ClassesRoot,
        CurrentUser,
        LocalMachine
    }

    /// <summary>Access to a key: KEY_READ to read, KEY_WRITE to set values (the Win32 numbers).</summary>
    public enum RegistryType
    {
        KEY_READ = 0x20019,
        KEY_WRITE = 0x20006
    }

    /// <summary>A value's type (REG_SZ 1, REG_DWORD 4) and data as the phone keeps them.</summary>
    public class ValueItem
    {
        public int ValueType { get; set; }

        /// <summary>The data: UTF-16 text for REG_SZ, 4 bytes for REG_DWORD.</summary>
        public byte[] ValueData { get; set; }
    }

    /// <summary>
    /// A key of the phone's registry, e.g. (LocalMachine, "\Software\Apps\", KEY_READ). Its values
    /// are read when the key is opened; a key that is not there has none.
    /// </summary>
    public class RegistryKey
    {
        private string hive;
        private string path;
        private RegistryType access;
        private SortedList<string, ValueItem> values = new SortedList<string, ValueItem>();

        public RegistryKey(Registry registry, string path, RegistryType access)
        {
            switch (registry)
            {
                case Registry.ClassesRoot: hive = "HKEY_CLASSES_ROOT"; break;
                case Registry.CurrentUser: hive = "HKEY_CURRENT_USER"; break;
                default: hive = "HKEY_LOCAL_MACHINE"; break;
            }
            this.path = (path ?? string.Empty).Trim('\\');
            this.access = access;
            foreach (RegValue v in Phone.RegEnumValues(hive, this.path) ?? new RegValue[0])
            {
                ValueItem item = new ValueItem();
                item.ValueType = v.Type;
                item.ValueData = v.Data;
                values[v.Name] = item;
            }
        }

        public IEnumerable<KeyValuePair<string, ValueItem>> ValueCollection
        {
            get { return values; }
        }

        /// <summary>A REG_SZ value's text; empty when it is not there.</summary>
        internal string GetString(string name)
        {
            ValueItem item;
            if (!values.TryGetValue(name, out item) || item.ValueType != 1)
                return string.Empty;
            return Encoding.Unicode.GetString(item.ValueData).TrimEnd('\0');
        }

        /// <summary>Sets a REG_SZ value on the phone; the key must be open with KEY_WRITE.</summary>
        internal bool SetString(string name, string value)
        {
            if (access != RegistryType.KEY_WRITE)
                return false;
            byte[] data = Encoding.Unicode.GetBytes(value ?? string.Empty);
            if (!Phone.RegSetValue(hive, path, name, 1, data))
                return false;
            ValueItem item = new ValueItem();
            item.ValueType = 1;
            item.ValueData = data;
            values[name] = item;
            return true;
        }
    }
}
