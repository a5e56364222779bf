/*
 * A WebClient subclass that cancels its pending asynchronous operation whenever the system reports
 * a change in network availability. The constructor wires up that handler, and the completion
 * override just forwards to the base class.
 */
using System.ComponentModel;
using System.Net;
using System.Windows.Forms;
using System.Net.NetworkInformation;

namespace selmevio.iPhone.PcSuite.Classes
{
    class AdvertDownload : WebClient
    {
        public AdvertDownload()
       {
            // The handler sits on a static event, so it fires on every connectivity change for as
            // long as the subscription stays.
            System.Net.NetworkInformation.NetworkChange.NetworkAvailabilityChanged += new NetworkAvailabilityChangedEventHandler(NetworkChange_NetworkAvailabilityChanged); 
       }

        private void NetworkChange_NetworkAvailabilityChanged(object sender, NetworkAvailabilityEventArgs e)
        {
            // The handler runs whether the network came up or went down, because e.IsAvailable is
            // never checked.
            CancelAsync();
        }

        private bool GetIsNetworkAvailable()
        {
            return System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable();
       }

        protected override void OnDownloadFileCompleted(AsyncCompletedEventArgs e)
        {
            base.OnDownloadFileCompleted(e);
        }

    }
}
