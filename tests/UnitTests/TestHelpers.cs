/*
 * Drives Windows Forms from xunit tests with no user present. It reaches private handlers and
 * fields by reflection and pumps the message loop with Application.DoEvents until a condition
 * holds. It answers modal windows from a WinForms Timer whose Tick runs inside the modal loop that
 * the tested code enters. Answering and DialogAnswerer both poll Application.OpenForms every 100
 * ms: Answering acts on a form at its second tick, while DialogAnswerer acts on each visible form
 * it recognises. CloseMainWindow detaches the main window's handlers from the shared SocketMessage
 * and Device instances before closing the forms, so later tests start without those handlers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Windows.Forms;
using selmevio.iPhone.PcSuite;
using WebBackup;
using WindowsMobile;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// What the test classes share; they take it in with <c>using static UnitTests.TestHelpers</c>.
    /// </summary>
    internal static class TestHelpers
    {
        /// <summary>
        /// Every reflection lookup here uses these flags, so public or static members are not found
        /// and the lookup returns null.
        /// </summary>
        private const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Instance;

        /// <summary>The repository's stubs folder, looked for upwards from the test's build folder.</summary>
        public static string StubsFolder()
        {
            // Starts at the test binaries' folder and climbs one parent at a time. TrimEnd drops
            // the trailing separator that BaseDirectory usually carries; without it,
            // GetDirectoryName would return the same folder again.
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!Directory.Exists(Path.Combine(dir, "stubs")))
                dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar));
            return Path.Combine(dir, "stubs");
        }

        /// <summary>
        /// Copies a folder tree recursively. File.Copy is called without overwrite, so it throws if
        /// a file of the same name is already in the target.
        /// </summary>
        public static void Copy(string from, string to)
        {
            Directory.CreateDirectory(to);
            foreach (string file in Directory.GetFiles(from))
                File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
            foreach (string dir in Directory.GetDirectories(from))
                Copy(dir, Path.Combine(to, Path.GetFileName(dir)));
        }

        /// <summary>
        /// Searches all descendants, not just direct children, and takes the first match. It throws
        /// IndexOutOfRangeException when nothing has the name, and InvalidCastException when the
        /// match is of another type.
        /// </summary>
        public static T Find<T>(Control parent, string name) where T : Control
        {
            return (T)parent.Controls.Find(name, true)[0];
        }

        public static void Click(Control control)
        {
            // Control.OnClick is protected, so reflection raises the Click event as a mouse click
            // would. DoEvents then runs any messages the handlers posted before the test checks
            // the result.
            typeof(Control).GetMethod("OnClick", Private).Invoke(control, new object[] { EventArgs.Empty });
            Application.DoEvents();
        }

        /// <summary>Runs a form's private event handler, as its button would.</summary>
        public static void Click(Form form, string handler)
        {
            // The handler gets the form itself as sender, so a handler that reads sender sees the
            // form, not a button.
            form.GetType().GetMethod(handler, Private).Invoke(form, new object[] { form, EventArgs.Empty });
        }

        public static object Field(object target, string name)
        {
            // Looks only at fields declared on the runtime type; a private field declared on a
            // base class is not found with these flags.
            return target.GetType().GetField(name, Private).GetValue(target);
        }

        /// <summary>
        /// Returns true when done held before the deadline. Each pass runs pending messages and
        /// then sleeps 20 ms, so seconds = 5 gives at most about 250 passes. done is checked once
        /// more after the loop, so a condition that became true during the last pass still counts.
        /// </summary>
        public static bool Pump(Func<bool> done, int seconds)
        {
            DateTime end = DateTime.Now.AddSeconds(seconds);
            while (!done() && DateTime.Now < end)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            return done();
        }

        /// <summary>A small PNG picture of one colour.</summary>
        public static byte[] Picture(Color color)
        {
            // The picture is 40 by 30 pixels. The bytes are taken from the stream after Save, so
            // the caller gets a complete PNG file.
            using (Bitmap bitmap = new Bitmap(40, 30))
            using (MemoryStream stream = new MemoryStream())
            {
                using (Graphics g = Graphics.FromImage(bitmap))
                {
                    g.Clear(color);
                }
                bitmap.Save(stream, ImageFormat.Png);
                return stream.ToArray();
            }
        }

        /// <summary>Pumps the UI thread until done; fails the test after 15 seconds.</summary>
        public static void Until(Func<bool> done)
        {
            Assert.True(Pump(done, 15), "timed out");
        }

        /// <summary>A device event (an SMS, a call ...) for the connected phone stand-in (PCSUITE_PHONE).</summary>
        public static void PhoneEvent(string name, string lines)
        {
            // Each event is a text file named after the event, in the events folder of the folder
            // that PCSUITE_PHONE names. A second event with the same name overwrites the first
            // file.
            string events = Path.Combine(Environment.GetEnvironmentVariable("PCSUITE_PHONE"), "events");
            Directory.CreateDirectory(events);
            File.WriteAllText(Path.Combine(events, name + ".txt"), lines);
        }

        /// <summary>Closes the main window and every other form; the window's handlers of the phone's events go with it.</summary>
        public static void CloseMainWindow(MainForm main)
        {
            // Removing a handler needs a delegate equal to the attached one, with the same target
            // and method. Each one is therefore rebuilt from the handler's private method name on
            // main.
            SocketMessage.Instance.AgentConnect -= (SocketMessage.AgentConnectDelegate)Delegate.CreateDelegate(typeof(SocketMessage.AgentConnectDelegate), main, "Instance_AgentConnect");
            SocketMessage.Instance.SmsCreated -= (EventHandler)Delegate.CreateDelegate(typeof(EventHandler), main, "Instance_SmsCreated");
            SocketMessage.Instance.TapiEvent -= (SocketMessage.TapiDelegate)Delegate.CreateDelegate(typeof(SocketMessage.TapiDelegate), main, "Instance_TapiEvent");
            Device.Instance.Connected -= (ActiveHandler)Delegate.CreateDelegate(typeof(ActiveHandler), main, "Instance_Connected");
            Device.Instance.Disconnect -= (InactiveHandler)Delegate.CreateDelegate(typeof(InactiveHandler), main, "Instance_Disconnect");
            // The forms are copied into an ArrayList first, because closing a form removes it from
            // Application.OpenForms and would break a loop over the live collection.
            foreach (Form form in new ArrayList(Application.OpenForms))
            {
                form.Close();
                form.Dispose();
            }
            // Lets the close messages finish before Plug(true) runs.
            Application.DoEvents();
            Stubs.Phone.Phone.Plug(true);
        }

        /// <summary>A local port that nothing listens on now.</summary>
        public static int FreePort()
        {
            // Port 0 lets the system pick an unused port. Once Stop runs, the port is free again,
            // but only as of this call.
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        /// <summary>
        /// Runs action while a timer answers each modal window once it has been up for a tick: a
        /// message box gets its first button (OK or Yes) and its text goes to messages; any other
        /// window goes to answer, run from the window's message loop (so that it may open the next).
        /// </summary>
        public static void Answering(List<string> messages, Action<Form> answer, Action action)
        {
            // Counts ticks per modal form. A form is acted on only at its second tick, so it has
            // been up for at least one interval and is answered once.
            Dictionary<Form, int> seen = new Dictionary<Form, int>();
            using (Timer timer = new Timer())
            {
                timer.Interval = 100;
                // A WinForms Timer ticks on this thread's message loop, including the nested loop
                // a modal ShowDialog runs. This is how windows opened by the blocked action still
                // get answered.
                timer.Tick += delegate
                {
                    foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.Visible).ToArray())
                    {
                        int ticks;
                        seen.TryGetValue(form, out ticks);
                        seen[form] = ++ticks;
                        // A form's first sighting gives 1 and is skipped. Later ticks give 3, 4
                        // and so on and are skipped too, so a window that stays open is not
                        // answered twice.
                        if (ticks != 2)
                            continue;
                        // A msgbox_text field marks a message-box form; its text is recorded
                        // before its first button is clicked.
                        FieldInfo text = form.GetType().GetField("msgbox_text", Private);
                        if (text != null)
                        {
                            messages.Add((string)text.GetValue(form));
                            ((Button[])form.GetType().GetField("buttons", Private).GetValue(form))[0].PerformClick();
                        }
                        else
                        {
                            // The form is copied into its own local so the lambda keeps this form.
                            // BeginInvoke queues answer to run after this Tick returns, so answer
                            // may open another modal window, whose loop keeps the timer ticking.
                            Form modal = form;
                            modal.BeginInvoke((Action)(() => answer(modal)));
                        }
                    }
                };
                timer.Start();
                // The timer runs only for the duration of action and is disposed when it returns,
                // so windows opened afterwards are not answered.
                action();
            }
        }

        /// <summary>Answers a folder dialog with the folder.</summary>
        public static Action<Form> PickFolder(string folder)
        {
            // The form's private owner field holds the FolderBrowserDialog. SelectedPath is set
            // before DialogResult = OK, which closes the modal form with that path as its result.
            return form =>
            {
                ((FolderBrowserDialog)form.GetType().GetField("owner", Private).GetValue(form)).SelectedPath = folder;
                form.DialogResult = DialogResult.OK;
            };
        }

        /// <summary>Answers an open-file dialog with the files.</summary>
        public static Action<Form> PickFiles(params string[] files)
        {
            return form =>
            {
                // The file-name box is taken to be the ComboBox nearest the "File name:" label
                // vertically. Several files go in as space-separated quoted names, so a.txt and
                // b.txt become "a.txt" "b.txt".
                Label label = form.Controls.OfType<Label>().First(l => l.Text == "File name:");
                form.Controls.OfType<ComboBox>().OrderBy(c => Math.Abs(c.Top - label.Top)).First().Text = string.Join(" ", files.Select(f => "\"" + f + "\""));
                form.Controls.OfType<Button>().First(x => x.Text == "Open").PerformClick();
            };
        }

        /// <summary>
        /// Answers the modal dialogs while a test runs the forms: types the password into PwdInputForm, picks
        /// My Documents in SelectFileForm, presses Next on WebRestoreForm, and closes message boxes, keeping the
        /// language keys of their texts.
        /// </summary>
        public sealed class DialogAnswerer : IDisposable
        {
            /// <summary>
            /// Ticks every 100 ms from construction until Dispose.
            /// </summary>
            private readonly Timer timer = new Timer();
            private readonly List<string> messages = new List<string>();
            private readonly string password;

            public DialogAnswerer(string password = null)
            {
                this.password = password;
                timer.Interval = 100;
                timer.Tick += Tick;
                timer.Start();
            }

            /// <summary>
            /// Waits up to 5 seconds for count messages, then returns whatever has arrived. It does
            /// not fail on timeout, so callers must compare the result to notice a shortfall.
            /// </summary>
            public string[] Messages(int count)
            {
                Pump(() => messages.Count >= count, 5);
                return messages.ToArray();
            }

            private void Tick(object sender, EventArgs e)
            {
                // Works on a snapshot of the open forms, because the Close calls and clicks inside
                // the loop change Application.OpenForms.
                foreach (Form form in new List<Form>(Application.OpenForms.Cast<Form>()))
                {
                    if (!form.Visible)
                        continue;
                    // Unlike WebRestoreForm, the password form is not marked as handled: it gets
                    // the password and OK again on each tick it is still visible.
                    if (form is PwdInputForm)
                    {
                        Field(form, "txtPassword").Text = password;
                        Click(form, "btnOK_Click");
                    }
                    else if (form is SelectFileForm)
                    {
                        TreeView tree = (TreeView)Field(form, "tvwTree");
                        // Selects the node keyed My Documents under the first root node.
                        // SelectedNode is set before the confirm click so the form reads that
                        // choice.
                        tree.SelectedNode = tree.Nodes[0].Nodes["My Documents"];
                        ((Button)Field(form, "btnConfirm")).PerformClick();
                    }
                    else if (form is WebRestoreForm && form.Tag == null)
                    {
                        // Tag marks the restore form as handled, so Next is pressed only once even
                        // though the form stays visible across ticks. BeginInvoke runs the click
                        // after Tick returns.
                        form.Tag = "started";
                        Form restore = form;
                        form.BeginInvoke((MethodInvoker)(() => Click(restore, "btnNext_Click")));
                    }
                    else if (form.GetType().Name == "MessageBoxForm")
                    {
                        string text = (string)form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
                        // Stores the text as its language key when it matches one, so tests
                        // compare keys rather than translated texts.
                        messages.Add(Key(text));
                        form.Close();
                    }
                }
            }

            private static Control Field(Form form, string name)
            {
                return (Control)form.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
            }

            private static string Key(string text)
            {
                // Compares the text exactly with each listed key's string in the current language;
                // the first equal one wins.
                foreach (string key in new[] { "WebBackup.CannotBackup", "WebBackup.NoBackup", "WebBackup.BackupFailed", "WebBackup.WrongPassword", "InterOp.Success", "InterOp.NoConnected", "WebBackup.NoService" })
                {
                    if (text == selmevio.ndWin32.Resource.GetInstance().GetString(key))
                        return key;
                }
                // The success string holds a format placeholder that starts with a brace, so only
                // the part before the first brace is matched, as a prefix. Any other text is
                // returned unchanged.
                string success = selmevio.ndWin32.Resource.GetInstance().GetString("WebBackup.BackupSuccess");
                return text.StartsWith(success.Substring(0, success.IndexOf('{'))) ? "WebBackup.BackupSuccess" : text;
            }

            /// <summary>
            /// Stops the ticks; dialogs that open after this are left alone.
            /// </summary>
            public void Dispose()
            {
                timer.Dispose();
            }
        }
    }
}
