using System.Collections.Generic;

namespace WindowsMobile
{
    /// <summary>
    /// The phone's Today themes: .tsk files in \Windows and under \My Documents; the one in use
    /// is HKCU\Software\Microsoft\Today, Skin.
    /// </summary>
    public static class Theme
    {
        private const string TodayKey = "\\Software\\Microsoft\\Today";
        private const string SkinValue = "Skin";

        /// <summary>The phone paths of all theme files.</summary>
        public static string[] GetAllTheme()
        {
            List<string> list = new List<string>();
            foreach (FileItem item in DirectoryDevice.GetFiles("\\Windows\\"))
            {
                if (item.FileName.ToLower().EndsWith(".tsk"))
                    list.Add(item.FileFullPath);
            }
            Find(new DeviceFolder().Documents, list);
            return list.ToArray();
        }

        private static void Find(string folder, List<string> list)
        {
            foreach (FileItem item in DirectoryDevice.GetDirectorysAndFiles(folder))
            {
                if (item.IsFolder)
                    Find(item.FileFullPath, list);
                else if (item.FileName.ToLower().EndsWith(".tsk"))
                    list.Add(item.FileFullPath);
            }
        }

        /// <summary>The path of the theme in use; empty when none is set.</summary>
        public static string GetCurrentTheme()
        {
            return new RegistryKey(Registry.CurrentUser, TodayKey, RegistryType.KEY_READ).GetString(SkinValue);
        }

        /// <summary>Makes the theme file the one in use.</summary>
        public static bool SetTheme(string path)
        {
            if (!FileDevice.Exists(path))
                return false;
            return new RegistryKey(Registry.CurrentUser, TodayKey, RegistryType.KEY_WRITE).SetString(SkinValue, path);
        }
    }

    /// <summary>Folders of the phone that the suite uses; each path ends with "\".</summary>
    public class DeviceFolder
    {
        /// <summary>The phone's My Documents.</summary>
        public string Documents
        {
            get
            {
                string path = Device.Instance.RAPI.GetDeviceSystemFolderPath(SystemFolders.Personal);
                return path.Length > 0 ? DirectoryDevice.UnifiedPath(path) : string.Empty;
            }
        }

        /// <summary>My Documents on the storage card; empty without a card.</summary>
        public string DocumentsFlashCard
        {
            get
            {
                string card = DeviceInformation.CardName;
                return card.Length > 0 ? DirectoryDevice.UnifiedPath(card) + "My Documents\\" : string.Empty;
            }
        }

        /// <summary>The suite's own folder in My Documents.</summary>
        public string Mobile91
        {
            get
            {
                string documents = Documents;
                return documents.Length > 0 ? documents + "91Mobile\\" : string.Empty;
            }
        }

        /// <summary>The e-book folder in the suite's folder.</summary>
        public string Book
        {
            get
            {
                string folder = Mobile91;
                return folder.Length > 0 ? folder + "Book\\" : string.Empty;
            }
        }

        /// <summary>True when the path is given and the folder is on the phone.</summary>
        public bool Contains(string path)
        {
            return !string.IsNullOrEmpty(path) && DirectoryDevice.Exists(path);
        }
    }
}
