using System.Collections.Generic;

namespace WindowsMobile
{
    /// <summary>The programs running on the phone and their windows.</summary>
    public static class Process
    {
        public static List<ProcessItem> ProcessList
        {
            get
            {
                List<ProcessItem> list = new List<ProcessItem>();
                foreach (Dictionary<string, string> record in AgentStore.List("processes", null, null))
                {
                    ProcessItem item = new ProcessItem();
                    item.PID = AgentStore.GetInt(record, "pid", 0);
                    item.Name = AgentStore.Get(record, "name");
                    item.Path = AgentStore.Get(record, "path");
                    list.Add(item);
                }
                return list;
            }
        }

        /// <summary>The top windows, the front one first; Path is the program that owns each.</summary>
        public static List<WindowItem> WindowsList
        {
            get
            {
                Dictionary<string, string> paths = new Dictionary<string, string>();
                foreach (Dictionary<string, string> record in AgentStore.List("processes", null, null))
                    paths[AgentStore.Get(record, "pid")] = AgentStore.Get(record, "path");
                List<WindowItem> list = new List<WindowItem>();
                foreach (Dictionary<string, string> record in AgentStore.List("windows", null, null))
                {
                    WindowItem item = new WindowItem();
                    item.HWND = AgentStore.GetInt(record, "hwnd", 0);
                    item.Name = AgentStore.Get(record, "title");
                    string path;
                    item.Path = paths.TryGetValue(AgentStore.Get(record, "pid"), out path) ? path : string.Empty;
                    list.Add(item);
                }
                return list;
            }
        }

        /// <summary>Brings the window to the front.</summary>
        public static int ShowWindows(int hwnd)
        {
            return Call(Function.WINDOW_SHOW, hwnd);
        }

        /// <summary>Closes the window; 0, or the phone's error code.</summary>
        public static int CloseWindows(int hwnd)
        {
            return Call(Function.WINDOW_CLOSE, hwnd);
        }

        /// <summary>Ends the program; 0, or the phone's error code.</summary>
        public static int CloseProcess(int pid)
        {
            return Call(Function.PROCESS_KILL, pid);
        }

        /// <summary>The phone's error code; ERROR_NOT_CONNECTED (2250) without the phone.</summary>
        private static int Call(Function function, int id)
        {
            ByteWriter w = new ByteWriter();
            w.Write(id);
            byte[] answer = Device.Instance.Command.Invoke(function, w.Buffer);
            if (answer == null || answer.Length < 4)
                return 2250;
            return new ByteReader(ref answer).ReadInt32();
        }
    }

    public class ProcessItem
    {
        private string name = string.Empty;
        private string path = string.Empty;

        public int PID { get; set; }

        public string Name
        {
            get { return name; }
            set { name = value ?? string.Empty; }
        }

        public string Path
        {
            get { return path; }
            set { path = value ?? string.Empty; }
        }
    }

    public class WindowItem
    {
        private string name = string.Empty;
        private string path = string.Empty;

        public int HWND { get; set; }

        /// <summary>The window's title.</summary>
        public string Name
        {
            get { return name; }
            set { name = value ?? string.Empty; }
        }

        public string Path
        {
            get { return path; }
            set { path = value ?? string.Empty; }
        }
    }

    /// <summary>Turns the phone off or restarts it; the phone then leaves the connection.</summary>
    public class PowerDevice
    {
        public void PowerOFF()
        {
            Device.Instance.Command.Invoke(Function.POWER_OFF, null);
        }

        public void Reboot()
        {
            Device.Instance.Command.Invoke(Function.POWER_REBOOT, null);
        }
    }
}
