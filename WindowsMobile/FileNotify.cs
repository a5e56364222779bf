namespace WindowsMobile
{
    /// <summary>
    /// Asks the phone to report its file changes (SocketMessage.FileChangeEvent) while at least
    /// one view wants them: each AddNotify is matched by a ReduceNotify.
    /// </summary>
    public static class FileNotify
    {
        private static readonly object sync = new object();
        private static int count;

        public static void AddNotify()
        {
            lock (sync)
            {
                if (++count == 1)
                    Send(true);
            }
        }

        public static void ReduceNotify()
        {
            lock (sync)
            {
                if (count > 0 && --count == 0)
                    Send(false);
            }
        }

        /// <summary>A restarted agent reports nothing until asked again.</summary>
        internal static void Resume()
        {
            lock (sync)
            {
                if (count > 0)
                    Send(true);
            }
        }

        private static void Send(bool on)
        {
            ByteWriter w = new ByteWriter();
            w.Write(on);
            Device.Instance.Command.Invoke(Function.FILE_NOTIFY, w.Buffer);
        }
    }

    /// <summary>The shell's change events (SHCNE_*) as the phone reports them.</summary>
    public enum FileEventID
    {
        SHCNE_RENAMEITEM = 0x1,
        SHCNE_CREATE = 0x2,
        SHCNE_DELETE = 0x4,
        SHCNE_MKDIR = 0x8,
        SHCNE_RMDIR = 0x10,
        SHCNE_UPDATEITEM = 0x2000,
        SHCNE_RENAMEFOLDER = 0x20000
    }

    /// <summary>
    /// One file change: OldFileName is the path concerned (the old one for a rename); OldItem is
    /// the item as it now is (created, updated or renamed), null for a deletion.
    /// </summary>
    public class FileChangeInfo
    {
        private string oldFileName = string.Empty;

        public FileEventID EventID { get; set; }

        public FileItem OldItem { get; set; }

        public string OldFileName
        {
            get { return oldFileName; }
            set { oldFileName = value ?? string.Empty; }
        }
    }
}
