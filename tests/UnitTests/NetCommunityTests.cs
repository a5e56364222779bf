using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using PriviZo.Functions.NetCommunity;
using PriviZo.SDK.NetServices;
using PriviZo.SDK.Utility;
using selmevio.ndWin32;
using Stubs.Ftp;
using Stubs.Web;
using WindowsMobile;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// 009 NetCommunity against the web and FTP stand-ins. Settings.ini [NetServices] points the
    /// configurable addresses at them; the hard-coded hosts reach the web stand-in as a proxy.
    /// Every form runs on one UI thread, where the download manager lives.
    /// </summary>
    public class NetCommunityTests : IDisposable
    {
        /// <summary>
        /// Holds the web and FTP roots and the phone copy, and Dispose deletes it whole.
        /// </summary>
        private readonly string work = Path.Combine(Path.GetTempPath(), "nc-" + Guid.NewGuid().ToString("N"));
        private readonly WebServer web;
        private readonly NetServicesHandler service;
        private readonly FtpServer ftp;
        /// <summary>
        /// Joined by plain concatenation, so AppFolder must end with a separator.
        /// </summary>
        private readonly string settingsFile = Folder.AppFolder + "Settings.ini";
        /// <summary>
        /// Null when no file existed, in which case Dispose only deletes the file the tests wrote.
        /// </summary>
        private readonly string savedSettings;
        private readonly IWebProxy savedProxy = WebRequest.DefaultWebProxy;
        private readonly string savedPhone = Environment.GetEnvironmentVariable("PCSUITE_PHONE");
        private readonly string shareFolder = Path.Combine(Path.GetTempPath(), "91Share");
        /// <summary>
        /// Fixed paths outside work: tests compare this folder's files before and after instead of
        /// clearing it.
        /// </summary>
        private readonly string downloadFolder = Path.Combine(Path.GetTempPath(), "Panda PC Suite", "DownloadTempFolder");
        private readonly Resource resource = Resource.GetInstance();

        public NetCommunityTests()
        {
            web = new WebServer(Path.Combine(work, "web"));
            // The registered handler keeps the tables the tests inspect later: albums, pictures,
            // and the music and novel histories.
            service = NetServicesHandler.Register(web);
            // Port 0 lets the system pick a free port. web.Port then gives the chosen one, which
            // goes into the settings and the proxy.
            web.Start(0);
            // These user and password values match the FtpName and FtpPws values written below.
            ftp = new FtpServer(Path.Combine(work, "ftp"), "photo", "secret");
            ftp.Start(0);
            savedSettings = File.Exists(settingsFile) ? File.ReadAllText(settingsFile) : null;
            IniClass.SetIniSectionKey("NetServices", "BaseUrl", "http://127.0.0.1:" + web.Port + "/", settingsFile);
            IniClass.SetIniSectionKey("NetServices", "FtpServer", "127.0.0.1:" + ftp.Port, settingsFile);
            IniClass.SetIniSectionKey("NetServices", "FtpName", "photo", settingsFile);
            IniClass.SetIniSectionKey("NetServices", "FtpPws", "secret", settingsFile);
            // With the web server as proxy, requests to any host land on it. Publish stores files
            // under the web root by host and path so they can be served.
            WebRequest.DefaultWebProxy = new WebProxy("127.0.0.1", web.Port);
        }

        public void Dispose()
        {
            WebRequest.DefaultWebProxy = savedProxy;
            Environment.SetEnvironmentVariable("PCSUITE_PHONE", savedPhone);
            // Deleted first and rewritten only if a copy was saved, so a file the tests created
            // does not outlive them.
            File.Delete(settingsFile);
            if (savedSettings != null)
            {
                File.WriteAllText(settingsFile, savedSettings);
            }
            // The servers stop before their roots under work are deleted.
            web.Stop();
            ftp.Stop();
            Directory.Delete(work, true);
        }

        #region helpers

        /// <summary>
        /// Runs the test body on the one UI thread and rethrows what it throws. Between bodies
        /// that thread waits without pumping, so it takes no window messages from other tests.
        /// </summary>
        private static void OnUiThread(Action body)
        {
            // The body runs on another thread, so its exception is caught there and kept here.
            Exception error = null;
            ManualResetEvent done = new ManualResetEvent(false);
            Ui.Work.Add(() =>
            {
                try
                {
                    body();
                }
                catch (Exception e)
                {
                    error = e;
                }
                // Set after the catch, so the waiting test thread always wakes, even when the body
                // throws.
                done.Set();
            });
            done.WaitOne();
            if (error != null)
            {
                // ExceptionDispatchInfo rethrows with the original stack trace, so the report
                // points into the failing body.
                ExceptionDispatchInfo.Capture(error).Throw();
            }
        }

        private static class Ui
        {
            /// <summary>
            /// The single consumer takes one body at a time, so bodies from different tests never
            /// overlap on the UI thread.
            /// </summary>
            public static readonly System.Collections.Concurrent.BlockingCollection<Action> Work = new System.Collections.Concurrent.BlockingCollection<Action>();

            /// <summary>
            /// A static constructor runs once, on first use of Ui, so every test in the process
            /// shares one UI thread.
            /// </summary>
            static Ui()
            {
                // Mono posts every WindowsFormsSynchronizationContext callback to one control made
                // on the thread that first loads the class; keep that a test thread, which pumps.
                System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(WindowsFormsSynchronizationContext).TypeHandle);
                Thread thread = new Thread(() =>
                {
                    foreach (Action body in Work.GetConsumingEnumerable())
                    {
                        body();
                    }
                });
                // As a background thread it does not keep the process alive after the tests
                // finish.
                thread.IsBackground = true;
                // WinForms windows and common dialogs expect a single-threaded apartment.
                thread.SetApartmentState(ApartmentState.STA);
                thread.Start();
            }
        }

        /// <summary>
        /// Pumps the UI thread until the condition holds; false after the time-out.
        /// </summary>
        /// <summary>
        /// Answers the modal dialogs as a user would: each message box takes the next queued answer
        /// (OK when none is queued) and its text is kept; the new-album dialog gets AlbumName and
        /// the second album type; the phone folder dialog takes the folder it opens with.
        /// </summary>
        private class Dialogs : IDisposable
        {
            /// <summary>
            /// Kept in the order the boxes appear, so tests check them by count and index.
            /// </summary>
            public readonly List<string> Messages = new List<string>();
            public readonly Queue<DialogResult> Answers = new Queue<DialogResult>();
            public string AlbumName;
            /// <summary>
            /// A WinForms timer ticks on the thread that made it, and only while that thread pumps
            /// messages, for example inside a modal loop.
            /// </summary>
            private readonly System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 };

            public Dialogs()
            {
                timer.Tick += delegate
                {
                    // Copied into an ArrayList first, because closing a dialog changes OpenForms
                    // during the loop.
                    foreach (Form form in new ArrayList(Application.OpenForms))
                    {
                        // Matched by type name, since these dialog types are not referenced here.
                        // The Visible check skips forms not shown yet.
                        if (form.GetType().Name == "MessageBoxForm" && form.Visible)
                        {
                            Messages.Add((string)Field(form, "msgbox_text"));
                            // Setting DialogResult on a modal form closes it and makes its
                            // ShowDialog return that value.
                            form.DialogResult = Answers.Count > 0 ? Answers.Dequeue() : DialogResult.OK;
                        }
                        else if (form.GetType().Name == "DeviceFolderBrowserDialog" && form.Visible)
                        {
                            Find<Button>(form, "btnOK").PerformClick();
                        }
                        else if (form is CreateWebAlbumForm && form.Visible)
                        {
                            Find<TextBox>(form, "txtName").Text = AlbumName;
                            // Index 1 picks the second album type, which is why the album row
                            // later shows Type 1.
                            Find<ComboBox>(form, "cbbType").SelectedIndex = 1;
                            Find<Button>(form, "btnOK").PerformClick();
                        }
                    }
                };
                timer.Start();
            }

            public void Dispose()
            {
                // Disposing the timer stops it, so dialogs opened afterwards are left unanswered.
                timer.Dispose();
            }
        }

        /// <summary>
        /// The web site's encoding of a 91mobile:// command: Base64 of the UTF-8 text, halves
        /// swapped, then + / = written as ! @ $.
        /// </summary>
        private static string EncodeCommand(string command)
        {
            // For the text "ABC" this gives "QUJD". Swapping halves of 2 gives "JDQU", which has
            // no + / = to replace.
            string text = Convert.ToBase64String(Encoding.UTF8.GetBytes(command));
            // Base64 output length is always a multiple of 4, so the two halves are equal.
            int half = text.Length / 2;
            text = text.Substring(half) + text.Substring(0, half);
            return text.Replace("+", "!").Replace("/", "@").Replace("=", "$");
        }

        /// <summary>
        /// Hands a command's 91mobile:// address to the running program as a browser does: it starts
        /// the receiver that WebCmdReg registers, the built MobileSpaceUrlTaker.exe.
        /// </summary>
        private static void DropCommand(string command)
        {
            // WaitForExit waits only for the receiver process. The program handles the command
            // later, which is why each drop is followed by polling.
            string address = "91mobile://" + EncodeCommand(command) + "/";
            System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MobileSpaceUrlTaker.exe") + "\" \"" + address + "\"") { UseShellExecute = false }).WaitForExit();
        }

        /// <summary>
        /// Puts a file on the web stand-in under a host and path.
        /// </summary>
        private byte[] Publish(string host, string path, byte[] content)
        {
            string file = Path.Combine(web.Root, host, path);
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            File.WriteAllBytes(file, content);
            // Returns the same bytes, so a caller keeps the expected content in one step.
            return content;
        }

        private string[] DownloadedFiles()
        {
            // An empty array when the folder does not exist yet, so the before and after
            // comparisons still work.
            return Directory.Exists(downloadFolder) ? Directory.GetFiles(downloadFolder) : new string[0];
        }

        /// <summary>
        /// Connects a fresh copy of the sample phone (stubs/WindowsMobilePhone/sample) for this test.
        /// </summary>
        private string PlugPhone()
        {
            string phone = Path.Combine(work, "phone");
            Copy(Path.Combine(StubsFolder(), "WindowsMobilePhone", "sample"), phone);
            Environment.SetEnvironmentVariable("PCSUITE_PHONE", phone);
            // The socket agent starts listening before the stub phone is plugged in. The asserts
            // then check that the device is connected and its agent answers.
            SocketAgent.Instance.StartListen();
            Stubs.Phone.Phone.Plug(true);
            Assert.True(Device.Instance.IsConnected);
            Assert.True(Device.Instance.Agent.Check());
            return phone;
        }

        /// <summary>
        /// Starts the command watcher as the main window does, with a window as its UI thread.
        /// </summary>
        private static WebCmdHandler StartWatcher(Form syncer)
        {
            // Reading Handle forces the native window to exist now, on the UI thread, before
            // WebCmdHandler is given the form.
            syncer.CreateControl();
            IntPtr handle = syncer.Handle;
            WebCmdHandler handler = new WebCmdHandler(syncer);
            handler.StartWatch();
            return handler;
        }

        #endregion

        [Fact]
        public void CommandIsDecodedAndItsValuesRead()
        {
            // The command holds multibyte UTF-8 text, '@' separators, braces and symbols, so the
            // round trip covers more than plain ASCII.
            string command = "at=02&i=刘德华@忘情水@忘情水&u=m?tn=baidump3&word={NE}&s=tok+/=";
            Assert.Equal(command, NetUtility.FromWebUrlString2(EncodeCommand(command)));
            // Text that is not an encoded command decodes to an empty string rather than throwing.
            Assert.Equal(string.Empty, NetUtility.FromWebUrlString2("not a command"));

            string url = "at=05&src=http://pics.example/a.jpg?size=2&fullsrc=x&S=tok";
            // The name is matched without regard to case.
            Assert.Equal("05", NetUtility.GetQueryValue(url, "AT"));
            // The value runs to the next '&', so the "?size=2" inside it is kept.
            Assert.Equal("http://pics.example/a.jpg?size=2", NetUtility.GetQueryValue(url, "src"));
            // s= is matched only as a whole name, not inside src= or fullsrc=.
            Assert.Equal("tok", NetUtility.GetQueryValue(url, "s"));
            // A name that is absent gives an empty string.
            Assert.Equal(string.Empty, NetUtility.GetQueryValue(url, "bookid"));

            // The one-argument overload reads the [NetServices] values the constructor wrote.
            Assert.Equal("http://127.0.0.1:" + web.Port + "/", NetUtility.GetQueryValue("BaseUrl"));
            Assert.Equal("secret", NetUtility.GetQueryValue("FtpPws"));
        }

        [Fact]
        public void DroppedCommandsAreDispatchedAndDownloadedThroughTheManager()
        {
            byte[] picture = Publish("pics.example", "wall/sea.jpg", Picture(Color.Blue));
            byte[] photo = Publish("pics.example", "album/beach.png", Picture(Color.Green));
            // Only byte equality is checked, so plain text with a leading marker stands for the
            // file contents.
            byte[] ring = Publish("rings.example", "r/bell.mp3", Encoding.ASCII.GetBytes("ID3 bell"));
            byte[] book = Publish("books.example", "b/tale.zip", Encoding.ASCII.GetBytes("PK book"));
            string phone = PlugPhone();
            OnUiThread(() =>
            {
                // A snapshot, so only files this test adds are checked and deleted.
                string[] before = DownloadedFiles();
                using (Dialogs dialogs = new Dialogs())
                using (Form main = new Form())
                {
                    WebCmdHandler handler = StartWatcher(main);
                    // The manager is a single shared form, and this panel holds one bar per
                    // download task.
                    FlowLayoutPanel bars = Find<FlowLayoutPanel>(DownloadManagerForm.GetInstance(), "flpTaskContainer");
                    // The wallpaper and photo plug-ins, where the build puts them beside the program.
                    Directory.CreateDirectory(Folder.DllsFolder);
                    File.Copy(Path.Combine(Folder.AppFolder, "Wallpaper.dll"), Folder.DllsFolder + "Wallpaper.dll", true);
                    File.Copy(Path.Combine(Folder.AppFolder, "Photos.dll"), Folder.DllsFolder + "Photos.dll", true);
                    try
                    {
                        // Wallpaper: src arrives URL-encoded inside the command.
                        DropCommand("at=05&src=" + Uri.EscapeDataString("http://pics.example/wall/sea.jpg") + "&s=tok");
                        // Waits until a new .jpg appears in the download folder compared with the
                        // snapshot.
                        Until(() => DownloadedFiles().Except(before).Any(f => f.EndsWith(".jpg")));
                        Assert.True(DownloadManagerForm.GetInstance().Visible);
                        // The task's bar goes when the download is done.
                        Until(() => bars.Controls.Count == 0);
                        // Single asserts that exactly one new file was added.
                        string saved = DownloadedFiles().Except(before).Single();
                        Assert.Equal(picture, File.ReadAllBytes(saved));
                        Assert.Empty(Directory.GetFiles(shareFolder, "*.i"));
                        // Then it is the phone's wallpaper.
                        Until(() => File.Exists(Path.Combine(phone, "files", "Windows", "tdywater.001")) && dialogs.Messages.Count == 1);
                        Assert.Equal(resource.GetString("Wallpaper.Message.Success"), dialogs.Messages[0]);

                        // Save to album: into the phone's My Pictures, through the photo window.
                        DropCommand("at=06&src=" + Uri.EscapeDataString("http://pics.example/album/beach.png") + "&s=tok");
                        string album = Path.Combine(phone, "files", "My Documents", "My Pictures");
                        // The sample album already holds Beach.png, so a count of two means one
                        // new picture. It is picked out below as the file with another name.
                        Until(() => Directory.GetFiles(album).Length == 2 && dialogs.Messages.Count == 2);
                        Assert.Equal(photo, File.ReadAllBytes(Directory.GetFiles(album).Single(f => Path.GetFileName(f) != "Beach.png")));
                        // The success text is formatted with a count of 1 picture.
                        Assert.Equal(string.Format(resource.GetString("Photos.Message.SavePhotoSuccess"), 1), dialogs.Messages[1]);

                        // Ringtone: onto the phone's storage card, which has room.
                        DropCommand("at=22&src=bell.mp3&fullsrc=http://rings.example/r/bell.mp3&s=tok");
                        string ringOnPhone = Path.Combine(phone, "files", "Storage Card", "My Documents", "bell.mp3");
                        Until(() => File.Exists(ringOnPhone) && dialogs.Messages.Count == 3);
                        Assert.Equal(ring, File.ReadAllBytes(ringOnPhone));

                        // Book: asked, then copied as <bookname>.ndz into the folder picked on the phone.
                        dialogs.Answers.Enqueue(DialogResult.Yes);
                        DropCommand("at=01&url=" + Uri.EscapeDataString("http://books.example/b/tale.zip") + "&bookname=Tale&bookid=7&s=tok");
                        string bookOnPhone = Path.Combine(phone, "files", "My Documents", "91Mobile", "Book", "Tale.ndz");
                        Until(() => File.Exists(bookOnPhone) && dialogs.Messages.Count == 5);
                        Assert.Equal(book, File.ReadAllBytes(bookOnPhone));
                        Assert.Equal(string.Format(resource.GetString("WebSite.Message.IsUpload"), "Tale"), dialogs.Messages[3]);
                        // The bookid value of 7 from the command is stored as a long in the novel
                        // history.
                        Assert.Equal(7L, service.NovelHistory.Rows[0]["bookid"]);
                        Until(() => bars.Controls.Count == 0);
                    }
                    finally
                    {
                        handler.StopWatch();
                        // Only files added since the snapshot are removed.
                        foreach (string saved in DownloadedFiles().Except(before))
                        {
                            File.Delete(saved);
                        }
                        File.Delete(Folder.DllsFolder + "Wallpaper.dll");
                        File.Delete(Folder.DllsFolder + "Photos.dll");
                        // Listed first, because closing a form removes it from OpenForms.
                        foreach (Form photos in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "PhotoForm").ToList())
                        {
                            photos.Close();
                        }
                    }
                }
            });
        }

        [Fact]
        public void FetchUrlDecodesTheSongAddressFromTheSearchPage()
        {
            byte[] song = Publish("music.example", "songs/Track42.mp3", Encoding.ASCII.GetBytes("ID3 song data"));
            // The search page hides the address with a shift of the 62 letters and digits; the
            // first letter stands for h, and the shift of 40 wraps past Z.
            const string alphabet = "abcdefghijklmnopqrstuvwxyz0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ";
            // Each character in the 62-character alphabet moves 40 places on, and other characters
            // stay. For example, 'h' (index 7) becomes index 47, 'L', and 'T' (index 55) wraps to
            // 95 % 62 = 33, the digit '7'.
            string hidden = new string("http://music.example/songs/Track42.mp3".Select(c => alphabet.IndexOf(c) < 0 ? c : alphabet[(alphabet.IndexOf(c) + 40) % 62]).ToArray());
            // Served at path "m" on the search host, which is where the command's u= value points.
            // The hidden address sits in variable F of the page's script.
            Publish("mp3.baidu.com", "m", Encoding.UTF8.GetBytes("<html><script>var F=\"" + hidden + "\",H=\"x\";</script></html>"));
            OnUiThread(() =>
            {
                string[] before = DownloadedFiles();
                string saved = Path.Combine(work, "Singer-Title.mp3");
                // An existing file makes the save dialog ask before overwriting, and Dialogs
                // answers that box with OK.
                File.WriteAllText(saved, "older song");
                // The timer returned by SaveInto is disposed at the end of the using block, which
                // stops it.
                using (new Dialogs())
                using (SaveInto(work))
                using (Form main = new Form())
                {
                    WebCmdHandler handler = StartWatcher(main);
                    try
                    {
                        // The downloaded song replaces the file chosen in the save dialog, named
                        // singer-title, once the overwrite is confirmed (OK).
                        DropCommand("at=03&i=Singer@Album@Title&u=m?tn=baidump3&word={NE}&s=tok");
                        // Polled, because the download finishes after the command is dropped.
                        Until(() => File.ReadAllBytes(saved).SequenceEqual(song));
                        Until(() => Find<FlowLayoutPanel>(DownloadManagerForm.GetInstance(), "flpTaskContainer").Controls.Count == 0);
                        // No new file appears in the download folder, so the song is written to
                        // the chosen path instead.
                        Assert.Empty(DownloadedFiles().Except(before));
                        DataRow history = service.MusicHistory.Rows.Cast<DataRow>().Single();
                        // The command gives singer@album@title, but the history row stores title,
                        // singer, album.
                        Assert.Equal(new object[] { "Title", "Singer", "Album" }, history.ItemArray);
                    }
                    finally
                    {
                        handler.StopWatch();
                    }
                }
            });
        }

        [Fact]
        public void DownloadManagerQueuesCancelsClearsAndReports()
        {
            // Holds back every /slow response until Set, or for at most 20 seconds.
            ManualResetEvent gate = new ManualResetEvent(false);
            byte[] content = Encoding.ASCII.GetBytes("slow file");
            // Both a and c go to /slow (c adds a query), so they block on the gate. b is a plain
            // published file.
            web.Handle("/slow", r =>
            {
                gate.WaitOne(20000);
                return new WebResponseInfo { ContentType = "application/octet-stream", Body = content };
            });
            Publish("files.example", "b.bin", content);
            string a = "http://files.example/slow", b = "http://files.example/b.bin", c = "http://files.example/slow?c";
            List<string> completed = new List<string>();
            // Records the state, source and path of every completed download in order.
            DownloadCompletedCallback callback = (state, src, path, time) => completed.Add(state + " " + src + " " + path);
            OnUiThread(() =>
            {
                DownloadManagerForm manager = DownloadManagerForm.GetInstance();
                FlowLayoutPanel bars = Find<FlowLayoutPanel>(manager, "flpTaskContainer");
                Label status = Find<Label>(manager, "lblState");
                NumericUpDown threads = Find<NumericUpDown>(manager, "maxThreadCount");
                using (Dialogs dialogs = new Dialogs())
                {
                    try
                    {
                        // One download at a time: a runs, b and c wait.
                        threads.Value = 1;
                        manager.NewDownload(a, Path.Combine(work, "a.bin"), callback);
                        manager.NewDownload(b, Path.Combine(work, "b.bin"), callback);
                        manager.NewDownload(c, Path.Combine(work, "c.bin"), callback);
                        Until(() => status.Text == string.Format(resource.GetString("WebSite.Message.DownLoadAndWait"), 1, 2));
                        // Each bar is named by its source address and kept in the order the tasks
                        // were added.
                        Assert.Equal(new[] { a, b, c }, bars.Controls.Cast<Control>().Select(x => x.Name));

                        // A source already in the list only gets a message.
                        manager.NewDownload(a, Path.Combine(work, "a2.bin"), callback);
                        Assert.Equal(string.Format(resource.GetString("WebSite.Message.AddList"), a), dialogs.Messages.Single());
                        Assert.Equal(3, bars.Controls.Count);

                        // Cancelling a waiting task asks nothing.
                        DownLoadProgressBar barB = (DownLoadProgressBar)bars.Controls[b];
                        // b is only waiting, so cancelling it raises no box and the message count
                        // stays at 1.
                        Click(barB.CancelButton);
                        Assert.Equal(new[] { a, c }, bars.Controls.Cast<Control>().Select(x => x.Name));
                        Assert.Single(dialogs.Messages);

                        // Clearing while a runs: No keeps the running download and drops the rest.
                        dialogs.Answers.Enqueue(DialogResult.No);
                        Click(Find<Control>(manager, "btn_Clear"));
                        Assert.Equal(string.Format(resource.GetString("WebSite.Message.IsCancel"), 1), dialogs.Messages.Last());
                        Assert.Equal(new[] { a }, bars.Controls.Cast<Control>().Select(x => x.Name));

                        // Releasing the gate lets a finish, which calls the callback and removes
                        // its bar.
                        gate.Set();
                        Until(() => completed.Count == 1 && bars.Controls.Count == 0);
                        Assert.Equal("Successful " + a + " " + Path.Combine(work, "a.bin"), completed[0]);
                        Assert.Equal(content, File.ReadAllBytes(Path.Combine(work, "a.bin")));
                        // The status label is empty when no task is left.
                        Assert.Equal(string.Empty, status.Text);
                        Assert.False(File.Exists(Path.Combine(work, "b.bin")));
                        Assert.False(File.Exists(Path.Combine(work, "c.bin")));

                        // Yes stops the running download too.
                        gate.Reset();
                        manager.NewDownload(c, Path.Combine(work, "c.bin"), callback);
                        Until(() => status.Text == string.Format(resource.GetString("WebSite.Message.DownLoad"), 1));
                        dialogs.Answers.Enqueue(DialogResult.Yes);
                        Click(Find<Control>(manager, "btn_Clear"));
                        // Yes removes the running bar at once, before its request returns.
                        Assert.Empty(bars.Controls);
                        gate.Set();
                        // The sleep gives the released request time to finish. The single pump
                        // then lets any posted callback run, so Single shows the cancelled
                        // download reported nothing.
                        Thread.Sleep(500);
                        Pump(() => false, 1);
                        Assert.Single(completed);
                        Assert.False(File.Exists(Path.Combine(work, "c.bin")));
                    }
                    finally
                    {
                        // Set again in finally, so a failing test leaves no server thread blocked
                        // for up to 20 seconds.
                        gate.Set();
                        // Put back because the manager is shared with the other tests.
                        threads.Value = 5;
                    }
                }
            });
        }

        [Fact]
        public void PhotoFormsCreateAnAlbumUploadByFtpAndRegisterThePictures()
        {
            string red = Path.Combine(work, "Red roses.png");
            string green = Path.Combine(work, "green.png");
            string blue = Path.Combine(work, "blue.png");
            string notPicture = Path.Combine(work, "notes.png");
            File.WriteAllBytes(red, Picture(Color.Red));
            File.WriteAllBytes(green, Picture(Color.Green));
            File.WriteAllBytes(blue, Picture(Color.Blue));
            File.WriteAllText(notPicture, "not a picture");
            // Formatted as the date part of the upload path checked below.
            string today = DateTime.Today.ToString("yyyy-MM-dd");
            OnUiThread(() =>
            {
                using (Dialogs dialogs = new Dialogs { AlbumName = "Holiday" })
                {
                    // The photo window's form: helpers and a callback from the caller.
                    FtpHelper ftpHelper = new FtpHelper();
                    // Connects with the FTP values the constructor wrote into the settings.
                    Assert.True(ftpHelper.Connect(NetUtility.GetQueryValue("FtpServer"), NetUtility.GetQueryValue("FtpName"), NetUtility.GetQueryValue("FtpPws")));
                    List<string> reports = new List<string>();
                    ImageCardListForm cards = new ImageCardListForm(new ServiceHelper(), ftpHelper, (sender, success, albumId) => reports.Add(success + " " + albumId));
                    cards.Show();
                    cards.LoadImage(new List<string> { red, green });
                    ComboBox albums = Find<ComboBox>(cards, "cbbWebCategory");
                    // The fresh service has no albums yet.
                    Assert.Empty(albums.Items);

                    // Dialogs fills the name Holiday and picks type index 1. The service then
                    // holds one album with id 1, and the list selects it.
                    Click(Find<Control>(cards, "ndBtnCreateCategory"));
                    Assert.Single(albums.Items);
                    Assert.Equal(1, Convert.ToInt32(albums.SelectedValue));
                    Assert.Equal(new object[] { "Holiday", 1 }, new[] { service.Albums.Rows[0]["Name"], service.Albums.Rows[0]["Type"] });

                    Click(Find<Control>(cards, "btn_Upload"));
                    // The upload callback reports success once, for album 1.
                    Assert.Equal(new[] { "True 1" }, reports);
                    Assert.Equal(string.Format(resource.GetString("Photos.Message.UploadPhotoSuccess"), 2), dialogs.Messages.Last());
                    // Picture names are the file names without extension, in the order they were
                    // loaded.
                    Assert.Equal(new[] { "Red roses", "green" }, service.Pictures.Rows.Cast<DataRow>().Select(r => (string)r["name"]));
                    foreach (DataRow row in service.Pictures.Rows)
                    {
                        // upload/<album date>/<album id / 100>/<album id>/<guid>.png
                        string address = (string)row["address"];
                        // For album id 1, 1 / 100 is 0, which gives "/0/1/" after the date.
                        Assert.StartsWith("upload/" + today + "/0/1/", address);
                        Assert.Equal("1", row["albumid"]);
                        // The bytes stored on the FTP server must equal the local file with the
                        // same name.
                        byte[] sent = File.ReadAllBytes(Path.Combine(ftp.Root, address));
                        Assert.Equal(File.ReadAllBytes((string)row["name"] == "green" ? green : red), sent);
                    }

                    // Cancel reports failure with album -1.
                    Click(Find<Control>(cards, "ndBtnCancel"));
                    Assert.Equal("False -1", reports.Last());
                    cards.Close();

                    // The second form connects by the settings itself and skips what isn't a picture.
                    ImageUploadListForm upload = new ImageUploadListForm(new ServiceHelper(), new List<string> { blue, notPicture });
                    upload.Show();
                    Application.DoEvents();
                    // Only the blue picture gets an entry, and the text file named .png is
                    // skipped.
                    Assert.Single(Find<FlowLayoutPanel>(upload, "flp_Content").Controls.Cast<Control>());
                    Assert.Equal("Holiday", ((DataRowView)Find<ComboBox>(upload, "cbbWebCategory").SelectedItem)["Name"]);
                    // DoUpload is private and is invoked by reflection. It returns true when the
                    // upload succeeds.
                    Assert.True((bool)upload.GetType().GetMethod("DoUpload", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(upload, null));
                    // The third row follows the two pictures uploaded by the first form.
                    DataRow last = service.Pictures.Rows[2];
                    Assert.Equal("blue", last["name"]);
                    Assert.Equal(File.ReadAllBytes(blue), File.ReadAllBytes(Path.Combine(ftp.Root, (string)last["address"])));
                    upload.Close();
                }
            });
        }

        [Fact]
        public void MusicBoxOpensFromTheListenCommandAndDownloadsTheSong()
        {
            byte[] song = Publish("music.example", "songs/sea77.mp3", Encoding.ASCII.GetBytes("ID3 sea song"));
            string saved = Folder.TempFolder + "刘德华_忘情水.mp3";
            // Removed first, so the later Exists check reflects this run only.
            File.Delete(saved);
            OnUiThread(() =>
            {
                using (Form main = new Form())
                {
                    WebCmdHandler handler = StartWatcher(main);
                    MusicBox box = null;
                    try
                    {
                        DropCommand("at=02&i=刘德华@Best@忘情水&u=m?tn=baidump3&word={NE}+{SE}&s=tok");
                        // Assigned inside the lambda, so box refers to the form once it opens and
                        // can be closed in finally.
                        Until(() => (box = Application.OpenForms.OfType<MusicBox>().FirstOrDefault()) != null);
                        // {NE} and {SE}: title and singer URL-encoded in GB2312.
                        Assert.Equal(NetUtility.BDUrl + "m?tn=baidump3&word=%cd%fc%c7%e9%cb%ae+%c1%f5%b5%c2%bb%aa", Field(box, "Url"));

                        // Mono's WebBrowser has no engine, so the page's #song_url link, which
                        // DocumentCompleted reads, is given here.
                        box.GetType().GetField("mp3url", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(box, "http://music.example/songs/sea77.mp3");
                        // A file with the name the save dialog proposes, so saving must confirm an
                        // overwrite.
                        File.WriteAllText(Path.Combine(work, "刘德华-忘情水.mp3"), "older song");
                        using (new Dialogs())
                        using (SaveInto(work))
                        {
                            // Clicked inside the using block, so both timers are alive while the
                            // modal save dialog and overwrite box are up, and they stop
                            // afterwards.
                            Click(Find<Control>(box, "ndBtnDownload"));
                        }
                        Assert.Equal(song, File.ReadAllBytes(Path.Combine(work, "刘德华-忘情水.mp3")));
                        // A copy is also kept in the program's temp folder, named with an
                        // underscore.
                        Assert.True(File.Exists(saved));
                        // The history row holds title, singer, album.
                        Assert.Equal(new object[] { "忘情水", "刘德华", "Best" }, service.MusicHistory.Rows[0].ItemArray);
                    }
                    finally
                    {
                        handler.StopWatch();
                        if (box != null)
                        {
                            box.Close();
                        }
                        File.Delete(saved);
                    }
                }
            });
        }

        /// <summary>
        /// Answers the next save dialog with the name it proposes, in the folder given.
        /// </summary>
        private static System.Windows.Forms.Timer SaveInto(string folder)
        {
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 };
            timer.Tick += delegate
            {
                // Found by type name among the visible open forms.
                Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.GetType().Name == "DialogForm");
                if (dialog != null)
                {
                    // Stopped first, so the dialog is answered only once.
                    timer.Stop();
                    // The form's private owner field holds the FileDialog that opened it.
                    object owner = Field(dialog, "owner");
                    ComboBox name = (ComboBox)typeof(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
                    // The proposed name gets the folder in front of it, so the file lands in that
                    // folder under its proposed name.
                    name.Text = Path.Combine(folder, name.Text);
                    ((Button)typeof(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner)).PerformClick();
                }
            };
            timer.Start();
            // Returned, so the caller's using block disposes the timer.
            return timer;
        }

        [Fact]
        public void SetAsRingPutsTheSongOnThePhoneThroughThePlugIn()
        {
            byte[] song = Publish("music.example", "songs/bells.mp3", Encoding.ASCII.GetBytes("ID3 bells"));
            string phone = PlugPhone();
            // MusicBox loads RingtoneMaker_Entry from Dlls\RingtoneMaker.dll, where the program's build puts it.
            Directory.CreateDirectory(Folder.DllsFolder);
            // Copied into the plug-in folder before the UI body runs, and removed after it.
            File.Copy(Folder.AppFolder + "RingtoneMaker.dll", Folder.DllsFolder + "RingtoneMaker.dll", true);
            OnUiThread(() =>
            {
                using (Dialogs dialogs = new Dialogs())
                using (MusicBox box = new MusicBox(new ServiceHelper(), "http://music.example/", "Bells", "Best", "Evening"))
                {
                    box.Show();
                    // No WebBrowser engine under Mono: the page's song link is given here.
                    box.GetType().GetField("mp3url", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(box, "http://music.example/songs/bells.mp3");
                    // The assertions follow the click directly with no polling, so the ring must
                    // be on the phone by the time the click returns.
                    Click(Find<Control>(box, "ndBtnSetRing"));
                    Assert.Equal(song, File.ReadAllBytes(Path.Combine(phone, "files", "Storage Card", "My Documents", "Bells_Evening.mp3")));
                    // The success message shows the path on the phone, in backslash form.
                    Assert.Equal(string.Format(resource.GetString("RingtoneMaker.Message.Success"), @"\Storage Card\My Documents\Bells_Evening.mp3"), dialogs.Messages.Single());
                }
            });
            // Runs after OnUiThread returns, removing the plug-in copy and the temp file named
            // after the ring.
            File.Delete(Folder.DllsFolder + "RingtoneMaker.dll");
            File.Delete(Folder.TempFolder + "Bells_Evening.mp3");
        }
    }
}
