/*
 * Exercises UILibrary's wallpaper, e-book, RSS and resource shop login forms against a fresh phone
 * copy and a local WebServer. The server's root is under a GUID-named work folder, and its Port is
 * written into Settings.ini as NetServices BaseUrl. Settings.ini and RssFeeds.txt are shared
 * application files, so the constructor saves their contents and Dispose puts them back, or
 * deletes a file that did not exist before. Local maps device paths onto the phone copy so tests
 * can check what was written to the phone. Non-public form methods are reached through Call.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using PriviZo.SDK.Utility;
using ResourceDll;
using selmevio.ndWin32;
using SolvaVel.UILibrary.Books;
using SolvaVel.UILibrary.RssUtility;
using SolvaVel.UILibrary.UIForm;
using Stubs.Web;
using WindowsCommon;
using WindowsCommon.Files;
using WindowsMobile;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// The media forms of UILibrary (wallpaper, e-books, RSS, resource shop sign-in) as the main
    /// window opens them, over a fresh copy of the sample phone and the web stand-in. Everything
    /// runs on the test thread; modal windows are answered by a timer (see Answering).
    /// </summary>
    public class UILibraryMediaTests : IDisposable
    {
        /// <summary>
        /// Folder returned by SyncTests.NewPhone; Local resolves device paths under its "files"
        /// folder.
        /// </summary>
        private readonly string phone;
        /// <summary>
        /// Holds the generated picture, books added from the PC and the web root under "web";
        /// Dispose deletes it recursively.
        /// </summary>
        private readonly string work = Path.Combine(Path.GetTempPath(), "media-" + Guid.NewGuid().ToString("N"));
        private readonly WebServer web;
        /// <summary>
        /// Lives in the application folder, not per test, which is why its contents are saved and
        /// restored.
        /// </summary>
        private readonly string settingsFile = Folder.AppFolder + "Settings.ini";
        private readonly string feedsFile = Folder.DataFolder + "RssFeeds.txt";
        /// <summary>
        /// Null when the file was absent, so Dispose only deletes it instead of writing it back.
        /// </summary>
        private readonly string savedSettings;
        private readonly string savedFeeds;
        private readonly List<string> messages = new List<string>();
        private readonly List<Form> forms = new List<Form>();

        public UILibraryMediaTests()
        {
            phone = SyncTests.NewPhone();
            Directory.CreateDirectory(work);
            web = new WebServer(Path.Combine(work, "web"));
            NetServicesHandler.Register(web);
            // Each URL the tests build uses web.Port rather than a fixed number.
            web.Start(0);
            savedSettings = File.Exists(settingsFile) ? File.ReadAllText(settingsFile) : null;
            savedFeeds = File.Exists(feedsFile) ? File.ReadAllText(feedsFile) : null;
            // The RSS form starts with no kept feeds, so the RSS test can expect exactly one line
            // after adding a feed.
            File.Delete(feedsFile);
            // Points the service calls at the local server.
            IniClass.SetIniSectionKey("NetServices", "BaseUrl", "http://127.0.0.1:" + web.Port + "/", settingsFile);
        }

        public void Dispose()
        {
            // The reader opened by Read is not in forms, so open NDZReaderForm windows are added;
            // ToArray snapshots the sequence before disposing changes OpenForms.
            foreach (Form form in forms.Concat(Application.OpenForms.OfType<NDZReaderForm>()).ToArray())
                form.Dispose();
            Application.DoEvents();
            web.Stop();
            File.Delete(settingsFile);
            if (savedSettings != null)
                File.WriteAllText(settingsFile, savedSettings);
            File.Delete(feedsFile);
            if (savedFeeds != null)
                File.WriteAllText(feedsFile, savedFeeds);
            Directory.Delete(phone, true);
            Directory.Delete(work, true);
        }

        #region helpers

        private static string Text(string key)
        {
            return Resource.GetInstance().GetString(key);
        }

        private string Local(string devicePath)
        {
            // Trims the leading and trailing backslashes and swaps separators, e.g. @"My
            // Documents\91Mobile\Book\x.txt" becomes phone/files/My Documents/91Mobile/Book/x.txt.
            return Path.Combine(phone, "files", devicePath.Trim('\\').Replace('\\', Path.DirectorySeparatorChar));
        }

        private T Open<T>(T form) where T : Form
        {
            // Adding the form before Show lets Dispose release it even if showing throws; DoEvents
            // lets Load run first.
            forms.Add(form);
            form.Show();
            Application.DoEvents();
            return form;
        }

        private static void Call(object target, string method, params object[] args)
        {
            // The method is found by the runtime types of the arguments, so each argument must be
            // non-null and of the exact parameter type.
            target.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance, null, args.Select(a => a.GetType()).ToArray(), null).Invoke(target, args);
        }

        private string Picture(int width, int height)
        {
            // The same file name is used on every call, so a later picture overwrites an earlier
            // one.
            string file = Path.Combine(work, "picture.png");
            using (Bitmap bitmap = new Bitmap(width, height))
            {
                using (Graphics g = Graphics.FromImage(bitmap))
                    g.Clear(Color.Red);
                bitmap.Save(file, ImageFormat.Png);
            }
            return file;
        }

        /// <summary>The picture on the phone's Today screen: its size and the colour at its middle.</summary>
        private string TodayPicture()
        {
            using (Image image = Image.FromFile(Local(SolvaVel.UILibrary.Wallpaper.Wallpaper.TodayPicture)))
            using (Bitmap bitmap = new Bitmap(image))
            {
                Color c = bitmap.GetPixel(bitmap.Width / 2, bitmap.Height / 2);
                // The result is the size plus " red" or " other", e.g. "240x268 red" for a
                // red-filled image fitted to the screen.
                return bitmap.Width + "x" + bitmap.Height + (c.R > 200 && c.G < 60 && c.B < 60 ? " red" : " other");
            }
        }

        #endregion

        [Fact]
        public void WallpaperSetsThePictureFittedToTheTodayScreen()
        {
            SolvaVel.UILibrary.Wallpaper.Wallpaper form = Open(new SolvaVel.UILibrary.Wallpaper.Wallpaper());
            // The set button stays disabled until a picture is loaded.
            Assert.False(Find<Control>(form, "btnSetWallpaper").Enabled);
            Call(form, "LoadPicture", Picture(100, 50));
            Assert.True(Find<Control>(form, "btnSetWallpaper").Enabled);

            // A null dialog action: only the message box text is collected.
            Answering(messages, null, () => Click(Find<Control>(form, "btnSetWallpaper")));

            // 240x320 less the title bar and the menu bar (26 each) of the sample phone.
            Assert.Equal("240x268 red", TodayPicture());

            // Without a phone it only says so.
            File.Delete(Local(SolvaVel.UILibrary.Wallpaper.Wallpaper.TodayPicture));
            Stubs.Phone.Phone.Plug(false);
            Answering(messages, null, () => Click(Find<Control>(form, "btnSetWallpaper")));
            Assert.False(File.Exists(Local(SolvaVel.UILibrary.Wallpaper.Wallpaper.TodayPicture)));
            // The success message from the first attempt, then the disconnected message from the
            // second.
            Assert.Equal(new[] { Text("Wallpaper.Message.Success"), Text("Main.DisConnect") }, messages);
        }

        [Fact]
        public void BookFormListsTheBookFolderAndHistoryAndOpensABook()
        {
            BookForm form = Open(new BookForm());
            ListView books = Find<ListView>(form, "lvBooks");
            // Books in subfolders of the book folder are listed with their relative path.
            Assert.Equal(new[] { "RssNews\\today.txt", "Harbour Town.txt" }, books.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray());
            ListViewItem history = Find<ListView>(form, "lvHistory").Items.Cast<ListViewItem>().Single();
            // The history row holds the lower-case file name, the opening text and the time it was
            // read.
            Assert.Equal(new[] { "harbour town.txt", "It was a quiet morning", "2010-03-02 22:10" }, history.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text).ToArray());

            // Reading the selected book opens it in the reader.
            books.Items[1].Selected = true;
            Click(Find<Control>(form, "btnRead"));
            NDZReaderForm reader = null;
            // The assignment inside the condition keeps the reader window found once Until
            // returns.
            Until(() => (reader = Application.OpenForms.OfType<NDZReaderForm>().FirstOrDefault()) != null);
            Assert.Contains("It was a quiet morning in the harbour town.", Find<RichTextBoxEx>(reader, "txtReader").Text);
        }

        [Fact]
        public void BookFormAddsBooksFromThePcAndDeletesThem()
        {
            string book = Path.Combine(work, "Sea Story.txt");
            File.WriteAllText(book, "Waves.");
            BookForm form = Open(new BookForm());
            ListView books = Find<ListView>(form, "lvBooks");

            // The string[] is wrapped in object[] so params passes it as one argument and Call
            // resolves a string[] parameter.
            Call(form, "AddBooks", new object[] { new[] { book } });
            // Adding copies the file into the phone's book folder unchanged.
            Assert.Equal("Waves.", File.ReadAllText(Local(@"My Documents\91Mobile\Book\Sea Story.txt")));
            Assert.Contains("Sea Story.txt", books.Items.Cast<ListViewItem>().Select(i => i.Text));

            books.Items.Cast<ListViewItem>().First(i => i.Text == "Sea Story.txt").Selected = true;
            Answering(messages, null, () => Click(Find<Control>(form, "btnDelete")));
            // The delete asks for confirmation first, and Answering answers it.
            Assert.Equal(new[] { Text("Common.Message.DeleteConfirm") }, messages);
            Assert.False(File.Exists(Local(@"My Documents\91Mobile\Book\Sea Story.txt")));
            Assert.DoesNotContain("Sea Story.txt", books.Items.Cast<ListViewItem>().Select(i => i.Text));
        }

        [Fact]
        public void RssFormReadsAFeedAndSendsItsNewsToThePhone()
        {
            // The feed file is written under work/web/localhost/rss and fetched below as
            // /rss/news.xml on 127.0.0.1.
            string feed = Path.Combine(work, "web", "localhost", "rss", "news.xml");
            Directory.CreateDirectory(Path.GetDirectoryName(feed));
            // The first description is escaped twice: XML decoding gives "<p>All boats are &amp;
            // back.</p>", and the expected content shows the tags stripped and &amp; turned into
            // "&".
            File.WriteAllText(feed, "<?xml version=\"1.0\" encoding=\"utf-8\"?><rss version=\"2.0\"><channel><title>Harbour News</title>"
                + "<item><title>Boats return</title><link>http://news.example/1</link><pubDate>Tue, 02 Mar 2010 08:00:00 GMT</pubDate>"
                + "<description>&lt;p&gt;All boats are &amp;amp; back.&lt;/p&gt;</description></item>"
                + "<item><title>Storm ahead</title><link>http://news.example/2</link><description>Rain tonight.</description></item></channel></rss>");
            string url = "http://127.0.0.1:" + web.Port + "/rss/news.xml";

            RssForm form = Open(new RssForm(MyPCSuite.MyPhone));
            Find<TextBox>(form, "txtUrl").Text = url;
            Click(Find<Control>(form, "btnAdd"));

            // The feed is read at once and listed under its channel's title, and kept for next time.
            ListBox feeds = Find<ListBox>(form, "lstFeeds");
            Assert.Equal("Harbour News", feeds.SelectedItem.ToString());
            // The feed is kept as the URL, a tab, then the channel title.
            Assert.Equal(new[] { url + "\tHarbour News" }, File.ReadAllLines(feedsFile));
            ListView items = Find<ListView>(form, "lvItems");
            Assert.Equal(new[] { "Boats return", "Storm ahead" }, items.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray());
            items.Items[0].Selected = true;
            Application.DoEvents();
            // The content joins the title, pubDate, text and link with CRLF.
            Assert.Equal("Boats return\r\nTue, 02 Mar 2010 08:00:00 GMT\r\nAll boats are & back.\r\nhttp://news.example/1", Find<TextBox>(form, "txtContent").Text);

            Answering(messages, null, () => Click(Find<Control>(form, "btnSendToPhone")));
            Assert.Equal(new[] { Text("Rss.Message.SendSuccess") }, messages);
            // The news file is named after the channel and written to the RssNews folder under the
            // phone's book folder.
            string news = File.ReadAllText(Local(@"My Documents\91Mobile\Book\RssNews\Harbour News.txt"));
            Assert.StartsWith("Harbour News\r\n\r\nBoats return\r\n", news);
            // An item without pubDate is written as title, blank line, description, then link.
            Assert.Contains("Storm ahead\r\n\r\nRain tonight.\r\nhttp://news.example/2", news);

            // A second window starts with the kept feed.
            form.Dispose();
            RssForm again = Open(new RssForm(MyPCSuite.MyPhone));
            Assert.Equal(new[] { "Harbour News" }, Find<ListBox>(again, "lstFeeds").Items.Cast<object>().Select(o => o.ToString()).ToArray());
        }

        [Fact]
        public void RssFormSaysWhenAFeedCannotBeRead()
        {
            RssForm form = Open(new RssForm(MyPCSuite.MyPhone));
            Find<TextBox>(form, "txtUrl").Text = "http://127.0.0.1:" + web.Port + "/rss/missing.xml";
            Answering(messages, null, () => Click(Find<Control>(form, "btnAdd")));
            // The failure text starts with the resource message; StartsWith allows detail appended
            // after it.
            Assert.StartsWith(Text("Rss.Message.FetchFail"), messages.Single());
            Assert.Empty(Find<ListView>(form, "lvItems").Items);
            // With no items loaded, sending stays disabled.
            Assert.False(Find<Control>(form, "btnSendToPhone").Enabled);
        }

        [Fact]
        public void ResShopSignInShowsTheServicesRefusalAndStaysSignedOut()
        {
            // Account.IsLogin is static, so it is reset before the test to make the final check
            // meaningful.
            Account.IsLogin = false;
            DialogResult result = DialogResult.None;
            bool openAfterRefusal = false;
            // The using block disposes the login form once ShowDialog returns.
            using (ResShopLoginForm form = new ResShopLoginForm())
            {
                Answering(messages, login =>
                {
                    // Nothing typed: asks for both; then the service refuses the user.
                    Click(Find<Control>(login, "btnOK"));
                    Find<TextBox>(login, "txtUser").Text = "alex";
                    Find<TextBox>(login, "txtPassword").Text = "secret";
                    Click(Find<Control>(login, "btnOK"));
                    // Captured before Cancel: the form must still be showing after the refusal.
                    openAfterRefusal = login.Visible;
                    Click(Find<Control>(login, "btnCancel"));
                }, () => result = form.ShowDialog());
            }
            Assert.True(openAfterRefusal);
            // Cancel closes the dialog with DialogResult.Cancel.
            Assert.Equal(DialogResult.Cancel, result);
            // The empty-fields message from the first OK, then the refusal message from the
            // second.
            Assert.Equal(new[] { Text("Login.Message.Empty"), Text("Application.Message.LoginFail") }, messages);
            Assert.False(Account.IsLogin);
        }
    }
}
