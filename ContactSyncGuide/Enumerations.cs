namespace ContactSyncGuide
{
    public enum ConnectNotificationMessage
    {
        /// <summary>
        /// The device connected.
        /// </summary>
        Connected = 1,

        /// <summary>
        /// The device was disconnected.
        /// </summary>
        Disconnected,

        /// <summary>
        /// An undefined message. This value should be ignored.
        /// </summary>
        Unknown
    }

    /// <summary>
    /// The message of a MobileDevice notification (AMDeviceNotificationCallbackInfo.msg).
    /// </summary>
    public enum NotificationMessage
    {
        Connected = 1,
        Disconnected,
        Unknown
    }

    public enum ConnectMode
    {
        /// <summary>
        /// Negative so an undetermined mode never matches USB (0) or WiFi (1).
        /// </summary>
        UnKnown = -1,
        USB,
        WiFi
    }


    /// <summary>
    /// Numeric values are fixed codes, not a sequence; new members need explicit numbers.
    /// </summary>
    public enum PropertyTypes : int
    {
        Unknow = -1,
        PhoneNumber = 3,
        Email = 4,
        Address = 5,
        Date = 12,
        RingTone = 16, //铃声
        HomePage = 22,

    }

    /// <summary>
    /// Ordered by size, larger value meaning a larger image, with THUMBNAIL as the default zero.
    /// </summary>
    public enum PhotoFormats : int
    {
        ORIGINAL = 2,
        MEDIUM = 1,
        THUMBNAIL = 0
    }

    /// <summary>
    /// Labels are compared as exact strings, including the surrounding markers.
    /// </summary>
    public struct SystemLabelTypes
    {
        public const string Mobile = "_$!<Mobile>!$_";
        public const string Home = "_$!<Home>!$_";
        public const string Work = "_$!<Work>!$_";
        public const string Main = "_$!<Main>!$_";
        public const string HomeFax = "_$!<HomeFAX>!$_";
        public const string WorkFax = "_$!<WorkFAX>!$_";
        public const string Pager = "_$!<Pager>!$_";
        public const string HomePage = "_$!<HomePage>!$_";
        public const string Other = "_$!<Other>!$_";
        public const string Anniversary = "_$!<Anniversary>!$_";
    }
}
