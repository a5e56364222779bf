/*
 * Declares delegates for device connect notifications and contact-loading progress reports.
 */
namespace ContactSyncGuide
{
    public delegate void iPhoneConnectEventHandler(object sender, NotificationMessage args);

    public delegate void LoadContactProgressCallback(int current, int total,string text);
}
