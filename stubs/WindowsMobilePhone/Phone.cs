// Stand-in for a Windows Mobile phone on the ActiveSync cable, with the suite's agent running on
// it. Not part of the product: the WindowsMobile classes (part 014) call it where on Windows they
// call RAPI (files, registry, processes) or talk to the phone-side agent over its socket.
//
// The phone is the folder named by the environment variable PCSUITE_PHONE; unset, or a folder
// that does not exist, means no phone is connected. In that folder:
//   files\          the phone's file system ("\" is this folder). The root folder named by
//                   Card= in device.txt is the storage card.
//   device.txt      device information: Serial, Model, Platform (0 Smartphone, 1 Pocket PC),
//                   MajorVersion, MinorVersion, CXScreen, CYScreen, CYMenu, CYShell, Line (1 the
//                   radio is on), Subscriber (own number), StoreSize and CardSize (KB), Card.
//   registry.txt    the registry: [HKEY_...\key] sections of name=value lines (dword:N numbers).
//   contacts.txt, smsfolders.txt, messages.txt, tasks.txt, appointments.txt, calllog.txt,
//   apps.txt, reader.txt, processes.txt, windows.txt
//                   the stores the agent reads and writes: records of name=value lines with a
//                   blank line between records; a line starting with a space continues the value
//                   above on a new line.
//   screen.png      what the phone's screen shows, which the agent captures.
// What the program changes on the phone is written back to these files, so point PCSUITE_PHONE
// at a copy of sample\ (the sample phone). The agent's commands and packets work once the PC has
// started it (Phone.StartAgent, which Agent.Check calls).
//
// Device events. Drop a text file of name=value lines into <phone>\events\; it is handled within
// a second and deleted. Tests call the same methods directly.
//   event=disconnect              cable out                        Phone.Plug(false)
//   event=connect                 cable in, or the phone back on   Phone.Plug(true)
//   event=sms from=N body=T       a message arrives in the Inbox   Phone.ReceiveSms(N, T)
//   event=call number=N           an incoming call (TAPI)          Phone.Call(N)
//   event=hangup                  the call ends (kept in calllog)  Phone.HangUp()
//                                 (an incoming call, or one the PC dialled with DIAL)
//   event=register id=N text=T    AutoRegister.exe's result        Phone.RegisterResult(N, T)
// Changes under files\ are reported (create, mkdir, update, delete, rmdir; a rename shows as
// delete and create) while the PC has asked for file notifications. Install prompts follow an
// INSTALLAPP command: the phone's installer asks, the PC answers through CHECKINSTALL.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Threading;

namespace Stubs.Phone
{
    /// <summary>One entry of a phone folder, as RAPI's CeFindAllFiles gives it.</summary>
    public class FileEntry
    {
        public string Name;
        public bool IsDirectory;
        public int Attributes;
        public long Size;
        public DateTime CreationTime;
        public DateTime LastAccessTime;
        public DateTime LastWriteTime;
    }

    /// <summary>One registry value: REG_SZ (1) as UTF-16 text, REG_DWORD (4) as 4 bytes.</summary>
    public class RegValue
    {
        public string Name;
        public int Type;
        public byte[] Data;
    }

    public static partial class Phone
    {
        public const string Setting = "PCSUITE_PHONE";

        /// <summary>ActiveSync: the phone came on the cable.</summary>
        public static event Action Connected;
        /// <summary>ActiveSync: the phone left the cable or was turned off.</summary>
        public static event Action Disconnected;
        /// <summary>The agent's socket: one packet (type, data) sent by the phone.</summary>
        public static event Action<int, byte[]> Message;

        static readonly object sync = new object();
        static readonly object announceSync = new object();
        static Timer timer;
        static int polling;
        static string stateRoot;
        static bool unplugged, poweredOff, rebooting, announced;

        /// <summary>The phone's folder, or null when no phone is there.</summary>
        public static string Root
        {
            get
            {
                string root = Environment.GetEnvironmentVariable(Setting);
                if (string.IsNullOrEmpty(root))
                    return null;
                root = Path.GetFullPath(root);
                lock (sync)
                {
                    if (root != stateRoot)
                    {
                        // Another phone: it starts plugged in, powered on, with the agent stopped.
                        stateRoot = root;
                        unplugged = poweredOff = rebooting = false;
                        agentRunning = notifyOn = false;
                    }
                }
                return Directory.Exists(root) ? root : null;
            }
        }

        public static bool IsConnected
        {
            get { return Root != null && !unplugged && !poweredOff && !rebooting; }
        }

        /// <summary>Starts the once-a-second check (connection, event files, file changes).</summary>
        public static void Start()
        {
            lock (sync)
            {
                if (timer == null)
                    timer = new Timer(delegate { Poll(); }, null, 1000, 1000);
            }
        }

        /// <summary>Announces a connection change, then handles event files and file changes.</summary>
        public static void Poll()
        {
            if (Interlocked.Exchange(ref polling, 1) == 1)
                return;
            try
            {
                rebooting = false;
                Announce();
                if (Root != null)
                    HandleEventFiles();
                if (IsConnected)
                    ReportFileChanges();
            }
            catch (Exception ex)
            {
                Console.WriteLine("phone stand-in: " + ex.Message);
            }
            finally
            {
                polling = 0;
            }
        }

        static void Announce()
        {
            bool now;
            lock (announceSync)
            {
                now = IsConnected;
                if (now == announced)
                    return;
                announced = now;
                if (!now)
                    agentRunning = notifyOn = false;
            }
            Action handler = now ? Connected : Disconnected;
            if (handler != null)
                handler();
        }

        static void Post(int type, byte[] data)
        {
            Action<int, byte[]> handler = Message;
            if (handler != null)
                handler(type, data);
        }

        #region Triggers
        /// <summary>Cable in (true) or out (false). Plugging in also turns a phone that was off on.</summary>
        public static void Plug(bool plugged)
        {
            unplugged = !plugged;
            if (plugged)
                poweredOff = false;
            Announce();
        }

        static void HandleEventFiles()
        {
            string folder = Path.Combine(Root, "events");
            if (!Directory.Exists(folder))
                return;
            string[] files = Directory.GetFiles(folder, "*.txt");
            Array.Sort(files, StringComparer.Ordinal);
            foreach (string file in files)
            {
                List<Dictionary<string, string>> list = ReadRecords(file);
                File.Delete(file);
                if (list.Count == 0)
                    continue;
                Dictionary<string, string> e = list[0];
                switch (Get(e, "event").ToLowerInvariant())
                {
                    case "disconnect": Plug(false); break;
                    case "connect": Plug(true); break;
                    case "sms": ReceiveSms(Get(e, "from"), Get(e, "body")); break;
                    case "call": Call(Get(e, "number")); break;
                    case "hangup": HangUp(); break;
                    case "register": RegisterResult(ToInt(Get(e, "id")), Get(e, "text")); break;
                    default: Console.WriteLine("phone stand-in: unknown event in " + file); break;
                }
            }
        }
        #endregion

        #region File system (RAPI)
        static string FilesRoot
        {
            get { return Path.Combine(Root, "files"); }
        }

        /// <summary>
        /// The local path of a phone path. The phone ignores case, so each part matches an existing
        /// entry whatever its case; parts that do not exist yet keep the given spelling.
        /// </summary>
        static string Local(string devicePath)
        {
            string local = FilesRoot;
            foreach (string part in (devicePath ?? "").Split(new char[] { '\\', '/' }, StringSplitOptions.RemoveEmptyEntries))
            {
                if (part == "." || part == "..")
                    continue;
                string next = Path.Combine(local, part);
                if (!File.Exists(next) && !Directory.Exists(next) && Directory.Exists(local))
                {
                    foreach (string entry in Directory.GetFileSystemEntries(local))
                    {
                        if (string.Equals(Path.GetFileName(entry), part, StringComparison.OrdinalIgnoreCase))
                        {
                            next = entry;
                            break;
                        }
                    }
                }
                local = next;
            }
            return local;
        }

        static FileEntry ToEntry(string local)
        {
            FileEntry e = new FileEntry();
            FileSystemInfo info;
            if (Directory.Exists(local))
            {
                info = new DirectoryInfo(local);
                e.IsDirectory = true;
                e.Attributes = 0x10;
                // The storage card is a root folder marked temporary, as on the phone.
                if (Path.GetDirectoryName(local.TrimEnd(Path.DirectorySeparatorChar)) == FilesRoot
                    && string.Equals(info.Name, Get(DeviceRecord(), "Card"), StringComparison.OrdinalIgnoreCase))
                    e.Attributes |= 0x100;
            }
            else if (File.Exists(local))
            {
                FileInfo file = new FileInfo(local);
                info = file;
                e.Size = file.Length;
                e.Attributes = 0x20 | (file.IsReadOnly ? 1 : 0);
            }
            else
            {
                return null;
            }
            e.Name = info.Name;
            e.CreationTime = info.CreationTime;
            e.LastAccessTime = info.LastAccessTime;
            e.LastWriteTime = info.LastWriteTime;
            return e;
        }

        /// <summary>The entry of a file or folder, or null when it is not there.</summary>
        public static FileEntry GetEntry(string devicePath)
        {
            return IsConnected ? ToEntry(Local(devicePath)) : null;
        }

        /// <summary>The entries of a folder sorted by name, or null when it is not a folder.</summary>
        public static FileEntry[] FindFiles(string devicePath)
        {
            if (!IsConnected)
                return null;
            string local = Local(devicePath);
            if (!Directory.Exists(local))
                return null;
            string[] names = Directory.GetFileSystemEntries(local);
            Array.Sort(names, StringComparer.OrdinalIgnoreCase);
            List<FileEntry> list = new List<FileEntry>();
            foreach (string name in names)
            {
                FileEntry e = ToEntry(name);
                if (e != null)
                    list.Add(e);
            }
            return list.ToArray();
        }

        /// <summary>Creates one folder; its parent must exist.</summary>
        public static bool CreateDirectory(string devicePath)
        {
            if (!IsConnected)
                return false;
            string local = Local(devicePath);
            if (File.Exists(local) || Directory.Exists(local) || !Directory.Exists(Path.GetDirectoryName(local)))
                return false;
            Directory.CreateDirectory(local);
            return true;
        }

        /// <summary>Removes an empty folder.</summary>
        public static bool RemoveDirectory(string devicePath)
        {
            if (!IsConnected)
                return false;
            string local = Local(devicePath);
            if (local == FilesRoot || !Directory.Exists(local) || Directory.GetFileSystemEntries(local).Length > 0)
                return false;
            Directory.Delete(local);
            return true;
        }

        public static bool DeleteFile(string devicePath)
        {
            if (!IsConnected)
                return false;
            string local = Local(devicePath);
            if (!File.Exists(local))
                return false;
            File.Delete(local);
            return true;
        }

        /// <summary>Moves or renames a file or folder; the target must not exist.</summary>
        public static bool MoveFile(string source, string dest)
        {
            if (!IsConnected)
                return false;
            string from = Local(source), to = Local(dest);
            if (from == FilesRoot || File.Exists(to) || Directory.Exists(to) || !Directory.Exists(Path.GetDirectoryName(to)))
                return false;
            if (Directory.Exists(from))
            {
                if (to.StartsWith(from + Path.DirectorySeparatorChar))
                    return false;
                Directory.Move(from, to);
            }
            else if (File.Exists(from))
            {
                File.Move(from, to);
            }
            else
            {
                return false;
            }
            return true;
        }

        /// <summary>Copies a file on the phone.</summary>
        public static bool CopyFile(string source, string dest, bool failIfExists)
        {
            if (!IsConnected)
                return false;
            string from = Local(source), to = Local(dest);
            if (!File.Exists(from) || Directory.Exists(to) || (failIfExists && File.Exists(to)) || !Directory.Exists(Path.GetDirectoryName(to)))
                return false;
            File.Copy(from, to, true);
            return true;
        }

        /// <summary>Opens a phone file for reading, or null.</summary>
        public static Stream OpenRead(string devicePath)
        {
            if (!IsConnected)
                return null;
            string local = Local(devicePath);
            return File.Exists(local) ? File.OpenRead(local) : null;
        }

        /// <summary>Creates or overwrites a phone file, or null when its folder is missing.</summary>
        public static Stream OpenWrite(string devicePath)
        {
            if (!IsConnected)
                return null;
            string local = Local(devicePath);
            if (Directory.Exists(local) || !Directory.Exists(Path.GetDirectoryName(local)))
                return null;
            return new FileStream(local, FileMode.Create, FileAccess.Write);
        }

        /// <summary>
        /// Free bytes of the store holding the path: the storage card's size (CardSize) or the main
        /// store's (StoreSize), in KB in device.txt, less the files on it.
        /// </summary>
        public static long GetFreeSpace(string devicePath)
        {
            if (!IsConnected)
                return 0;
            Dictionary<string, string> device = DeviceRecord();
            string card = Get(device, "Card");
            string cardLocal = card.Length > 0 ? Local("\\" + card) : null;
            string local = Local(devicePath);
            bool onCard = cardLocal != null && Directory.Exists(cardLocal)
                && (local == cardLocal || local.StartsWith(cardLocal + Path.DirectorySeparatorChar));
            long size = (long)ToInt(Get(device, onCard ? "CardSize" : "StoreSize")) * 1024;
            long used = onCard ? UsedBytes(cardLocal, null) : UsedBytes(FilesRoot, cardLocal);
            return Math.Max(0, size - used);
        }

        static long UsedBytes(string folder, string skip)
        {
            long sum = 0;
            foreach (string file in Directory.GetFiles(folder))
                sum += new FileInfo(file).Length;
            foreach (string dir in Directory.GetDirectories(folder))
                if (dir != skip)
                    sum += UsedBytes(dir, skip);
            return sum;
        }

        /// <summary>CeGetSpecialFolderPath for CSIDL_PERSONAL (5) and CSIDL_FAVORITES (6).</summary>
        public static string GetSpecialFolderPath(int csidl)
        {
            if (!IsConnected)
                return null;
            switch (csidl)
            {
                case 5: return "\\My Documents";
                case 6: return "\\Windows\\Favorites";
                default: return null;
            }
        }

        /// <summary>A phone shortcut is a text file "length#target".</summary>
        public static bool CreateShortcut(string shortcut, string target)
        {
            Stream s = OpenWrite(shortcut);
            if (s == null)
                return false;
            using (StreamWriter w = new StreamWriter(s, Encoding.Default))
                w.Write(target.Length + "#" + target);
            return true;
        }

        public static string GetShortcutTarget(string shortcut)
        {
            Stream s = OpenRead(shortcut);
            if (s == null)
                return null;
            string text;
            using (StreamReader r = new StreamReader(s, Encoding.Default))
                text = r.ReadToEnd().Trim();
            int hash = text.IndexOf('#');
            return hash >= 0 ? text.Substring(hash + 1) : text;
        }

        /// <summary>
        /// Starts a program (or opens a file) on the phone: it shows in processes.txt and, with a
        /// window titled by its name, in windows.txt.
        /// </summary>
        public static bool CreateProcess(string devicePath, string arguments)
        {
            FileEntry entry = GetEntry(devicePath);
            if (entry == null || entry.IsDirectory)
                return false;
            lock (sync)
            {
                List<Dictionary<string, string>> processes = Load("processes");
                List<Dictionary<string, string>> windows = Load("windows");
                int pid = NextId(processes, "pid");
                Dictionary<string, string> p = NewRecord();
                p["pid"] = pid.ToString();
                p["name"] = entry.Name;
                p["path"] = "\\" + devicePath.TrimStart('\\');
                p["args"] = arguments ?? "";
                processes.Add(p);
                Dictionary<string, string> w = NewRecord();
                w["hwnd"] = NextId(windows, "hwnd").ToString();
                w["title"] = Path.GetFileNameWithoutExtension(entry.Name);
                w["pid"] = pid.ToString();
                windows.Insert(0, w);
                Save("processes", processes);
                Save("windows", windows);
            }
            return true;
        }
        #endregion

        #region Registry (RAPI)
        /// <summary>The values of a key, or null when the key is not there.</summary>
        public static RegValue[] RegEnumValues(string hive, string key)
        {
            if (!IsConnected)
                return null;
            List<KeyValuePair<string, List<string>>> sections = ReadRegistry();
            int i = FindSection(sections, hive, key);
            if (i < 0)
                return null;
            List<RegValue> values = new List<RegValue>();
            foreach (string line in sections[i].Value)
            {
                int eq = line.IndexOf('=');
                if (eq <= 0)
                    continue;
                RegValue v = new RegValue();
                v.Name = line.Substring(0, eq);
                string text = line.Substring(eq + 1);
                if (text.StartsWith("dword:", StringComparison.OrdinalIgnoreCase))
                {
                    v.Type = 4;
                    v.Data = BitConverter.GetBytes(ToInt(text.Substring(6)));
                }
                else
                {
                    v.Type = 1;
                    v.Data = Encoding.Unicode.GetBytes(text);
                }
                values.Add(v);
            }
            return values.ToArray();
        }

        /// <summary>Sets a REG_SZ (1) or REG_DWORD (4) value, creating the key.</summary>
        public static bool RegSetValue(string hive, string key, string name, int type, byte[] data)
        {
            if (!IsConnected || (type != 1 && type != 4) || name.IndexOf('=') >= 0)
                return false;
            string text = type == 4 ? "dword:" + BitConverter.ToInt32(data, 0) : Encoding.Unicode.GetString(data).TrimEnd('\0');
            if (text.IndexOf('\n') >= 0)
                return false;
            lock (sync)
            {
                List<KeyValuePair<string, List<string>>> sections = ReadRegistry();
                int i = FindSection(sections, hive, key);
                if (i < 0)
                {
                    sections.Add(new KeyValuePair<string, List<string>>(hive + "\\" + key.Trim('\\'), new List<string>()));
                    i = sections.Count - 1;
                }
                List<string> lines = sections[i].Value;
                lines.RemoveAll(l => l.StartsWith(name + "=", StringComparison.OrdinalIgnoreCase));
                lines.Add(name + "=" + text);
                StringBuilder sb = new StringBuilder();
                foreach (KeyValuePair<string, List<string>> s in sections)
                {
                    sb.Append('[').Append(s.Key).Append(']').Append('\n');
                    foreach (string l in s.Value)
                        sb.Append(l).Append('\n');
                    sb.Append('\n');
                }
                File.WriteAllText(Path.Combine(Root, "registry.txt"), sb.ToString());
            }
            return true;
        }

        static List<KeyValuePair<string, List<string>>> ReadRegistry()
        {
            List<KeyValuePair<string, List<string>>> sections = new List<KeyValuePair<string, List<string>>>();
            string file = Path.Combine(Root, "registry.txt");
            if (!File.Exists(file))
                return sections;
            foreach (string raw in File.ReadAllLines(file))
            {
                string line = raw.TrimEnd('\r');
                if (line.StartsWith("[") && line.EndsWith("]"))
                    sections.Add(new KeyValuePair<string, List<string>>(line.Substring(1, line.Length - 2), new List<string>()));
                else if (line.Trim().Length > 0 && !line.StartsWith("#") && sections.Count > 0)
                    sections[sections.Count - 1].Value.Add(line);
            }
            return sections;
        }

        static int FindSection(List<KeyValuePair<string, List<string>>> sections, string hive, string key)
        {
            string name = hive + "\\" + key.Trim('\\');
            return sections.FindIndex(s => string.Equals(s.Key.TrimEnd('\\'), name.TrimEnd('\\'), StringComparison.OrdinalIgnoreCase));
        }
        #endregion
    }
}
