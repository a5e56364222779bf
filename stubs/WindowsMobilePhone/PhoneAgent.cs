// Stand-in for the suite's agent on the phone (see Phone.cs): it answers the commands the PC
// sends (WindowsMobile.Function) over the data in the phone's stores and sends the phone's events
// back as packets. Not part of the product.
//
// Wire format, the same as WindowsMobile.ByteWriter: Int32 and Int64 little-endian, bool as an
// Int32 0/1, text as an Int32 byte count and UTF-16 bytes, DateTime as Int64 ticks, a record as
// an Int32 count of name/value text pairs, IDs of messages and folders as 4-byte Int32.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Threading;

namespace Stubs.Phone
{
    public static partial class Phone
    {
        // Commands: the numbers of WindowsMobile.Function.
        const int RunAgent = 1, InstallApp = 2, CheckInstall = 3, List = 4, Add = 5, Update = 6,
            SmsSetFlags = 10, SmsDelete = 11, SmsMove = 12, SmsSend = 13, SmsCreate = 14,
            WindowShow = 20, WindowClose = 21, ProcessKill = 22, PowerOff = 30, PowerReboot = 31,
            FileNotify = 40, ScreenCapture = 50, Dial = 60;
        const int UninstallApp = 7;
        // Packets: the numbers SocketMessage reads.
        const int MsgAgentConnect = 1, MsgSmsCreated = 2, MsgTapi = 3, MsgFileChange = 4,
            MsgInstallProgress = 5, MsgInstallSelect = 6, MsgInstallDelete = 7, MsgInstallClose = 8,
            MsgRegister = 9;
        // Message flags (MAPI): read, and written on this phone.
        const int FlagRead = 0x01, FlagFromMe = 0x20;
        // SMS folder masks of the system folders: drafts, inbox, outbox, sent, deleted.
        const int MaskInbox = 2, MaskSent = 4;
        // The control IDs of the phone installer's buttons.
        const int IdOk = 1, IdYes = 6, IdNo = 7, IdInstall = 15626, IdInstallCancel = 15627, IdRadio1 = 15650;

        static readonly string[] stores = { "contacts", "smsfolders", "messages", "tasks", "appointments",
            "calllog", "apps", "reader", "processes", "windows", "device" };
        static bool agentRunning, notifyOn;
        static Dictionary<string, FileEntry> snapshot;
        static Dictionary<string, string> install;
        static int installChoice, callHandle;
        static string callNumber;
        static DateTime callStart;
        static bool callOutgoing;

        /// <summary>Starts the agent; it connects back and says who the phone is.</summary>
        public static bool StartAgent()
        {
            if (!IsConnected)
                return false;
            agentRunning = true;
            Dictionary<string, string> device = DeviceRecord();
            Wire w = new Wire();
            w.Write(Get(device, "Serial"));
            w.Write(Get(device, "Model"));
            Post(MsgAgentConnect, w.ToArray());
            return true;
        }

        /// <summary>One command to the agent; null when the phone or the agent is not there.</summary>
        public static byte[] Invoke(int function, byte[] data)
        {
            if (!IsConnected)
                return null;
            if (function == RunAgent)
            {
                StartAgent();
                return new byte[0];
            }
            if (!agentRunning)
                return null;
            WireReader r = new WireReader(data ?? new byte[0]);
            Wire w = new Wire();
            lock (sync)
            {
                switch (function)
                {
                    case List: ListRecords(r, w); break;
                    case Add: AddRecords(r, w); break;
                    case Update: UpdateRecord(r, w); break;
                    case SmsSetFlags:
                    case SmsDelete:
                    case SmsMove: ChangeMessages(function, r, w); break;
                    case SmsSend: SendSms(r, w); break;
                    case SmsCreate: CreateMessages(r, w); break;
                    case WindowShow:
                    case WindowClose:
                    case ProcessKill: ChangeProcesses(function, r.Int32(), w); break;
                    case InstallApp: StartInstall(r, w); break;
                    case CheckInstall: AnswerInstall(r); break;
                    case UninstallApp: RemoveApp(r.String(), w); break;
                    case PowerOff: poweredOff = true; break;
                    case PowerReboot: rebooting = true; break;
                    case FileNotify:
                        notifyOn = r.Bool();
                        snapshot = notifyOn ? Snapshot() : null;
                        break;
                    case ScreenCapture: w.Write(ScreenPicture()); break;
                    case Dial: w.Write(DialNumber(r.String())); break;
                    default: return null;
                }
            }
            if (function == PowerOff || function == PowerReboot)
                Announce();
            return w.ToArray();
        }

        #region Stores
        static void ListRecords(WireReader r, Wire w)
        {
            string store = CheckStore(r.String());
            string key = r.String(), value = r.String();
            List<Dictionary<string, string>> list = Load(store).FindAll(x => key.Length == 0 || Get(x, key) == value);
            w.Write(list.Count);
            foreach (Dictionary<string, string> rec in list)
                w.Write(rec);
        }

        static void AddRecords(WireReader r, Wire w)
        {
            string store = CheckStore(r.String());
            List<Dictionary<string, string>> list = Load(store);
            int count = r.Int32();
            w.Write(count);
            for (int i = 0; i < count; i++)
            {
                Dictionary<string, string> rec = r.Record();
                int id = NextId(list, "id");
                rec["id"] = id.ToString();
                list.Add(rec);
                w.Write(id);
            }
            Save(store, list);
        }

        static void UpdateRecord(WireReader r, Wire w)
        {
            string store = CheckStore(r.String());
            Dictionary<string, string> rec = r.Record();
            List<Dictionary<string, string>> list = Load(store);
            int i = list.FindIndex(x => Get(x, "id") == Get(rec, "id"));
            if (i >= 0)
            {
                list[i] = rec;
                Save(store, list);
            }
            w.Write(i >= 0);
        }

        static string CheckStore(string store)
        {
            if (Array.IndexOf(stores, store) < 0)
                throw new ArgumentException("no store " + store);
            return store;
        }

        internal static Dictionary<string, string> DeviceRecord()
        {
            List<Dictionary<string, string>> list = Load("device");
            return list.Count > 0 ? list[0] : NewRecord();
        }
        #endregion

        /// <summary>The phone's screen: the picture in screen.png, or no bytes without one.</summary>
        static byte[] ScreenPicture()
        {
            string file = Path.Combine(Root, "screen.png");
            return File.Exists(file) ? File.ReadAllBytes(file) : new byte[0];
        }

        #region Messages
        static void ChangeMessages(int function, WireReader r, Wire w)
        {
            string folder = ToInt(r.Bytes()).ToString();
            string dest = function == SmsMove ? ToInt(r.Bytes()).ToString() : null;
            int count = r.Int32();
            List<int> ids = new List<int>();
            for (int i = 0; i < count; i++)
                ids.Add(ToInt(r.Bytes()));
            bool read = function == SmsSetFlags && r.Bool();

            List<Dictionary<string, string>> messages = Load("messages");
            if (dest != null && !Load("smsfolders").Exists(f => Get(f, "id") == dest))
                ids.Clear();
            List<int> done = new List<int>();
            foreach (int id in ids)
            {
                int i = messages.FindIndex(m => Get(m, "id") == id.ToString() && Get(m, "folder") == folder);
                if (i < 0)
                    continue;
                if (function == SmsDelete)
                    messages.RemoveAt(i);
                else if (function == SmsMove)
                    messages[i]["folder"] = dest;
                else
                    messages[i]["flags"] = (read ? ToInt(Get(messages[i], "flags")) | FlagRead : ToInt(Get(messages[i], "flags")) & ~FlagRead).ToString();
                done.Add(id);
            }
            Save("messages", messages);
            w.Write(done.Count);
            foreach (int id in done)
                w.Write(BitConverter.GetBytes(id));
        }

        /// <summary>Sends a message; without a radio (Line=0) it fails, else it lands in Sent Items.</summary>
        static void SendSms(WireReader r, Wire w)
        {
            int count = r.Int32();
            List<string> to = new List<string>();
            for (int i = 0; i < count; i++)
            {
                string name = r.String(), number = r.String();
                to.Add(name.Length > 0 ? "\"" + name + "\" <" + number + ">" : number);
            }
            string body = r.String();
            if (Get(DeviceRecord(), "Line") == "0" || to.Count == 0)
            {
                w.Write(false);
                return;
            }
            Dictionary<string, string> m = NewRecord();
            m["folder"] = FolderId(MaskSent, "");
            m["flags"] = (FlagRead | FlagFromMe).ToString();
            m["time"] = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
            m["to"] = string.Join(";", to.ToArray());
            m["body"] = body;
            AddMessage(m);
            w.Write(true);
        }

        /// <summary>Writes messages into a folder, creating the folder path as needed.</summary>
        static void CreateMessages(WireReader r, Wire w)
        {
            int mask = r.Int32();
            string folder = FolderId(mask, r.String());
            int count = 0;
            while (!r.End)
            {
                Dictionary<string, string> m = NewRecord();
                m["folder"] = folder;
                m["flags"] = r.Int32().ToString();
                m["time"] = r.Date().ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                m["from"] = r.String();
                m["fromname"] = r.String();
                m["to"] = r.String();
                m["body"] = r.String();
                AddMessage(m);
                count++;
            }
            w.Write(count);
        }

        static Dictionary<string, string> AddMessage(Dictionary<string, string> m)
        {
            List<Dictionary<string, string>> messages = Load("messages");
            m["id"] = NextId(messages, "id").ToString();
            messages.Add(m);
            Save("messages", messages);
            return m;
        }

        /// <summary>
        /// The folder for a mask and path such as "\Inbox\Work\". A system mask starts at that
        /// system folder, whose own name is the path's first part in any language; mask 0 starts at
        /// the top. Missing folders are created.
        /// </summary>
        static string FolderId(int mask, string path)
        {
            List<Dictionary<string, string>> folders = Load("smsfolders");
            List<string> parts = new List<string>(path.Split(new char[] { '\\', '/' }, StringSplitOptions.RemoveEmptyEntries));
            string current = "0";
            if (mask != 0)
            {
                Dictionary<string, string> root = folders.Find(f => Get(f, "parent") == "0" && Get(f, "mask") == mask.ToString());
                if (root != null)
                {
                    current = Get(root, "id");
                    if (parts.Count > 0)
                        parts.RemoveAt(0);
                }
            }
            foreach (string part in parts)
            {
                string parent = current;
                Dictionary<string, string> f = folders.Find(x => Get(x, "parent") == parent && string.Equals(Get(x, "name"), part, StringComparison.OrdinalIgnoreCase));
                if (f == null)
                {
                    f = NewRecord();
                    f["id"] = NextId(folders, "id").ToString();
                    f["parent"] = parent;
                    f["name"] = part;
                    f["mask"] = (parent == "0" ? mask : 0).ToString();
                    folders.Add(f);
                }
                current = Get(f, "id");
            }
            Save("smsfolders", folders);
            return current;
        }

        /// <summary>A message arrives: it goes to the Inbox unread and the PC hears SmsCreated.</summary>
        public static void ReceiveSms(string from, string body)
        {
            if (!IsConnected)
                return;
            Dictionary<string, string> m = NewRecord(), folder;
            lock (sync)
            {
                m["folder"] = FolderId(MaskInbox, "");
                m["flags"] = "0";
                m["time"] = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                m["from"] = from;
                m["fromname"] = ContactName(from);
                m["body"] = body;
                AddMessage(m);
                folder = Load("smsfolders").Find(f => Get(f, "id") == m["folder"]);
            }
            if (!agentRunning)
                return;
            Wire w = new Wire();
            w.Write(m);
            w.Write(folder);
            Post(MsgSmsCreated, w.ToArray());
        }

        /// <summary>The name of the contact that has this number, as the phone shows the sender.</summary>
        static string ContactName(string number)
        {
            string digits = Digits(number);
            foreach (Dictionary<string, string> c in Load("contacts"))
                foreach (KeyValuePair<string, string> field in c)
                    if (field.Key.EndsWith("Number") && digits.Length > 0 && Digits(field.Value).EndsWith(digits.Length > 11 ? digits.Substring(digits.Length - 11) : digits))
                        return Get(c, "FileAs");
            return "";
        }

        static string Digits(string s)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char c in s ?? "")
                if (c >= '0' && c <= '9')
                    sb.Append(c);
            return sb.ToString();
        }
        #endregion

        #region Calls and registration
        /// <summary>A call comes in: TAPI reports the call state, then its caller.</summary>
        public static void Call(string number)
        {
            if (!IsConnected)
                return;
            callHandle++;
            callNumber = number;
            callStart = DateTime.Now;
            callOutgoing = false;
            PostTapi(2, 0x100, number);
            PostTapi(1, 0x8000, number);
        }

        /// <summary>DIAL: the phone calls the number; TAPI reports the call state. Answers the call's handle.</summary>
        static int DialNumber(string number)
        {
            callHandle++;
            callNumber = number;
            callStart = DateTime.Now;
            callOutgoing = true;
            PostTapi(2, 0x100, number);
            return callHandle;
        }

        /// <summary>The call ends; it is kept in the call log.</summary>
        public static void HangUp()
        {
            if (callNumber == null || !IsConnected)
                return;
            lock (sync)
            {
                List<Dictionary<string, string>> log = Load("calllog");
                Dictionary<string, string> c = NewRecord();
                c["id"] = NextId(log, "id").ToString();
                c["number"] = callNumber;
                c["name"] = ContactName(callNumber);
                c["type"] = callOutgoing ? "outgoing" : "incoming";
                c["time"] = callStart.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                c["seconds"] = ((int)(DateTime.Now - callStart).TotalSeconds).ToString();
                log.Add(c);
                Save("calllog", log);
            }
            PostTapi(2, 0x4000, callNumber);
            callNumber = null;
        }

        static void PostTapi(int message, int param1, string caller)
        {
            if (!agentRunning)
                return;
            Wire w = new Wire();
            w.Write(callHandle);
            w.Write(message);
            w.Write(param1);
            w.Write(0);
            w.Write(0);
            w.Write(caller);
            w.Write(Get(DeviceRecord(), "Subscriber"));
            Post(MsgTapi, w.ToArray());
        }

        /// <summary>AutoRegister.exe on the phone reports its result.</summary>
        public static void RegisterResult(int resultId, string text)
        {
            if (!IsConnected || !agentRunning)
                return;
            Wire w = new Wire();
            w.Write(resultId);
            w.Write(text ?? "");
            Post(MsgRegister, w.ToArray());
        }
        #endregion

        #region Processes
        /// <summary>Brings a window to the front, closes it, or ends a process and its windows.</summary>
        static void ChangeProcesses(int function, int id, Wire w)
        {
            List<Dictionary<string, string>> windows = Load("windows");
            if (function == ProcessKill)
            {
                List<Dictionary<string, string>> processes = Load("processes");
                int removed = processes.RemoveAll(p => Get(p, "pid") == id.ToString());
                windows.RemoveAll(x => Get(x, "pid") == id.ToString());
                Save("processes", processes);
                Save("windows", windows);
                w.Write(removed > 0 ? 0 : 87);
                return;
            }
            int i = windows.FindIndex(x => Get(x, "hwnd") == id.ToString());
            if (i < 0)
            {
                w.Write(1400);
                return;
            }
            Dictionary<string, string> window = windows[i];
            windows.RemoveAt(i);
            if (function == WindowShow)
                windows.Insert(0, window);
            Save("windows", windows);
            w.Write(0);
        }
        #endregion

        #region Installer
        /// <summary>
        /// INSTALLAPP: the cab copied to the phone is handed to the installer, which asks the PC
        /// (remove the old version?, where to install?) unless the PC chose automatic install.
        /// </summary>
        static void StartInstall(WireReader r, Wire w)
        {
            Dictionary<string, string> app = NewRecord();
            app["cab"] = r.String();
            r.String();
            bool auto = r.Bool();
            app["AppID"] = r.Int32().ToString();
            app["Name"] = r.String();
            app["Identifier"] = r.String();
            app["AppName"] = r.String();
            app["Version"] = r.String();
            app["Param"] = r.String();
            app["UpdateTime"] = r.Int32().ToString();
            if (app["AppName"].Length == 0)
                app["AppName"] = app["Name"];
            FileEntry cab = GetEntry(app["cab"]);
            if (cab == null || cab.IsDirectory)
            {
                w.Write(0);
                return;
            }
            w.Write(1);
            install = app;
            installChoice = 1;
            app["auto"] = auto ? "1" : "0";
            app["size"] = ((cab.Size + 1023) / 1024).ToString();
            if (Load("apps").Exists(a => Get(a, "Identifier").Length > 0 && Get(a, "Identifier") == app["Identifier"]))
            {
                Wire d = new Wire();
                d.Write(7);
                d.Write(app["AppName"] + " is already installed. Remove the previous version first?");
                d.Write("Yes");
                d.Write("No");
                PostLater(MsgInstallDelete, d);
            }
            else
            {
                AskOrInstall();
            }
        }

        static void AskOrInstall()
        {
            if (install["auto"] == "1")
            {
                FinishInstall();
                return;
            }
            Dictionary<string, string> device = DeviceRecord();
            bool card = Get(device, "Card").Length > 0 && Directory.Exists(Local("\\" + Get(device, "Card")));
            Wire s = new Wire();
            foreach (int n in new int[] { 8, 1, 0, 1 | (installChoice == 1 ? 2 : 0), card ? 1 | (installChoice == 2 ? 2 : 0) : 0, 0, 0, 0, 1 })
                s.Write(n);
            s.Write("Install \"" + install["AppName"] + "\" to:");
            s.Write("");
            s.Write("Device");
            s.Write(card ? Get(device, "Card") : "");
            s.Write("");
            s.Write("");
            s.Write("");
            s.Write("Space needed: " + install["size"] + " KB");
            s.Write("Space available: " + GetFreeSpace(installChoice == 2 ? "\\" + Get(device, "Card") : "\\") / 1024 + " KB");
            PostLater(MsgInstallSelect, s);
        }

        /// <summary>Installs: the app is listed in apps.txt and the cab is removed, as wceload does.</summary>
        static void FinishInstall()
        {
            // Unlike wceload, which unpacks the cab's files into the install folder on the phone,
            // this stub only adds the app's record to apps.txt and deletes the cab, so no folder
            // or files appear under InstallDir in files\.
            string card = Get(DeviceRecord(), "Card");
            Dictionary<string, string> app = NewRecord();
            foreach (string key in new string[] { "AppID", "Name", "Identifier", "AppName", "Version", "Param", "UpdateTime" })
                app[key] = install[key];
            app["InstallTime"] = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
            app["InstallDir"] = (installChoice == 2 && card.Length > 0 ? "\\" + card : "") + "\\Program Files\\" + install["AppName"];
            app["Uninstall"] = install["AppName"];
            List<Dictionary<string, string>> apps = Load("apps");
            app["id"] = NextId(apps, "id").ToString();
            apps.Add(app);
            Save("apps", apps);
            DeleteFile(install["cab"]);
            Wire p = new Wire();
            foreach (int n in new int[] { 9, 0, 0, 0, 0, 100, 100 })
                p.Write(n);
            p.Write("\"" + install["AppName"] + "\" was installed successfully.");
            p.Write("");
            p.Write("");
            PostLater(MsgInstallProgress, p);
        }

        /// <summary>CHECKINSTALL: the PC's answer to the installer window (type 1 a button, 4 a choice).</summary>
        static void AnswerInstall(WireReader r)
        {
            int type = r.Int32();
            r.Int32();
            int control = r.Int32();
            if (install == null)
                return;
            if (type == 4)
            {
                installChoice = control - IdRadio1 + 1;
                return;
            }
            switch (control)
            {
                case IdYes:
                    List<Dictionary<string, string>> apps = Load("apps");
                    apps.RemoveAll(a => Get(a, "Identifier") == install["Identifier"]);
                    Save("apps", apps);
                    AskOrInstall();
                    break;
                case IdInstall:
                    FinishInstall();
                    break;
                case IdNo:
                case IdInstallCancel:
                case IdOk:
                    Wire c = new Wire();
                    c.Write(control == IdOk);
                    install = null;
                    PostLater(MsgInstallClose, c);
                    break;
            }
        }

        /// <summary>
        /// UNINSTALLAPP, as unload.exe does: the program listed under the name leaves apps.txt and
        /// its install folder goes. Answers 1, or 0 when no program has that name.
        /// </summary>
        static void RemoveApp(string name, Wire w)
        {
            List<Dictionary<string, string>> apps = Load("apps");
            Dictionary<string, string> app = apps.Find(a => string.Equals(Get(a, "Uninstall"), name, StringComparison.OrdinalIgnoreCase)
                || string.Equals(Get(a, "AppName"), name, StringComparison.OrdinalIgnoreCase));
            if (string.IsNullOrEmpty(name) || app == null)
            {
                w.Write(0);
                return;
            }
            apps.Remove(app);
            Save("apps", apps);
            string dir = Local(Get(app, "InstallDir"));
            if (Get(app, "InstallDir").Trim('\\').Length > 0 && Directory.Exists(dir))
                Directory.Delete(dir, true);
            w.Write(1);
        }

        /// <summary>The installer's windows reach the PC after the command's answer.</summary>
        static void PostLater(int type, Wire w)
        {
            byte[] data = w.ToArray();
            ThreadPool.QueueUserWorkItem(delegate { Thread.Sleep(100); if (agentRunning) Post(type, data); });
        }
        #endregion

        #region File notifications
        static Dictionary<string, FileEntry> Snapshot()
        {
            Dictionary<string, FileEntry> map = new Dictionary<string, FileEntry>(StringComparer.OrdinalIgnoreCase);
            Walk("\\", map);
            return map;
        }

        static void Walk(string devicePath, Dictionary<string, FileEntry> map)
        {
            foreach (FileEntry e in FindFiles(devicePath) ?? new FileEntry[0])
            {
                string path = devicePath + e.Name + (e.IsDirectory ? "\\" : "");
                map[path] = e;
                if (e.IsDirectory)
                    Walk(path, map);
            }
        }

        /// <summary>Compares the file system with the last look and reports the differences.</summary>
        static void ReportFileChanges()
        {
            if (!notifyOn || snapshot == null)
                return;
            Dictionary<string, FileEntry> now = Snapshot(), before = snapshot;
            snapshot = now;
            foreach (KeyValuePair<string, FileEntry> old in before)
                if (!now.ContainsKey(old.Key))
                    PostChange(old.Value.IsDirectory ? 0x10 : 0x4, old.Key, null);
            foreach (KeyValuePair<string, FileEntry> e in now)
            {
                FileEntry old;
                if (!before.TryGetValue(e.Key, out old))
                    PostChange(e.Value.IsDirectory ? 0x8 : 0x2, e.Key, e.Value);
                else if (!e.Value.IsDirectory && (old.Size != e.Value.Size || old.LastWriteTime != e.Value.LastWriteTime))
                    PostChange(0x2000, e.Key, e.Value);
            }
        }

        static void PostChange(int eventId, string path, FileEntry e)
        {
            Wire w = new Wire();
            w.Write(eventId);
            w.Write(path);
            w.Write(e != null);
            if (e != null)
            {
                w.Write(e.Name);
                w.Write(e.IsDirectory);
                w.Write(e.Attributes);
                w.Write(e.Size);
                w.Write(e.CreationTime);
                w.Write(e.LastAccessTime);
                w.Write(e.LastWriteTime);
            }
            Post(MsgFileChange, w.ToArray());
        }
        #endregion

        #region Record files
        static Dictionary<string, string> NewRecord()
        {
            return new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        }

        static string Get(Dictionary<string, string> record, string key)
        {
            string value;
            return record != null && record.TryGetValue(key, out value) ? value : "";
        }

        static int ToInt(string s)
        {
            int n;
            return int.TryParse((s ?? "").Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out n) ? n : 0;
        }

        static int ToInt(byte[] id)
        {
            return id != null && id.Length >= 4 ? BitConverter.ToInt32(id, 0) : 0;
        }

        static int NextId(List<Dictionary<string, string>> list, string key)
        {
            int max = 0;
            foreach (Dictionary<string, string> r in list)
                max = Math.Max(max, ToInt(Get(r, key)));
            return max + 1;
        }

        static List<Dictionary<string, string>> Load(string store)
        {
            return ReadRecords(Path.Combine(Root, store + ".txt"));
        }

        static List<Dictionary<string, string>> ReadRecords(string file)
        {
            List<Dictionary<string, string>> list = new List<Dictionary<string, string>>();
            if (!File.Exists(file))
                return list;
            Dictionary<string, string> rec = null;
            string last = null;
            foreach (string raw in File.ReadAllLines(file, Encoding.UTF8))
            {
                string line = raw.TrimEnd('\r');
                if (line.Trim().Length == 0)
                {
                    rec = null;
                }
                else if (line[0] == ' ' && rec != null && last != null)
                {
                    rec[last] += "\n" + line.Substring(1);
                }
                else if (line[0] != '#' && line.IndexOf('=') > 0)
                {
                    if (rec == null)
                    {
                        rec = NewRecord();
                        list.Add(rec);
                    }
                    last = line.Substring(0, line.IndexOf('='));
                    rec[last] = line.Substring(last.Length + 1);
                }
            }
            return list;
        }

        static void Save(string store, List<Dictionary<string, string>> list)
        {
            StringBuilder sb = new StringBuilder();
            foreach (Dictionary<string, string> rec in list)
            {
                foreach (KeyValuePair<string, string> field in rec)
                    sb.Append(field.Key).Append('=').Append((field.Value ?? "").Replace("\r\n", "\n").Replace("\n", "\n ")).Append('\n');
                sb.Append('\n');
            }
            File.WriteAllText(Path.Combine(Root, store + ".txt"), sb.ToString(), new UTF8Encoding(false));
        }
        #endregion

        #region Wire
        class Wire
        {
            readonly MemoryStream stream = new MemoryStream();

            public void Write(int n) { stream.Write(BitConverter.GetBytes(n), 0, 4); }
            public void Write(long n) { stream.Write(BitConverter.GetBytes(n), 0, 8); }
            public void Write(bool b) { Write(b ? 1 : 0); }
            public void Write(DateTime t) { Write(t.Ticks); }
            public void Write(string s) { Write(Encoding.Unicode.GetBytes(s ?? "")); }
            public void Write(byte[] b) { Write(b.Length); stream.Write(b, 0, b.Length); }

            public void Write(Dictionary<string, string> record)
            {
                Write(record.Count);
                foreach (KeyValuePair<string, string> field in record)
                {
                    Write(field.Key);
                    Write(field.Value);
                }
            }

            public byte[] ToArray() { return stream.ToArray(); }
        }

        class WireReader
        {
            readonly byte[] data;
            int pos;

            public WireReader(byte[] data) { this.data = data; }
            public bool End { get { return pos >= data.Length; } }
            public int Int32() { pos += 4; return BitConverter.ToInt32(data, pos - 4); }
            public long Int64() { pos += 8; return BitConverter.ToInt64(data, pos - 8); }
            public bool Bool() { return Int32() != 0; }
            public DateTime Date() { return new DateTime(Int64()); }
            public string String() { return Encoding.Unicode.GetString(Bytes()); }

            public byte[] Bytes()
            {
                int n = Int32();
                byte[] b = new byte[n];
                Array.Copy(data, pos, b, 0, n);
                pos += n;
                return b;
            }

            public Dictionary<string, string> Record()
            {
                Dictionary<string, string> rec = NewRecord();
                int n = Int32();
                for (int i = 0; i < n; i++)
                    rec[String()] = String();
                return rec;
            }
        }
        #endregion
    }
}
