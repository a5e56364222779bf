using System;
using System.Collections.Generic;
using Stubs.Phone;

namespace WindowsMobile
{
    /// <summary>
    /// What the agent on the phone reports, one event per kind of packet. The events come on the
    /// socket's thread, so forms marshal them onto the UI thread.
    /// </summary>
    public class SocketMessage
    {
        private const int AgentConnectMessage = 1, SmsCreatedMessage = 2, TapiMessageType = 3, FileChangeMessage = 4,
            InstallProgressMessage = 5, InstallSelectMessage = 6, InstallDeleteMessage = 7, InstallCloseMessage = 8,
            RegisterMessage = 9;
        private static readonly SocketMessage instance = new SocketMessage();

        public delegate void AgentConnectDelegate(object sender, DeviceArgs e);
        public delegate void TapiDelegate(object sender, TapiArgs args);
        public delegate void RegisterDelegate(object sender, RegisterInfo args);
        public delegate void FileChangeDelegate(object sender, FileChangeInfo args);
        public delegate void InstallProgressDelegate(object sender, InstallProgressInfo e);
        public delegate void InstallSelectDelegate(object sender, InstallSelectInfo e);
        public delegate void InstallDeleteDelegate(object sender, InstallDeleteInfo e);
        public delegate void InstallCloseDelegate(object sender, bool e);

        /// <summary>The agent started and told who the phone is.</summary>
        public event AgentConnectDelegate AgentConnect;
        /// <summary>A message arrived; the sender is its SMSItem.</summary>
        public event EventHandler SmsCreated;
        public event TapiDelegate TapiEvent;
        /// <summary>AutoRegister.exe's result.</summary>
        public event RegisterDelegate RegistereEvent;
        public event FileChangeDelegate FileChangeEvent;
        public event InstallProgressDelegate DisplayInstallProgress;
        public event InstallSelectDelegate DisplayInstallSelect;
        public event InstallDeleteDelegate DisplayInstallDelete;
        /// <summary>The installer closed; true when it finished.</summary>
        public event InstallCloseDelegate DisplayInstallClose;

        private SocketMessage()
        {
        }

        public static SocketMessage Instance
        {
            get { return instance; }
        }

        /// <summary>Reads one packet and raises its event.</summary>
        internal void Receive(int type, byte[] data)
        {
            ByteReader r = new ByteReader(ref data);
            switch (type)
            {
                case AgentConnectMessage:
                    string serial = r.ReadString();
                    DeviceArgs device = new DeviceArgs(serial, r.ReadString());
                    if (AgentConnect != null)
                        AgentConnect(this, device);
                    break;
                case SmsCreatedMessage:
                    Dictionary<string, string> message = AgentStore.Read(r);
                    Dictionary<string, string> folderRecord = AgentStore.Read(r);
                    SMSFolderItem folder = new SMSFolderItem();
                    folder.ID = AgentStore.Id(AgentStore.Get(folderRecord, "id"));
                    folder.Name = AgentStore.Get(folderRecord, "name");
                    folder.Mask = (SMSFolderMask)AgentStore.GetInt(folderRecord, "mask", 0);
                    folder.Path = "\\" + folder.Name + "\\";
                    SMSItem item = SMSItem.FromRecord(message, folder);
                    if (SmsCreated != null)
                        SmsCreated(item, EventArgs.Empty);
                    break;
                case TapiMessageType:
                    TapiArgs tapi = new TapiArgs();
                    tapi.hDevice = r.ReadInt32();
                    tapi.Message = (TapiMessage)r.ReadInt32();
                    tapi.dwParam1 = r.ReadInt32();
                    tapi.dwParam2 = r.ReadInt32();
                    tapi.dwParam3 = r.ReadInt32();
                    tapi.CallerAddress = r.ReadString();
                    tapi.CalledAddress = r.ReadString();
                    if (TapiEvent != null)
                        TapiEvent(this, tapi);
                    break;
                case FileChangeMessage:
                    FileChangeInfo change = new FileChangeInfo();
                    change.EventID = (FileEventID)r.ReadInt32();
                    change.OldFileName = r.ReadString();
                    if (r.ReadBoolean())
                    {
                        FileEntry entry = new FileEntry();
                        entry.Name = r.ReadString();
                        entry.IsDirectory = r.ReadBoolean();
                        entry.Attributes = r.ReadInt32();
                        entry.Size = r.ReadInt64();
                        entry.CreationTime = r.ReadDateTime();
                        entry.LastAccessTime = r.ReadDateTime();
                        entry.LastWriteTime = r.ReadDateTime();
                        change.OldItem = FileItem.FromEntry(DirectoryDevice.Parent(change.OldFileName), entry);
                    }
                    if (FileChangeEvent != null)
                        FileChangeEvent(this, change);
                    break;
                case InstallProgressMessage:
                    InstallProgressInfo progress = new InstallProgressInfo();
                    progress.hWnd = r.ReadInt32();
                    progress.iTypeMessage2 = r.ReadInt32();
                    progress.iTypeMessage3 = r.ReadInt32();
                    progress.iTypeProgress = r.ReadInt32();
                    progress.iMin = r.ReadInt32();
                    progress.iMax = r.ReadInt32();
                    progress.iValue = r.ReadInt32();
                    progress.strMessage = r.ReadString();
                    progress.strMessage2 = r.ReadString();
                    progress.strMessage3 = r.ReadString();
                    if (DisplayInstallProgress != null)
                        DisplayInstallProgress(this, progress);
                    break;
                case InstallSelectMessage:
                    InstallSelectInfo select = new InstallSelectInfo();
                    select.hWnd = r.ReadInt32();
                    select.iTypeMessage = r.ReadInt32();
                    select.iTypeMessage2 = r.ReadInt32();
                    select.iTypeRadio1 = r.ReadInt32();
                    select.iTypeRadio2 = r.ReadInt32();
                    select.iTypeRadio3 = r.ReadInt32();
                    select.iTypeRadio4 = r.ReadInt32();
                    select.iTypeRadio5 = r.ReadInt32();
                    select.iTypeNeedSize = r.ReadInt32();
                    select.strMessage = r.ReadString();
                    select.strMessage2 = r.ReadString();
                    select.strRadio1 = r.ReadString();
                    select.strRadio2 = r.ReadString();
                    select.strRadio3 = r.ReadString();
                    select.strRadio4 = r.ReadString();
                    select.strRadio5 = r.ReadString();
                    select.strNeedSize = r.ReadString();
                    select.strAvaiSize = r.ReadString();
                    if (DisplayInstallSelect != null)
                        DisplayInstallSelect(this, select);
                    break;
                case InstallDeleteMessage:
                    InstallDeleteInfo delete = new InstallDeleteInfo();
                    delete.hWnd = r.ReadInt32();
                    delete.strMessage = r.ReadString();
                    delete.strOK = r.ReadString();
                    delete.strCancel = r.ReadString();
                    if (DisplayInstallDelete != null)
                        DisplayInstallDelete(this, delete);
                    break;
                case InstallCloseMessage:
                    bool finished = r.ReadBoolean();
                    if (DisplayInstallClose != null)
                        DisplayInstallClose(this, finished);
                    break;
                case RegisterMessage:
                    RegisterInfo register = new RegisterInfo();
                    register.ResultID = r.ReadInt32();
                    register.ResultStr = r.ReadString();
                    if (RegistereEvent != null)
                        RegistereEvent(this, register);
                    break;
            }
        }
    }

    /// <summary>The PC's end of the agent's socket: it hands each packet to SocketMessage.</summary>
    public class SocketAgent
    {
        private static readonly SocketAgent instance = new SocketAgent();
        private bool listening;

        private SocketAgent()
        {
        }

        public static SocketAgent Instance
        {
            get { return instance; }
        }

        /// <summary>Starts taking the agent's packets; later calls do nothing.</summary>
        public void StartListen()
        {
            lock (this)
            {
                if (listening)
                    return;
                listening = true;
                Phone.Message += SocketMessage.Instance.Receive;
            }
        }
    }

    /// <summary>
    /// A TAPI call state (LINE_CALLSTATE dwParam1). Only these two are looked at: a call is on
    /// from Connected until Disconnected.
    /// </summary>
    public enum TapiCallState
    {
        Connected = 0x100,
        Disconnected = 0x4000
    }

    /// <summary>The call information that changed (LINE_CALLINFO dwParam1): primary is the caller's number.</summary>
    public enum TapiCallInfo
    {
        primary = 0x8000
    }

    /// <summary>The installer's progress window; an iType* value has bit 1 when its part is shown.</summary>
    public class InstallProgressInfo
    {
        public int hWnd, iTypeMessage2, iTypeMessage3, iTypeProgress, iMin, iMax, iValue;
        public string strMessage, strMessage2, strMessage3;
    }

    /// <summary>The installer's choice window (where to install); bit 2 of iTypeRadio* marks the checked option.</summary>
    public class InstallSelectInfo
    {
        public int hWnd, iTypeMessage, iTypeMessage2, iTypeRadio1, iTypeRadio2, iTypeRadio3, iTypeRadio4, iTypeRadio5, iTypeNeedSize;
        public string strMessage, strMessage2, strRadio1, strRadio2, strRadio3, strRadio4, strRadio5, strNeedSize, strAvaiSize;
    }

    /// <summary>The installer's question whether to remove the installed version.</summary>
    public class InstallDeleteInfo
    {
        public int hWnd;
        public string strMessage, strOK, strCancel;
    }
}
