using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace WindowsMobile
{
    /// <summary>The programs installed on the phone and the phone's installer.</summary>
    public static class AppDevice
    {
        /// <summary>What an answer to the installer is: a button pressed, or an option chosen.</summary>
        public enum CheckType
        {
            Command = 1,
            Select = 4
        }

        public static List<AppItem> GetApps()
        {
            List<AppItem> list = new List<AppItem>();
            foreach (Dictionary<string, string> record in AgentStore.List("apps", null, null))
            {
                AppItem item = new AppItem();
                item.AppName = AgentStore.Get(record, "AppName");
                item.Name = AgentStore.Get(record, "Name");
                item.Version = AgentStore.Get(record, "Version");
                item.Identifier = AgentStore.Get(record, "Identifier");
                item.ID = AgentStore.GetInt(record, "AppID", 0);
                item.Param = AgentStore.Get(record, "Param");
                item.UpdateTime = AgentStore.GetInt(record, "UpdateTime", 0);
                item.InstallTimeString = AgentStore.Get(record, "InstallTime");
                item.InstallTime = AgentStore.GetDate(record, "InstallTime") ?? DateTime.MinValue;
                item.InstallDir = AgentStore.Get(record, "InstallDir");
                item.Uninstall = AgentStore.Get(record, "Uninstall");
                list.Add(item);
            }
            return list;
        }

        /// <summary>Answers the installer window hWnd: the control pressed or chosen, and its value.</summary>
        public static void CheckInstall(CheckType type, int hWnd, int ctrlId, int dword)
        {
            ByteWriter w = new ByteWriter();
            w.Write((int)type);
            w.Write(hWnd);
            w.Write(ctrlId);
            w.Write(dword);
            Device.Instance.Command.Invoke(Function.CHECKINSTALL, w.Buffer);
        }

        /// <summary>Uninstalls the program listed under appName; false when there is none.</summary>
        public static bool UnInstall(string appName)
        {
            ByteWriter w = new ByteWriter();
            w.Write(appName);
            byte[] answer = Device.Instance.Command.Invoke(Function.UNINSTALLAPP, w.Buffer);
            return answer != null && answer.Length >= 4 && new ByteReader(ref answer).ReadInt32() != 0;
        }
    }

    /// <summary>A program installed on the phone, with what the store knows of it.</summary>
    public class AppItem
    {
        private string appName = string.Empty, name = string.Empty, version = string.Empty, identifier = string.Empty;
        private string param = string.Empty, installTimeString = string.Empty, installDir = string.Empty, uninstall = string.Empty;

        /// <summary>The name the phone lists it under.</summary>
        public string AppName { get { return appName; } set { appName = value ?? string.Empty; } }
        /// <summary>The store's name.</summary>
        public string Name { get { return name; } set { name = value ?? string.Empty; } }
        public string Version { get { return version; } set { version = value ?? string.Empty; } }
        public string Identifier { get { return identifier; } set { identifier = value ?? string.Empty; } }
        /// <summary>The store's id.</summary>
        public int ID { get; set; }
        /// <summary>The platform the package is for.</summary>
        public string Param { get { return param; } set { param = value ?? string.Empty; } }
        public int UpdateTime { get; set; }
        public DateTime InstallTime { get; set; }
        /// <summary>The install time as the phone gave it; empty when unknown.</summary>
        public string InstallTimeString { get { return installTimeString; } set { installTimeString = value ?? string.Empty; } }
        public string InstallDir { get { return installDir; } set { installDir = value ?? string.Empty; } }
        /// <summary>The name to uninstall it by.</summary>
        public string Uninstall { get { return uninstall; } set { uninstall = value ?? string.Empty; } }
    }

    /// <summary>
    /// A package from the store. Made from a download URL it reads the f_* values of the query
    /// (f_id, f_name, f_identifier, f_version, f_psys, f_infoupt_time) and ext, and is saved as
    /// Name.ext in the temp folder; UrlCorrect says the URL named a package.
    /// </summary>
    public class AppFileItem
    {
        private string filePath = string.Empty, ext = string.Empty, name = string.Empty, appName = string.Empty;
        private string fileName = string.Empty, url = string.Empty, identifier = string.Empty, version = string.Empty, param = string.Empty;

        public AppFileItem()
        {
        }

        public AppFileItem(string url)
        {
            this.URL = url;
            int query = (url ?? string.Empty).IndexOf('?');
            if (query < 0)
                return;
            foreach (string pair in url.Substring(query + 1).Split('&'))
            {
                int eq = pair.IndexOf('=');
                if (eq <= 0)
                    continue;
                string value = Uri.UnescapeDataString(pair.Substring(eq + 1).Replace('+', ' '));
                int n;
                switch (pair.Substring(0, eq).ToLower())
                {
                    case "f_id": if (int.TryParse(value, out n)) ID = n; break;
                    case "f_name": Name = value; break;
                    case "f_identifier": Identifier = value; break;
                    case "f_version": Version = value; break;
                    case "f_psys": Param = value; break;
                    case "f_infoupt_time": if (int.TryParse(value, out n)) UpdateTime = n; break;
                    case "ext": Ext = value; break;
                }
            }
            UrlCorrect = ID > 0 && Name.Length > 0 && Ext.Length > 0;
            if (UrlCorrect)
            {
                string file = Name + "." + Ext.TrimStart('.');
                foreach (char c in Path.GetInvalidFileNameChars())
                    file = file.Replace(c, '_');
                FileName = file;
                FilePath = Path.Combine(Path.GetTempPath(), file);
            }
        }

        public bool UrlCorrect { get; private set; }
        public string URL { get { return url; } set { url = value ?? string.Empty; } }
        public int ID { get; set; }
        public string Name { get { return name; } set { name = value ?? string.Empty; } }
        public string AppName { get { return appName; } set { appName = value ?? string.Empty; } }
        public string Identifier { get { return identifier; } set { identifier = value ?? string.Empty; } }
        public string Version { get { return version; } set { version = value ?? string.Empty; } }
        public string Param { get { return param; } set { param = value ?? string.Empty; } }
        public int UpdateTime { get; set; }
        /// <summary>The package type: "cab", "zip" or "rar", with or without the dot.</summary>
        public string Ext { get { return ext; } set { ext = value ?? string.Empty; } }
        public string FileName { get { return fileName; } set { fileName = value ?? string.Empty; } }
        /// <summary>Where the package is (or will be downloaded) on the computer.</summary>
        public string FilePath { get { return filePath; } set { filePath = value ?? string.Empty; } }
    }

    /// <summary>
    /// Registration of programs on the phone: the owner's name (HKCU\ControlPanel\Owner, Name)
    /// and the codes bought for programs (HKLM\Software\PriviZo\AutoRegister, one value per
    /// program identifier), which AutoRegister.exe on the phone applies.
    /// </summary>
    public class AutoRegister
    {
        internal const string OwnerKey = "\\ControlPanel\\Owner";
        internal const string OwnerValue = "Name";
        private const string CodeKey = "\\Software\\PriviZo\\AutoRegister";

        public static bool SetOwnerName(string name)
        {
            if (string.IsNullOrEmpty(name))
                return false;
            return new RegistryKey(Registry.CurrentUser, OwnerKey, RegistryType.KEY_WRITE).SetString(OwnerValue, name);
        }

        public bool SetRegisterCode(string identifier, string code)
        {
            if (string.IsNullOrEmpty(identifier) || string.IsNullOrEmpty(code))
                return false;
            return new RegistryKey(Registry.LocalMachine, CodeKey, RegistryType.KEY_WRITE).SetString(identifier, code);
        }
    }
}
