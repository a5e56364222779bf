namespace ContactSyncGuide
{
    using System;


    /// <summary>
    /// Raised with ConnectEventArgs when a device connection changes state.
    /// </summary>
    internal delegate void ConnectEventHandler(object sender, ConnectEventArgs args);

    /// <summary>
    /// What a Connect event reports: the device came (Connected) or went (Disconnected).
    /// </summary>
    public class ConnectEventArgs : EventArgs
    {
        public ConnectEventArgs(ConnectNotificationMessage message)
        {
            this.Message = message;
        }

        public ConnectNotificationMessage Message { get; private set; }
    }
}
