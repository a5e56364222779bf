using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using selmevio.brireRo;
using selmevio.ndWin32;
using SolvaVel.UILibrary.UIForm;
using WindowsComputer;
using WindowsMobile;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// The dial window (DialForm) and the call log (CallLogForm) of UILibrary on a fresh copy of the
    /// sample phone, as the main window and 008's SMS manager open them.
    /// </summary>
    public class UILibraryDialTests : IDisposable
    {
        private readonly string phone;
        private Form host;
        private bool isCall;

        public UILibraryDialTests()
        {
            phone = SyncTests.NewPhone();
        }

        public void Dispose()
        {
            SocketMessage.Instance.TapiEvent -= Instance_TapiEvent;
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Name == "DialForm" || f.Name == "CallLogForm").ToList())
                f.Close();
            if (host != null)
                host.Dispose();
            Application.DoEvents();
            Directory.Delete(phone, true);
        }

        private static bool Pump(Func<bool> done, int seconds)
        {
            DateTime end = DateTime.Now.AddSeconds(seconds);
            while (!done() && DateTime.Now < end)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            return done();
        }

        private void PhoneEvent(string name, string lines)
        {
            Directory.CreateDirectory(Path.Combine(phone, "events"));
            File.WriteAllText(Path.Combine(phone, "events", name + ".txt"), lines);
        }

        private static T Find<T>(Form form, string name) where T : Control
        {
            return (T)form.Controls.Find(name, true)[0];
        }

        /// <summary>The main window's TAPI handler (MainForm.Instance_TapiEvent, with DisplayCall on).</summary>
        private void Instance_TapiEvent(object sender, TapiArgs args)
        {
            if (host.InvokeRequired)
            {
                host.BeginInvoke(new SocketMessage.TapiDelegate(Instance_TapiEvent), sender, args);
                return;
            }
            if (args.Message == TapiMessage.LineCallState)
            {
                TapiCallState state = (TapiCallState)args.dwParam1;
                if (state == TapiCallState.Connected)
                    isCall = true;
                else if (state == TapiCallState.Disconnected)
                    isCall = false;
                return;
            }
            if (args.Message != TapiMessage.tapicallInfo || (TapiCallInfo)args.dwParam1 != TapiCallInfo.primary || !isCall)
                return;
            DialForm dial = null;
            foreach (Form f in Application.OpenForms)
            {
                if (f.GetType() != typeof(DialForm))
                    continue;
                int h = (f as DialForm).dialupPanel.ThisHandle;
                if (args.hDevice == h)
                    return;
                if (h == 0)
                {
                    dial = f as DialForm;
                    break;
                }
            }
            ContactItem item = ContactCache.Instance.GetItemByAddress(args.CallerAddress);
            if (dial == null)
                dial = new DialForm(DialForm.DialPanel.CallHistoryPanel);
            else
                dial.SetPanel(DialForm.DialPanel.CallHistoryPanel);
            dial.ShowCall(item, args.CallerAddress);
            dial.dialupPanel.ThisHandle = args.hDevice;
            dial.Show();
        }

        [Fact]
        public void AnIncomingCallShowsItsCallerUntilItEndsInTheCallLog()
        {
            host = new Form();
            host.CreateControl();
            IntPtr handle = host.Handle;
            SocketMessage.Instance.TapiEvent += Instance_TapiEvent;

            PhoneEvent("call", "event=call\nnumber=13912345678\n");
            Assert.True(Pump(() => Application.OpenForms.OfType<DialForm>().Any(), 10));
            DialForm dial = Application.OpenForms.OfType<DialForm>().Single();
            Assert.NotEqual(0, dial.dialupPanel.ThisHandle);
            Assert.False(dial.dialupPanel.Visible);
            Assert.Equal(string.Format(Resource.GetInstance().GetString("Dial.Label.Incoming"), "Wang, Li 13912345678"), Find<Label>(dial, "lblCall").Text);
            ListView history = Find<ListView>(dial, "lvwCallHistory");
            Assert.Equal(3, history.Items.Count);

            PhoneEvent("hangup", "event=hangup\n");
            Assert.True(Pump(() => dial.dialupPanel.ThisHandle == 0, 10));
            Assert.Equal(4, history.Items.Count);
            Assert.Equal("13912345678", history.Items[0].SubItems[2].Text);
            Assert.Equal(Resource.GetInstance().GetString("CallLog.Type.incoming"), history.Items[0].Text);

            // The next call reuses the window that no longer shows a call.
            PhoneEvent("call2", "event=call\nnumber=10086\n");
            Assert.True(Pump(() => dial.dialupPanel.ThisHandle != 0, 10));
            Assert.Single(Application.OpenForms.OfType<DialForm>());
            Assert.Equal(string.Format(Resource.GetInstance().GetString("Dial.Label.Incoming"), "10086"), Find<Label>(dial, "lblCall").Text);
        }

        [Fact]
        public void TheSmsManagerPutsANumberIntoTheDialWindow()
        {
            // As 008's SMSForm.AddNum2DialForm: load DialForm from UILibrary.dll by name, show it, set TelNumber.
            string dll = typeof(DialForm).Assembly.Location;
            Form dial = (Form)PublicModule.LoadClass(dll, "DialForm", new object[] { });
            Assert.Equal("DialForm", dial.Name);
            dial.Show();
            dial.GetType().GetProperty("TelNumber").SetValue(dial, "96106", null);
            Assert.Equal("96106", Find<TextBox>(dial, "txtNumber").Text);
            Assert.True(Find<TextBox>(dial, "txtNumber").Visible);
        }

        [Fact]
        public void TheCallButtonDialsThroughThePhoneAndTheCallIsLoggedAsDialled()
        {
            TapiArgs connected = null;
            SocketMessage.TapiDelegate onTapi = (sender, args) =>
            {
                if (args.Message == TapiMessage.LineCallState && (TapiCallState)args.dwParam1 == TapiCallState.Connected)
                    connected = args;
            };
            SocketMessage.Instance.TapiEvent += onTapi;
            try
            {
                DialForm dial = new DialForm();
                dial.Show();
                dial.TelNumber = "96106";
                Find<Button>(dial, "btnDial").PerformClick();
                Assert.NotEqual(0, dial.dialupPanel.ThisHandle);
                Assert.True(Pump(() => connected != null, 10));
                Assert.Equal(dial.dialupPanel.ThisHandle, connected.hDevice);
                Assert.Equal("96106", connected.CallerAddress);

                PhoneEvent("hangup", "event=hangup\n");
                Assert.True(Pump(() => dial.dialupPanel.ThisHandle == 0, 10));
                dial.SetPanel(DialForm.DialPanel.CallHistoryPanel);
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
            Assert.Equal(3, list.Items.Count);
            ListViewItem missed = list.Items[0];
            Assert.Equal(res.GetString("CallLog.Type.missed"), missed.Text);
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
