using System;
using Stubs.Phone;

namespace WindowsMobile
{
    /// <summary>The phone came on the ActiveSync connection.</summary>
    public delegate void ActiveHandler();

    /// <summary>The phone left the ActiveSync connection.</summary>
    public delegate void InactiveHandler();

    /// <summary>
    /// The phone on the ActiveSync connection. Its events come from ActiveSync's own thread, so
    /// forms marshal them onto the UI thread.
    /// </summary>
    public class Device
    {
        private static Device instance;
        private static readonly object sync = new object();
        private RAPI rapi = new RAPI();
        private Command command = new Command();
        private Agent agent = new Agent();

        public event ActiveHandler Connected;
        public event InactiveHandler Disconnect;

        private Device()
        {
            Phone.Connected += this.OnConnected;
            Phone.Disconnected += this.OnDisconnected;
            Phone.Start();
        }

        public static Device Instance
        {
            get
            {
                lock (sync)
                {
                    if (instance == null)
                        instance = new Device();
                    return instance;
                }
            }
        }

        public bool IsConnected
        {
            get
            {
                return Phone.IsConnected;
            }
        }

        public RAPI RAPI
        {
            get
            {
                return rapi;
            }
        }

        public Command Command
        {
            get
            {
                return command;
            }
        }

        public Agent Agent
        {
            get
            {
                return agent;
            }
        }

        private void OnConnected()
        {
            DeviceInformation.ClearAllInfo();
            ActiveHandler handler = Connected;
            if (handler != null)
                handler();
        }

        /// <summary>The agent went with the phone, and what was read from it is stale.</summary>
        private void OnDisconnected()
        {
            Agent.IsCorrect = false;
            DeviceInformation.ClearAllInfo();
            InactiveHandler handler = Disconnect;
            if (handler != null)
                handler();
        }
    }

    /// <summary>The RAPI calls that the forms make directly.</summary>
    public class RAPI
    {
        /// <summary>Starts a program on the phone with its command line.</summary>
        public bool CreateProcess(string path, string arguments)
        {
            return Phone.CreateProcess(path, arguments);
        }

        /// <summary>The phone path of a system folder; empty when the phone has none.</summary>
        public string GetDeviceSystemFolderPath(SystemFolders folder)
        {
            return Phone.GetSpecialFolderPath((int)folder) ?? string.Empty;
        }

        /// <summary>The target of a phone shortcut (.lnk), as written in it, quotes included.</summary>
        public string GetDeviceShortcutTarget(string shortcut)
        {
            return Phone.GetShortcutTarget(shortcut) ?? string.Empty;
        }

        public bool CreateDeviceShortcut(string shortcut, string target)
        {
            return Phone.CreateShortcut(shortcut, target);
        }
    }

    /// <summary>The phone's special folders, by their CSIDL numbers.</summary>
    public enum SystemFolders
    {
        Personal = 5,
        Favorites = 6
    }

    /// <summary>Sends commands to the agent that runs on the phone.</summary>
    public class Command
    {
        /// <summary>
        /// Sends one command with its data (built with ByteWriter) and returns the answer; null when
        /// the phone or its agent is not there.
        /// </summary>
        public byte[] Invoke(Function function, byte[] data)
        {
            return Phone.Invoke((int)function, data);
        }
    }

    /// <summary>The suite's agent on the phone, which the PC talks to through SocketMessage.</summary>
    public class Agent
    {
        private static volatile bool isCorrect;

        /// <summary>True once the agent answered Check, until the phone goes.</summary>
        public static bool IsCorrect
        {
            get
            {
                return isCorrect;
            }
            internal set
            {
                isCorrect = value;
            }
        }

        /// <summary>Starts the agent on the connected phone; it then reports through AgentConnect.</summary>
        public bool Check()
        {
            IsCorrect = Phone.IsConnected && Phone.StartAgent();
            if (IsCorrect)
                FileNotify.Resume();
            return IsCorrect;
        }
    }

    /// <summary>The phone that the agent reported on connecting.</summary>
    public class DeviceArgs : EventArgs
    {
        private string serial = string.Empty;
        private string model = string.Empty;

        public DeviceArgs(string serial, string model)
        {
            this.serial = serial;
            this.model = model;
        }

        public string Serial
        {
            get
            {
                return serial;
            }
        }

        public string Model
        {
            get
            {
                return model;
            }
        }
    }

    /// <summary>The agent's commands.</summary>
    public enum Function
    {
        /// <summary>Starts the agent.</summary>
        Socket_RunAgent = 1,
        /// <summary>Installs a cab copied to the phone; the installer's windows follow as messages.</summary>
        INSTALLAPP = 2,
        /// <summary>Answers a window of the phone's installer.</summary>
        CHECKINSTALL = 3,
        /// <summary>Uninstalls a program by the name it is listed under.</summary>
        UNINSTALLAPP = 7,
        /// <summary>The records of a store (contacts, tasks, apps ...), optionally where a field has a value.</summary>
        LIST = 4,
        /// <summary>Adds records to a store; answers their new ids.</summary>
        ADD = 5,
        /// <summary>Replaces the record with the same id.</summary>
        UPDATE = 6,
        SMS_SETFLAGS = 10,
        SMS_DELETE = 11,
        SMS_MOVE = 12,
        SMS_SEND = 13,
        /// <summary>Writes the messages that SMS.Create_Folder and Create_Add put in a buffer.</summary>
        SMS_CREATE = 14,
        WINDOW_SHOW = 20,
        WINDOW_CLOSE = 21,
        PROCESS_KILL = 22,
        POWER_OFF = 30,
        POWER_REBOOT = 31,
        /// <summary>Turns the reports of file changes on the phone on or off.</summary>
        FILE_NOTIFY = 40,
        /// <summary>A picture of the phone's screen (as bytes of an image file).</summary>
        SCREEN_CAPTURE = 50,
        /// <summary>Dials the number (text); answers the call's TAPI handle (Int32).</summary>
        DIAL = 60
    }
}
