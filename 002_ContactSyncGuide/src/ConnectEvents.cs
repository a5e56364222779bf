namespace ContactSyncGuide
{
    /// <summary>
    /// Raised with ConnectEventArgs when a device connection changes state.
    /// </summary>
    internal delegate void ConnectEventHandler(object sender, ConnectEventArgs args);
}
