/*
 * Opens UILibrary's DialForm and CallLogForm on a fresh copy of the sample phone and checks the
 * number placed in the dial window, the connection event and the call log rows. Phone-side call
 * and hangup events are sent with PhoneEvent, and conditions are waited on with Pump, both from
 * TestHelpers. Dispose closes any dial, call-log or SMS window still open and pumps messages so
 * they finish closing before the phone copy is deleted.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using selmevio.brireRo;
using selmevio.ndWin32;
using SolvaVel.UILibrary.UIForm;
using WindowsMobile;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// The dial window (DialForm) and the call log (CallLogForm) of UILibrary on a fresh copy of the
    /// sample phone, as the main window and 008's SMS manager open them.
    /// </summary>
    public class UILibraryDialTests : IDisposable
    {
        /// <summary>
        /// Folder returned by SyncTests.NewPhone; Dispose deletes it recursively.
        /// </summary>
        private readonly string phone;

        public UILibraryDialTests()
        {
            phone = SyncTests.NewPhone();
        }

        public void Dispose()
        {
            // ToList snapshots OpenForms, because closing a form removes it from that collection
            // while it is being enumerated.
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Name == "DialForm" || f.Name == "CallLogForm" || f is SMSForm).ToList())
                f.Close();
            Application.DoEvents();
            Directory.Delete(phone, true);
        }

        [Fact]
        public void TheSmsManagerPutsANumberIntoTheDialWindow()
        {
            // 008's SMS manager loads the dial window from UILibrary.dll beside the program by name.
            SMSForm sms = new SMSForm();
            sms.Show();
            Application.DoEvents();
            Find<ListView>(sms, "lvwList").Items.Cast<ListViewItem>().First(i => i.Text == "Wang, Li").Selected = true;
            // OnLinkClicked is protected, so it is invoked through reflection with an empty-link
            // event, as a click on the link label would.
            typeof(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Find<LinkLabel>(sms, "llbTellTo"), new object[] { new LinkLabelLinkClickedEventArgs(null) });
            // Single also proves that exactly one dial window was opened.
            DialForm dial = Application.OpenForms.OfType<DialForm>().Single();
            Assert.Equal("13912345678", Find<TextBox>(dial, "txtNumber").Text);
            Assert.True(Find<TextBox>(dial, "txtNumber").Visible);
        }

        [Fact]
        public void TheCallButtonDialsThroughThePhoneAndTheCallIsLoggedAsDialled()
        {
            TapiArgs connected = null;
            // Keeps the TapiArgs of a LineCallState message whose dwParam1 is Connected; other
            // TAPI messages are ignored.
            SocketMessage.TapiDelegate onTapi = (sender, args) =>
            {
                if (args.Message == TapiMessage.LineCallState && (TapiCallState)args.dwParam1 == TapiCallState.Connected)
                    connected = args;
            };
            // SocketMessage.Instance is shared, so the handler is removed in the finally block to
            // keep it from reaching later tests.
            SocketMessage.Instance.TapiEvent += onTapi;
            try
            {
                DialForm dial = new DialForm();
                dial.Show();
                dial.TelNumber = "96106";
                Find<Button>(dial, "btnDial").PerformClick();
                // A non-zero ThisHandle shows that dialling opened a call.
                Assert.NotEqual(0, dial.dialupPanel.ThisHandle);
                Assert.True(Pump(() => connected != null, 10));
                // The connected event names the same handle as its hDevice.
                Assert.Equal(dial.dialupPanel.ThisHandle, connected.hDevice);
                Assert.Equal("96106", connected.CallerAddress);

                PhoneEvent("hangup", "event=hangup\n");
                // Hanging up resets ThisHandle to 0.
                Assert.True(Pump(() => dial.dialupPanel.ThisHandle == 0, 10));
                dial.SetPanel(DialForm.DialPanel.CallHistoryPanel);
                // Newest call first, so the dialled call is at index 0; SubItems[2] holds its
                // number.
                ListViewItem newest = Find<ListView>(dial, "lvwCallHistory").Items[0];
                Assert.Equal(Resource.GetInstance().GetString("CallLog.Type.outgoing"), newest.Text);
                Assert.Equal("96106", newest.SubItems[2].Text);
            }
            finally
            {
                SocketMessage.Instance.TapiEvent -= onTapi;
            }
        }

        [Fact]
        public void TheCallLogListsThePhonesCallsNewestFirst()
        {
            Resource res = Resource.GetInstance();
            CallLogForm form = new CallLogForm();
            form.Show();
            ListView list = Find<ListView>(form, "lvwCallLog");
            // The sample phone logs three calls.
            Assert.Equal(3, list.Items.Count);
            ListViewItem missed = list.Items[0];
            Assert.Equal(res.GetString("CallLog.Type.missed"), missed.Text);
            // Subitems 1 to 4 are the name, the number, the time as TimerFormat renders it, and
            // the duration; a missed call lasts zero.
            Assert.Equal(new[] { "Liu, Fang", "15800002222", PublicModule.TimerFormat(res, "2010-03-03 12:10:00"), "00:00:00" },
                missed.SubItems.Cast<ListViewItem.ListViewSubItem>().Skip(1).Select(s => s.Text));
            Assert.Equal("00:01:05", list.Items[2].SubItems[4].Text);

            // A call that ends while the window is open is listed.
            PhoneEvent("call", "event=call\nnumber=10086\n");
            PhoneEvent("hangup", "event=hangup\n");
            Assert.True(Pump(() => list.Items.Count == 4, 10));
            Assert.Equal("10086", list.Items[0].SubItems[2].Text);
        }
    }
}
