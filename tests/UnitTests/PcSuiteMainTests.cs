/*
 * Drives the main window through its private controls, reached by reflection, on a freshly copied
 * sample phone. It checks that each card of each category tab opens the expected form, that a
 * function needing the phone refuses once the phone is unplugged, that the menus open their forms
 * and change autostart and language, and that phone events open the message toast and the dial
 * window. The constructor copies the phone, shows the window and starts a 100 ms timer. On each
 * tick the timer records and answers No to each visible message box, and presses local restore in
 * any visible backup chooser, so that modal windows never block a test. Dispose disposes the timer
 * before it closes the window and deletes the phone copy. Some tests reach outside the window: a
 * BROWSER script, a local proxy server for the statistics reports, command files in the temp
 * folder, and an exit run in a child shell process.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Windows.Forms;
using selmevio.iPhone.PcSuite;
using selmevio.ndWin32;
using SolvaVel.UILibrary.CustomControl;
using SolvaVel.UILibrary.UIForm;
using Stubs.Web;
using WebBackup;
using WindowsComputer;
using WindowsMobile;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// 010's main window against a fresh copy of the sample phone: its tabs and cards, the dispatch
    /// of each function to its form, the menus, and the phone's messages and calls.
    /// </summary>
    public class PcSuiteMainTests : IDisposable
    {
        /// <summary>
        /// Folder of this test's phone copy; Dispose deletes it recursively.
        /// </summary>
        private readonly string phone;
        private readonly MainForm main;
        /// <summary>
        /// Texts of the message boxes the timer answered, in the order they appeared; tests check
        /// them by count and index, so one unexpected box shifts every later index.
        /// </summary>
        private readonly List<string> messages = new List<string>();
        /// <summary>
        /// A WinForms timer ticks on the UI thread while messages are pumped, so it still fires
        /// while a test is blocked inside a modal dialog or a Pump wait.
        /// </summary>
        private readonly Timer answerer = new Timer { Interval = 100 };

        public PcSuiteMainTests()
        {
            phone = SyncTests.NewPhone();
            main = new MainForm(new string[0]);
            main.Show();
            answerer.Tick += delegate
            {
                // The forms are copied into an ArrayList first, because answering or clicking can
                // close a form and so change OpenForms while the loop walks it.
                foreach (Form form in new ArrayList(Application.OpenForms))
                {
                    // The box is matched by its type name and only while it is visible.
                    if (form.GetType().Name == "MessageBoxForm" && form.Visible)
                    {
                        messages.Add((string)Field(form, "msgbox_text"));
                        // Setting DialogResult on a modal form closes it; every box gets No, which
                        // the language test relies on to keep the window open.
                        form.DialogResult = DialogResult.No;
                    }
                    else if (form is BackupAndRestoreForm && form.Visible)
                    {
                        // The chooser is answered with its local-restore button, which is why the
                        // card test expects a RestoreForm after the backup card.
                        Click((Control)Field(form, "btnRestoreFromLocal"));
                    }
                }
            };
            answerer.Start();
        }

        public void Dispose()
        {
            // The timer goes first, so that no tick answers anything while the window closes.
            answerer.Dispose();
            CloseMainWindow(main);
            Directory.Delete(phone, true);
        }

        /// <summary>Checks a category tab and answers its cards by their tags.</summary>
        private Dictionary<string, DescribeButton> ShowTab(string tab)
        {
            // Checking a tab refills the ten card buttons; DoEvents lets that happen before the
            // cards are read.
            NDTabImageButton button = (NDTabImageButton)Field(main, tab);
            button.Checked = true;
            Application.DoEvents();
            // Cards tbtnButton1 to tbtnButton10 are filtered to the visible ones and keyed by
            // their Tag text; ToDictionary throws if two visible cards share a tag.
            return Enumerable.Range(1, 10).Select(i => (DescribeButton)Field(main, "tbtnButton" + i))
                .Where(b => b.Visible).ToDictionary(b => b.Tag.ToString());
        }

        [Fact]
        public void EachCardOpensItsFunctionsForm()
        {
            // Each tab field maps to "tag:FormTypeName" pairs; the tag is compared with the
            // lower-cased card keys and the form is found by its type name.
            Dictionary<string, string[]> expected = new Dictionary<string, string[]>
            {
                { "btnMaterial", new[] { "contact:ContactForm", "sms:SMSForm", "calendar:WmAppointmentForm", "task:WmNote", "finder:FileForm", "createsms:SendSMSForm", "call:DialForm", "callhistory:CallLogForm" } },
                { "btnAmuse", new[] { "photo:PhotoForm", "wall:Wallpaper", "theme:ThemeForm", "ringtone:RingsForm", "books:BookForm", "screen:Screensnap", "bookmark:BookMarkForm", "rss:RssForm" } },
                { "btnSoftwareApp", new[] { "application:AppForm", "process:ProcessForm", "systeminfo:SystemInfoForm", "regedit:RegeditForm", "onekeytransfer:OneKeyForm", "location:SearchLocation", "poweroff:ShutdownForm" } },
                { "btnSystemTool", new[] { "option:OptionForm", "checkpcsuite:UServerForm", "about:AboutForm" } },
            };
            // Precondition: a connected phone with a correct agent; without one, a card shows a
            // message box instead of its form.
            Assert.True(Device.Instance.IsConnected && Agent.IsCorrect);
            foreach (KeyValuePair<string, string[]> tab in expected)
            {
                Dictionary<string, DescribeButton> cards = ShowTab(tab.Key);
                // The title label takes the checked tab's TitleText.
                Assert.Equal(((NDTabImageButton)Field(main, tab.Key)).TitleText, ((Label)Field(main, "labelTitle")).Text);
                foreach (string pair in tab.Value)
                {
                    // For example, "sms:SMSForm" splits into the tag "sms" and the form "SMSForm".
                    string tag = pair.Split(':')[0], form = pair.Split(':')[1];
                    // The keys are lower-cased before comparing; First throws if no card on the
                    // tab has the tag.
                    DescribeButton card = cards.First(c => c.Key.ToLower() == tag).Value;
                    Click(card);
                    // Click has already returned here, so these forms open without blocking, and
                    // the form is looked up at once.
                    Form opened = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == form);
                    Assert.True(opened != null, tag + " opened no " + form);
                    // Closing and disposing each form keeps the next lookup by type name from
                    // finding an earlier one.
                    opened.Close();
                    opened.Dispose();
                }
            }
            // The chooser of backup and restore opens modally; what is chosen there opens next.
            Click(ShowTab("btnSoftwareApp").First(c => c.Key.ToLower() == "backuprestore").Value);
            // The RestoreForm is there because the timer pressed local restore in the modal
            // chooser.
            Assert.Contains(Application.OpenForms.Cast<Form>(), f => f is RestoreForm);
            // Not one message box appeared during the whole walk.
            Assert.Empty(messages);
        }

        [Fact]
        public void WithoutThePhoneAFunctionSaysSoAndAnUnknownOneHasNoPage()
        {
            // The card is taken while the phone is still connected and clicked after the unplug.
            DescribeButton contact = ShowTab("btnMaterial")["contact"];
            // The tenth card, which no tab shows, is the web backup's, which has no page.
            Click((DescribeButton)Field(main, "tbtnButton10"));
            // Single holds because this is the first box the test raises.
            Assert.Equal(MyPCSuite.MyResource.GetString("Main.NoPage"), messages.Single());

            // The disconnect takes effect asynchronously, so the next line pumps until Device
            // reports it, with a limit of 5.
            Stubs.Phone.Phone.Plug(false);
            Assert.True(Pump(() => !Device.Instance.IsConnected, 5));
            Click(contact);
            // Last is used because the no-page box is already in the list.
            Assert.Equal(MyPCSuite.MyResource.GetString("Main.DisConnect"), messages.Last());
            Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f is ContactForm);
            // The location search needs no phone.
            Click(ShowTab("btnSoftwareApp")["location"]);
            // This form opens even with the phone unplugged.
            Assert.Contains(Application.OpenForms.Cast<Form>(), f => f is SearchLocation);
        }

        [Fact]
        public void TheMenusOpenTheOptionsAndAboutAndSetAutostartAndLanguage()
        {
            ((ToolStripMenuItem)Field(main, "MenuOption")).PerformClick();
            // The options form opens modelessly, so it can be found right after the click.
            Assert.Contains(Application.OpenForms.Cast<Form>(), f => f is OptionForm);
            ((ToolStripMenuItem)Field(main, "mnuItem_about")).PerformClick();
            Assert.Contains(Application.OpenForms.Cast<Form>(), f => f is AboutForm);
            // With no newer updater fetched, the update check says the program is up to date.
            ((ToolStripMenuItem)Field(main, "MenuUpdate")).PerformClick();
            // The update check reports asynchronously, so the test waits for the first box.
            Assert.True(Pump(() => messages.Count == 1, 5));
            Assert.Equal(Resource.GetInstance().GetString("valtaTia.IsNew"), messages[0]);

            ToolStripMenuItem autostart = (ToolStripMenuItem)Field(main, "mnuItem_AutoStartup");
            // The setting is saved here and put back at the end, so later tests see it unchanged.
            bool before = Config.ActiveRun;
            // Matching the tick to the setting first makes the click a toggle from a known state.
            autostart.Checked = before;
            autostart.PerformClick();
            Assert.Equal(!before, Config.ActiveRun);
            // Autostart is the Run value that the updater writes too.
            object run = Microsoft.Win32.Registry.GetValue(@"HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Run", "iPhone PC Suite", null);
            // Enabling writes the program's exe in the app folder with /start; disabling removes
            // the value, so GetValue returns the null default.
            Assert.Equal(before ? null : PriviZo.SDK.Utility.Folder.AppFolder + "iPhone PC Suite.exe /start", run);
            Config.ActiveRun = before;

            // A language item asks; No keeps the window and sets the language for the next start.
            string language = Config.Language;
            ToolStripMenuItem languages = (ToolStripMenuItem)Field(main, "MenuLang");
            // Any item whose Name is not the current language; its Name is what becomes
            // Config.Language.
            ToolStripItem other = languages.DropDownItems.Cast<ToolStripItem>().First(i => i.Name != Resource.GetInstance().CurrentLang);
            other.PerformClick();
            // The question is messages[1] because the update box is messages[0].
            Assert.True(Pump(() => messages.Count == 2, 5));
            Assert.Equal(Resource.GetInstance().GetString("Main.Message.SetLanguage"), messages[1]);
            Assert.Equal(other.Name, Config.Language);
            // The timer answered No, so the window stays open.
            Assert.True(main.Visible);
            // Restores the language for later tests.
            Config.Language = language;
        }

        [Fact]
        public void ANetworkCardHandsItsAddressToTheBrowser()
        {
            // Mono can't start an address itself; xdg-open runs $BROWSER with it.
            string log = Path.Combine(phone, "browser.log"), script = Path.Combine(phone, "browser.sh");
            // The script writes its first argument to the log; echo adds a line break, which is
            // why the expected text ends in "\n".
            File.WriteAllText(script, "echo \"$1\" > '" + log + "'\n");
            // The variable is process-wide, so it is cleared again right after the wait.
            Environment.SetEnvironmentVariable("BROWSER", "sh " + script);
            Click(ShowTab("btnNetworkCentre")["ndcorp"]);
            // The browser runs as its own process, so the log is polled.
            Assert.True(Pump(() => File.Exists(log), 10));
            Environment.SetEnvironmentVariable("BROWSER", null);
            Assert.Equal("http://www.vendor.example/\n", File.ReadAllText(log));
        }

        [Fact]
        public void StatisticsReportsLeaveNoConnectionOpen()
        {
            // Each phone connection reports to the statistics address; through one proxy two
            // connections are allowed, so a report left open stalls the ones after it.
            int reports = 0;
            // Port is read back after Start and used as the proxy's port.
            WebServer web = new WebServer(phone);
            // Requests are handled on server threads, so the counter is increased atomically.
            web.Handle("/stat.php", r => { System.Threading.Interlocked.Increment(ref reports); return WebResponseInfo.Text("ok"); });
            web.Start(0);
            IWebProxy saved = WebRequest.DefaultWebProxy;
            // Every WebRequest in the process now goes through this proxy, so reports to any host
            // land on the local server; the saved proxy is put back afterwards.
            WebRequest.DefaultWebProxy = new WebProxy("127.0.0.1", web.Port);
            // Three connects plus the HttpGet below make the 4 reports awaited.
            for (int i = 0; i < 3; i++)
                RunStateReport.BinReader.Open("connect", "pandapcsuite", "1.0", "ppc", "ppc", "1.0", "imei");
            // An address asked to be encoded stays an address.
            RunStateReport.Common.HttpGet("http://stat.example/stat.php?from=pc suite", true);
            // If a response were left open, the later reports would stall and the count would stay
            // below 4; the proxy and server are restored before the assert, so a failure leaks
            // neither.
            bool done = Pump(() => reports == 4, 10);
            WebRequest.DefaultWebProxy = saved;
            web.Stop();
            Assert.True(done);
        }

        [Fact]
        public void LegalWindowsPathsKeepTheirFoldersAndDrive()
        {
            // ':' and '?' in folder and file names become '_', while the drive's colon and the
            // backslashes remain.
            Assert.Equal(@"C:\Users\li\a_b\c_d.txt", RunStateReport.Common.GetLegalWinPath(@"C:\Users\li\a:b\c?d.txt"));
        }

        [Fact]
        public void AnIncomingMessageShowsTheToast()
        {
            PhoneEvent("sms", "event=sms\nfrom=13800138000\nbody=Dinner at eight?\n");
            // The toast is looked up by the form name NewSMS and polled, since the event arrives
            // asynchronously.
            Assert.True(Pump(() => Application.OpenForms["NewSMS"] != null && Application.OpenForms["NewSMS"].Visible, 10));
        }

        [Fact]
        public void AnIncomingCallShowsItsCallerUntilItEndsInTheCallLog()
        {
            PhoneEvent("call", "event=call\nnumber=13912345678\n");
            DialForm dial = null;
            // The assignment inside the condition keeps the found window; a non-zero ThisHandle
            // means a call is in progress, and after the hangup it returns to 0.
            Assert.True(Pump(() => (dial = Application.OpenForms.OfType<DialForm>().FirstOrDefault()) != null && dial.dialupPanel.ThisHandle != 0, 10));
            Assert.False(dial.dialupPanel.Visible);
            // A number found in the phone's contacts is shown after the contact's name; the
            // unknown number later is shown alone.
            Assert.Equal(string.Format(Resource.GetInstance().GetString("Dial.Label.Incoming"), "Wang, Li 13912345678"), Find<Label>(dial, "lblCall").Text);
            ListView history = Find<ListView>(dial, "lvwCallHistory");
            // The sample phone's call log holds 3 entries before this call.
            Assert.Equal(3, history.Items.Count);

            PhoneEvent("hangup", "event=hangup\n");
            Assert.True(Pump(() => dial.dialupPanel.ThisHandle == 0, 10));
            // After the hangup the log holds 4 entries, the new one at index 0, with the number in
            // sub-item 2 and the call type as the item text.
            Assert.Equal(4, history.Items.Count);
            Assert.Equal("13912345678", history.Items[0].SubItems[2].Text);
            Assert.Equal(Resource.GetInstance().GetString("CallLog.Type.incoming"), history.Items[0].Text);

            // The next call reuses the window that no longer shows a call.
            PhoneEvent("call2", "event=call\nnumber=10086\n");
            Assert.True(Pump(() => dial.dialupPanel.ThisHandle != 0, 10));
            // Single shows that the window was reused and not opened a second time.
            Assert.Single(Application.OpenForms.OfType<DialForm>());
            Assert.Equal(string.Format(Resource.GetInstance().GetString("Dial.Label.Incoming"), "10086"), Find<Label>(dial, "lblCall").Text);
        }

        [Fact]
        public void WithIncomingCallsUntickedInTheOptionsACallOpensNoWindow()
        {
            ((ToolStripMenuItem)Field(main, "MenuOption")).PerformClick();
            // Single throws if the options form did not open or opened twice.
            OptionForm options = Application.OpenForms.OfType<OptionForm>().Single();
            ((CheckBox)Field(options, "chkDisplayCall")).Checked = false;
            ((Button)options.AcceptButton).PerformClick();
            // Accept closes and disposes the form, so the unticked setting is applied by now.
            Assert.True(options.IsDisposed);
            try
            {
                // The phone sends the call's start, its caller and its end in order: once the window has
                // taken the end, it has taken the caller.
                PhoneEvent("call", "event=call\nnumber=13912345678\n");
                // isCall is a private flag on the main window; waiting for it to turn false again
                // shows the hangup was handled, so the empty DialForm list below is not just
                // early.
                Assert.True(Pump(() => (bool)Field(main, "isCall"), 10));
                PhoneEvent("hangup", "event=hangup\n");
                Assert.True(Pump(() => !(bool)Field(main, "isCall"), 10));
                Assert.Empty(Application.OpenForms.OfType<DialForm>());
            }
            finally
            {
                // Restored even on failure, so the other call tests still get a window.
                Config.DisplayCall = true;
            }
        }

        [Fact]
        public void TheMainWindowTakesWebCommandsUntilItCloses()
        {
            // 009's WebCmdHandler reads (and deletes) the command files in %TEMP%\91Share\.
            string open = Path.Combine(Path.GetTempPath(), "91Share", "open.w"), closed = Path.ChangeExtension(open, ".i");
            File.WriteAllText(open, "91mobile://x/");
            // The file's deletion shows that the window took the command.
            Assert.True(Pump(() => !File.Exists(open), 5));
            main.Close();
            File.WriteAllText(closed, "91mobile://x/");
            // A condition that never holds makes Pump run for its whole limit, giving a closed
            // window time to take the file if it still watched.
            Pump(() => false, 2);
            Assert.True(File.Exists(closed));
            // The closed window left the file, so the test removes it.
            File.Delete(closed);
        }

        [Fact]
        public void ExitAfterTheCloseButtonSentTheWindowToTheTrayEndsTheProgramAndRemovesItsTempFolder()
        {
            // Exit ends the program's loop, so the window runs in a child (Mono's C# shell) on this phone,
            // in a domain based in the program's folder as the program's own is, with its own temp folder.
            string temp = Path.Combine(Path.GetTempPath(), "exit-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(temp);
            string folder = AppDomain.CurrentDomain.BaseDirectory;
            // C# source for the shell: it creates a domain whose base is this test folder and runs
            // CloseToTheTrayThenExit in it.
            string run = "System.AppDomain.CreateDomain(\"program\", null, new System.AppDomainSetup { ApplicationBase = \"" + folder
                + "\" }).DoCallBack(UnitTests.PcSuiteMainTests.CloseToTheTrayThenExit);";
            // -r loads this test assembly and -e runs the line; UseShellExecute must be false for
            // the environment variables below to apply.
            System.Diagnostics.ProcessStartInfo start = new System.Diagnostics.ProcessStartInfo("csharp", "'-r:" + Path.Combine(folder, "UnitTests.dll") + "' -e '" + run + "'") { UseShellExecute = false };
            start.EnvironmentVariables["TMPDIR"] = temp;
            try
            {
                using (System.Diagnostics.Process child = System.Diagnostics.Process.Start(start))
                {
                    // The child gets 60 seconds to end on its own and must exit with code 0.
                    Assert.True(child.WaitForExit(60000));
                    Assert.Equal(0, child.ExitCode);
                }
                // After exit, the program's temp folder is gone and no Exception.dat was written.
                Assert.False(Directory.Exists(Path.Combine(temp, "Panda PC Suite")));
                Assert.False(File.Exists(Path.Combine(temp, "Exception.dat")));
            }
            finally
            {
                // Removes the temp folder even when an assert fails.
                Directory.Delete(temp, true);
            }
        }

        // The child's domain runs it (public for the shell), so it is no test itself.
#pragma warning disable xUnit1013
        public static void CloseToTheTrayThenExit()
        {
            // Runs in the child's domain, so this window has its own process and message loop.
            MainForm main = new MainForm(new string[0]);
            // The clicks wait for Shown, so the window is on screen and the loop is running; the
            // close button sends it to the tray, then Exit ends Application.Run.
            main.Shown += delegate
            {
                Click((Control)Field(main, "btn_close"));
                ((ToolStripMenuItem)Field(main, "MenuExit")).PerformClick();
            };
            // Returns when Exit ends the loop, which lets the shell exit.
            Application.Run(main);
        }
    }
}
