/*
 * xUnit tests that drive the bookmark window through reflection and simulated events, then check
 * both what the window shows and the files on the phone copy or in the PC favourites folder. The
 * constructor builds a fresh phone folder and a temporary favourites folder, then opens the
 * window. Dispose closes the window and deletes both folders. xUnit creates a new instance for
 * each test, so no test sees another's files. Dialogs and message boxes raised during an action
 * are handled through Answering: a callback fills each dialog, and the text of each message box is
 * recorded in messages.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using selmevio.iPhone.PcSuite;
using selmevio.iPhone.PcSuite.ndBookMark;
using selmevio.ndWin32;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// The bookmark manager (010 BookMarkForm) as the main window opens it, over a fresh copy of
    /// the sample phone, whose favourites (\Windows\Favorites) are Portal.url and
    /// News\Mobile News.url. The PC's favourites folder is PCSUITE_FAVORITES. Modal windows are
    /// answered by a timer (Answering).
    /// </summary>
    public class PcSuiteBookmarkTests : IDisposable
    {
        /// <summary>
        /// Reaches non-public instance members such as the window's menu-item fields and the
        /// protected OnDragDrop and OnMouseDoubleClick.
        /// </summary>
        private const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Instance;
        private readonly string phone;
        private readonly string favorites;
        /// <summary>
        /// Gets the text of every message box shown during an Answering call; tests expect it to be
        /// empty or to hold exactly the expected texts.
        /// </summary>
        private readonly List<string> messages = new List<string>();
        private readonly BookMarkForm form;
        private readonly TreeView tree;
        private readonly ListView list;

        public PcSuiteBookmarkTests()
        {
            // Gives a per-test copy of the sample phone, which Dispose deletes recursively.
            phone = SyncTests.NewPhone();
            // The "N" format gives 32 hex digits without hyphens, so each instance gets its own
            // folder name.
            favorites = Path.Combine(Path.GetTempPath(), "wmfav-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(favorites);
            // Set before the window is created; the import and export tests expect the window to
            // use this folder.
            Environment.SetEnvironmentVariable("PCSUITE_FAVORITES", favorites);
            form = new BookMarkForm();
            form.Show();
            // Processes pending messages so the tree and list are filled before any test reads
            // them.
            Application.DoEvents();
            tree = Find<TreeView>(form, "tvBookMark");
            list = Find<ListView>(form, "lvBookmarks");
        }

        public void Dispose()
        {
            form.Close();
            form.Dispose();
            // The folders are deleted only after the window is closed and its remaining messages
            // processed.
            Application.DoEvents();
            Directory.Delete(phone, true);
            Directory.Delete(favorites, true);
        }

        private static string Text(string key)
        {
            // Looks up the application's localized strings, so assertions do not depend on the
            // interface language.
            return Resource.GetInstance().GetString(key);
        }

        private string Local(string devicePath)
        {
            // Maps a phone path onto the copy's files. For example, @"Daily\Mobile News.url"
            // becomes phone/files/Windows/Favorites/Daily/Mobile News.url where the separator is
            // '/'.
            return Path.Combine(phone, "files", "Windows", "Favorites", devicePath.Replace('\\', Path.DirectorySeparatorChar));
        }

        private void Menu(string item)
        {
            ((ToolStripItem)typeof(BookMarkForm).GetField(item, Private).GetValue(form)).PerformClick();
            Application.DoEvents();
        }

        private string[] Rows()
        {
            // Returns row texts in display order; tests compare whole arrays, so order matters.
            return list.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
        }

        private ListViewItem Row(string text)
        {
            // First throws if no row has this text; with duplicate titles, it picks the first.
            return list.Items.Cast<ListViewItem>().First(i => i.Text == text);
        }

        private void Select(params string[] rows)
        {
            // Sets Selected on every row, so rows not named are deselected.
            foreach (ListViewItem item in list.Items)
                item.Selected = rows.Contains(item.Text);
        }

        private static string Url(string file)
        {
            return File.ReadAllLines(file).Single(l => l.StartsWith("URL=")).Substring(4);
        }

        /// <summary>Fills the add/edit dialog's visible fields and presses OK.</summary>
        private static Action<Form> Fill(params string[] fieldsAndValues)
        {
            return dialog =>
            {
                // Arguments come in name/value pairs, so Fill("txtFolderName", "Work") sets one
                // field.
                for (int i = 0; i < fieldsAndValues.Length; i += 2)
                    Find<Control>(dialog, fieldsAndValues[i]).Text = fieldsAndValues[i + 1];
                Click(Find<Control>(dialog, "btnOK"));
            };
        }

        /// <summary>Drops rows of the list (their ids, "`"-separated as the list drags them) on a control's point.</summary>
        private void Drop(Control target, Point point, params string[] rows)
        {
            // Each row's Tag (its id) is followed by a backtick, so rows tagged a and b give
            // "a`b`".
            string data = string.Concat(rows.Select(r => Row(r).Tag + "`"));
            // DragEventArgs carries screen coordinates, so the control-relative point is converted
            // first.
            Point screen = target.PointToScreen(point);
            // Calls the handler directly instead of running a real drag loop: no keys are held,
            // all effects are allowed, and the effect is Copy.
            typeof(Control).GetMethod("OnDragDrop", Private).Invoke(target, new object[] { new DragEventArgs(new DataObject(data), 0, screen.X, screen.Y, DragDropEffects.All, DragDropEffects.Copy) });
            Application.DoEvents();
        }

        [Fact]
        public void TreeShowsTheFoldersAndListTheSelectedFolder()
        {
            Assert.Equal(Text("BookMark.Text"), form.Text);
            // Assert.Single fails unless the tree has exactly one top-level node, and returns that
            // node.
            TreeNode root = Assert.Single(tree.Nodes.Cast<TreeNode>());
            Assert.Equal(Text("BookMark.TreeNode.IeMark"), root.Text);
            Assert.Equal(new[] { "News" }, root.Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray());
            Assert.Same(root, tree.SelectedNode);
            Assert.Equal(new[] { "News", "Portal" }, Rows());
            Assert.Equal(9, Row("News").ImageIndex);
            Assert.Equal(3, Row("Portal").ImageIndex);

            // Selecting the subfolder node refills the list with that folder's contents.
            tree.SelectedNode = root.Nodes[0];
            Application.DoEvents();
            Assert.Equal(new[] { "Mobile News" }, Rows());
        }

        [Fact]
        public void NewBookmarkAndFolderAreWrittenToThePhone()
        {
            // The menu click opens the add dialog; Fill enters a title and address and presses OK.
            Answering(messages, Fill("txtTitle", "Weather", "txtUrl", "http://weather.example/"), () => Menu("tsmiCreateBookMarke"));
            Assert.Equal("http://weather.example/", Url(Local("Weather.url")));
            Assert.Equal(new[] { "News", "Portal", "Weather" }, Rows());
            Assert.True(Row("Weather").Selected);

            // The folder is created in the root folder, which is still selected, so it appears
            // both in the tree and in the list.
            Answering(messages, Fill("txtFolderName", "Work"), () => Menu("tsmiCreateFolder"));
            Assert.True(Directory.Exists(Local("Work")));
            Assert.Equal(new[] { "News", "Work" }, tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray());
            Assert.Contains("Work", Rows());
            Assert.Empty(messages);
        }

        [Fact]
        public void EditRenamesTheBookmarkAndRewritesItsAddress()
        {
            Select("Portal");
            string title = null, url = null;
            // Captures the dialog's prefilled values before overwriting them, to prove the edit
            // dialog opens with the bookmark's current data.
            Answering(messages, dialog =>
            {
                title = Find<Control>(dialog, "txtTitle").Text;
                url = Find<Control>(dialog, "txtUrl").Text;
                Fill("txtTitle", "Home", "txtUrl", "http://home.example/")(dialog);
            }, () => Click(Find<Control>(form, "btnEdit")));
            Assert.Equal("Portal", title);
            Assert.Equal("http://portal.example/", url);
            // The rename replaces the old file rather than adding a second one.
            Assert.False(File.Exists(Local("Portal.url")));
            Assert.Equal("http://home.example/", Url(Local("Home.url")));
            Assert.Equal(new[] { "News", "Home" }, Rows());
        }

        [Fact]
        public void DeleteRemovesTheSelectedEntryAfterAsking()
        {
            Select("News");
            // With no dialog callback, only the confirmation text is recorded. The folder being
            // gone afterwards shows that the confirmation was accepted.
            Answering(messages, null, () => Click(Find<Control>(form, "btnDelete")));
            Assert.Equal(new[] { Text("Common.Message.DeleteConfirm") }, messages);
            Assert.False(Directory.Exists(Local("News")));
            Assert.True(File.Exists(Local("Portal.url")));
            Assert.Equal(new[] { "Portal" }, Rows());
            // Deleting a folder also removes its tree node.
            Assert.Empty(tree.Nodes[0].Nodes);
        }

        [Fact]
        public void DroppingABookmarkOnAFolderMovesItThere()
        {
            Rectangle news = Row("News").Bounds;
            // Targets a point 5 pixels in from the left edge of the News row and at its vertical
            // middle, so the drop lands on that row.
            Drop(list, new Point(news.X + 5, news.Y + news.Height / 2), "Portal");
            Assert.False(File.Exists(Local("Portal.url")));
            Assert.Equal("http://portal.example/", Url(Local(@"News\Portal.url")));
            Assert.Equal(new[] { "News" }, Rows());

            tree.SelectedNode = tree.Nodes[0].Nodes[0];
            Application.DoEvents();
            // The moved bookmark now appears inside News, next to the bookmark already there.
            Assert.Equal(new[] { "Mobile News", "Portal" }, Rows());
        }

        [Fact]
        public void DoubleClickOpensAFolderOrTheBookmarksAddress()
        {
            // OnMouseDoubleClick is protected, so it is invoked through reflection with a
            // two-click left-button event.
            MethodInfo doubleClick = typeof(Control).GetMethod("OnMouseDoubleClick", Private);
            Select("News");
            doubleClick.Invoke(list, new object[] { new MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0) });
            Application.DoEvents();
            // Double-clicking a folder row selects that folder's tree node.
            Assert.Equal("News", tree.SelectedNode.Text);
            Assert.Equal(new[] { "Mobile News" }, Rows());

            // A bookmark's address is read from its file on the phone and started (the PC's browser).
            Select("Mobile News");
            doubleClick.Invoke(list, new object[] { new MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0) });
            // Reads the private book field to check the address that the window resolves from the
            // row's id.
            BookMarkManage book = (BookMarkManage)typeof(BookMarkForm).GetField("book", Private).GetValue(form);
            Assert.Equal("http://mobile.example/news/", book.getNode((string)Row("Mobile News").Tag).URLString);
        }

        [Fact]
        public void SearchListsTheMatchingTitlesOfTheFolder()
        {
            PriviZo.Windows.Controls.ndSearch search = Find<PriviZo.Windows.Controls.ndSearch>(form, "ndtxtSearch");
            // "PORT" matches "Portal", so the search ignores case. The list is updated
            // asynchronously, so the test polls with Until.
            search.Text = "PORT";
            Until(() => Rows().Length == 1);
            Assert.Equal(new[] { "Portal" }, Rows());
            search.Text = string.Empty;
            // Clearing the search restores both rows of the root folder.
            Until(() => Rows().Length == 2);
        }

        [Fact]
        public void ImportCopiesThePcFavoritesToThePhone()
        {
            Directory.CreateDirectory(Path.Combine(favorites, "Tools"));
            // Shortcuts are written in the INI form with a URL= line, which Url later reads back.
            File.WriteAllText(Path.Combine(favorites, "Maps.url"), "[InternetShortcut]\r\nURL=http://maps.example/\r\n");
            File.WriteAllText(Path.Combine(favorites, "Tools", "Dictionary.url"), "[InternetShortcut]\r\nURL=http://dict.example/\r\n");
            string[] shown = null;
            Answering(messages, dialog =>
            {
                TreeView folders = Find<TreeView>(dialog, "tvFolder");
                // The dialog lists the PC's folders before its shortcuts, even though "Maps" sorts
                // before "Tools".
                shown = folders.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray();
                // Checking the root node selects the whole PC tree for import.
                folders.Nodes[0].Checked = true;
                Click(Find<Control>(dialog, "btnOK"));
            }, () => Menu("tsmiImport"));

            Assert.Equal(new[] { "Tools", "Maps" }, shown);
            // Everything imported goes under one folder whose name comes from the resources, with
            // its subfolders kept.
            string imported = Text("Bookmark.IEfolder");
            Assert.Equal("http://maps.example/", Url(Local(imported + @"\Maps.url")));
            Assert.Equal("http://dict.example/", Url(Local(imported + @"\Tools\Dictionary.url")));
            Assert.Equal(new[] { "News", imported }, tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray());
            Assert.Equal(new[] { "Tools" }, tree.Nodes[0].Nodes[1].Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray());
        }

        [Fact]
        public void ExportCopiesThePhoneBookmarksToThePcFavorites()
        {
            // The export then shows the folder with explorer.exe, the stand-in in stubs/explorer.
            string path = Environment.GetEnvironmentVariable("PATH");
            // Puts the stubs explorer folder first on the ":"-separated search path, so that copy
            // is the one started.
            Environment.SetEnvironmentVariable("PATH", Path.Combine(StubsFolder(), "explorer") + ":" + path);
            Answering(messages, dialog =>
            {
                TreeView folders = Find<TreeView>(dialog, "tvFolder");
                folders.Nodes[0].Checked = true;
                Click(Find<Control>(dialog, "btnOK"));
            }, () => Menu("tsmiExport"));

            Environment.SetEnvironmentVariable("PATH", path);
            // The export writes into a folder named after the root tree node, keeping the phone's
            // subfolders.
            string exported = Path.Combine(favorites, Text("BookMark.TreeNode.IeMark"));
            Assert.Equal("http://portal.example/", Url(Path.Combine(exported, "Portal.url")));
            Assert.Equal("http://mobile.example/news/", Url(Path.Combine(exported, "News", "Mobile News.url")));
        }

        [Fact]
        public void RenamingAFolderKeepsItsBookmarksReachable()
        {
            Select("News");
            // Editing a selected folder opens the folder-name dialog, and the rename moves the
            // folder together with its bookmarks.
            Answering(messages, Fill("txtFolderName", "Daily"), () => Click(Find<Control>(form, "btnEdit")));
            Assert.True(File.Exists(Local(@"Daily\Mobile News.url")));
            Assert.Equal("Daily", tree.Nodes[0].Nodes[0].Text);

            // Reselects the renamed node so that its contents are listed.
            tree.SelectedNode = tree.Nodes[0].Nodes[0];
            Application.DoEvents();
            Select("Mobile News");
            string url = null;
            Answering(messages, dialog =>
            {
                url = Find<Control>(dialog, "txtUrl").Text;
                Fill("txtUrl", "http://daily.example/")(dialog);
            }, () => Click(Find<Control>(form, "btnEdit")));
            // The edit dialog still reads the old address through the renamed folder, so the
            // bookmark's path was updated.
            Assert.Equal("http://mobile.example/news/", url);
            Assert.Equal("http://daily.example/", Url(Local(@"Daily\Mobile News.url")));
        }

        [Fact]
        public void DroppingAFolderOnAnotherMovesItWithItsBookmarks()
        {
            Answering(messages, Fill("txtFolderName", "Work"), () => Menu("tsmiCreateFolder"));
            TreeNode work = tree.Nodes[0].Nodes.Cast<TreeNode>().Single(n => n.Text == "Work");
            // "News" is dragged from the list (the root is still selected) and dropped onto the
            // middle of the Work tree node.
            Drop(tree, new Point(work.Bounds.X + 5, work.Bounds.Y + work.Bounds.Height / 2), "News");
            Assert.False(Directory.Exists(Local("News")));
            Assert.Equal("http://mobile.example/news/", Url(Local(@"Work\News\Mobile News.url")));
            // After the move, the root folder has only Work, which now contains News.
            work = Assert.Single(tree.Nodes[0].Nodes.Cast<TreeNode>());
            Assert.Equal("News", Assert.Single(work.Nodes.Cast<TreeNode>()).Text);
            Assert.Empty(messages);
        }

        [Fact]
        public void AClosedWindowLeavesThePhoneEventsToTheOthers()
        {
            // Closes the window before the phone disconnects; the test then checks that another
            // listener still receives the event.
            form.Close();
            bool heard = false;
            WindowsMobile.InactiveHandler listener = delegate { heard = true; };
            WindowsMobile.Device.Instance.Disconnect += listener;
            // The phone's events come from its own thread.
            Exception error = null;
            Thread unplug = new Thread(() =>
            {
                try
                {
                    // Any exception is caught here and asserted on the test thread, because an
                    // exception left unhandled on a thread ends the process.
                    Stubs.Phone.Phone.Plug(false);
                }
                catch (Exception ex)
                {
                    error = ex;
                }
            });
            unplug.Start();
            unplug.Join();
            WindowsMobile.Device.Instance.Disconnect -= listener;
            // Removes the listener and plugs the phone back in before asserting, so a failed
            // assertion still leaves the phone connected.
            Stubs.Phone.Phone.Plug(true);
            Assert.Null(error);
            Assert.True(heard);
        }
    }
}
