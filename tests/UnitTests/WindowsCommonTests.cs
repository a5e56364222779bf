/*
 * These tests drive the phone file list together with its tree, the properties dialog, the book
 * reader and the application installer. The fixture pairs a sample phone copy with an empty
 * temporary PC folder, and Dispose deletes both. Explorer builds a host form and loads a folder,
 * and the tests then act through TestView's raised events, through menu items found by tag, or
 * through keys. Results the phone reports arrive later, so Until polls the stub phone and pumps
 * the message loop until a condition holds. Dialogs opened along the way are answered with
 * Answering, and the tests compare the list it fills in `messages` with the expected message box
 * texts.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using ICSharpCode.SharpZipLib.Zip;
using selmevio.ndWin32;
using WindowsCommon;
using WindowsCommon.Files;
using WindowsComputer;
using WindowsMobile;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// The file explorer, properties, reader and installer (012) over a fresh copy of the sample
    /// phone for each test. Modal windows that open are answered by a timer (see Answering).
    /// </summary>
    public class WindowsCommonTests : IDisposable
    {
        /// <summary>The list as a host shows it, with its protected key, drop and edit entries open.</summary>
        private class TestView : FileListView
        {
            /// <summary>
            /// Raises KeyDown and then KeyUp with the same keys, as a real key press does, so a
            /// handler on either event sees shortcuts such as Ctrl+C, Ctrl+V or Delete.
            /// </summary>
            public void Key(Keys keys)
            {
                OnKeyDown(new KeyEventArgs(keys));
                OnKeyUp(new KeyEventArgs(keys));
            }

            /// <summary>
            /// Wraps the paths in a FileDrop data object, with Copy as both the allowed and the
            /// chosen effect, at point 0,0, the way a drag from the PC would arrive.
            /// </summary>
            public void Drop(params string[] files)
            {
                OnDragDrop(new DragEventArgs(new DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy));
            }

            public void EditLabel(int index, string label)
            {
                // A null label in LabelEditEventArgs is how WinForms reports a cancelled edit,
                // which NamesAreEditableOnlyWhileTheRenameMenuRuns relies on.
                OnAfterLabelEdit(new LabelEditEventArgs(index, label));
            }

            public void DoubleClickRow()
            {
                // A left-button, two-click event at 0,0. The tests choose the row with Select
                // beforehand rather than by position.
                OnMouseDoubleClick(new MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0));
            }
        }

        // A cab whose _setup.xml names the program "Contoso Notes" (made with gcab).
        private const string NotesCab = "TVNDRgAAAAAEAQAAAAAAACwAAAAAAAAAAwEBAAEAAAAAAAAARwAAAAEAAAC1AAAAAAAAAAAAj100SCAAX3NldHVwLnhtbACKLoJHtQC1ADx3YXAtcHJvdmlzaW9uaW5nZG9jPjxjaGFyYWN0ZXJpc3RpYyB0eXBlPSJJbnN0YWxsIj48cGFybSBuYW1lPSJJbnN0YWxsUGhhc2UiIHZhbHVlPSJpbnN0YWxsIiAvPjxwYXJtIG5hbWU9IkFwcE5hbWUiIHZhbHVlPSJDb250b3NvIE5vdGVzIiAvPjwvY2hhcmFjdGVyaXN0aWM+PC93YXAtcHJvdmlzaW9uaW5nZG9jPgo=";

        /// <summary>
        /// Root of this test's phone copy. Device paths map into its "files" subfolder (see Local).
        /// </summary>
        private readonly string phone;
        /// <summary>
        /// A temporary PC folder with a random GUID name, so parallel or leftover runs never share
        /// it.
        /// </summary>
        private readonly string pc;
        /// <summary>
        /// Filled in by Answering with the texts of message boxes shown during a call. Tests
        /// compare it with resource strings.
        /// </summary>
        private readonly List<string> messages = new List<string>();
        /// <summary>
        /// Set by Explorer and disposed in Dispose along with its child controls.
        /// </summary>
        private Form host;
        private TreeView tree;

        /// <summary>
        /// xUnit builds a new instance for every test, so each test gets its own phone copy and PC
        /// folder here.
        /// </summary>
        public WindowsCommonTests()
        {
            phone = SyncTests.NewPhone();
            pc = Path.Combine(Path.GetTempPath(), "wmpc-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(pc);
        }

        public void Dispose()
        {
            if (host != null)
                host.Dispose();
            // Runs the window messages queued by the closing form before the folders it may still
            // show are deleted.
            Application.DoEvents();
            Directory.Delete(phone, true);
            Directory.Delete(pc, true);
        }

        private string Local(string devicePath)
        {
            // For example, @"\My Documents\Notes.txt" is trimmed to "My Documents\Notes.txt", gets
            // the platform separator, and becomes phone/files/My Documents/Notes.txt.
            return Path.Combine(phone, "files", devicePath.Trim('\\').Replace('\\', Path.DirectorySeparatorChar));
        }

        private static string Text(string key)
        {
            // Expected texts come from the same resources the code uses, so the asserts hold
            // whatever the resource language.
            return Resource.GetInstance().GetString(key);
        }

        /// <summary>The explorer as its host window shows it: the tree beside the list, in a folder.</summary>
        private TestView Explorer(string path)
        {
            host = new Form();
            host.ClientSize = new Size(700, 400);
            tree = new TreeView();
            tree.Dock = DockStyle.Left;
            tree.Width = 200;
            TestView view = new TestView();
            // Details view gives the size column that the folder-size check reads as SubItems[1].
            view.View = View.Details;
            view.Dock = DockStyle.Fill;
            view.SmallImageList = new ImageList();
            // WinForms docks the last added control first, so the tree is added after the list: it
            // takes the left 200 pixels and the list fills the rest.
            host.Controls.Add(view);
            host.Controls.Add(tree);
            // The tree is bound before the default path is set and a folder loaded. Tests read
            // tree.SelectedNode straight after loading.
            view.BindingTreeView = tree;
            // The root "\" becomes the default path, labelled with the Mobile resource text.
            // tree.Nodes[0] later stands for it.
            view.SetDefaultPath("\\", Text("MobileFolderBrowserDialog.Mobile"));
            // Showing the form before the first load gives the controls their window handles.
            host.Show();
            // LoadListItem returns false for a refused path, so a bad starting folder fails here
            // rather than in a later assert.
            Assert.True(view.LoadListItem(path));
            return view;
        }

        private static void Select(FileListView view, params string[] names)
        {
            // Every row is set, so only the named rows end up selected, and calling with no names
            // clears the selection.
            foreach (ListViewItem row in view.Items)
                row.Selected = names.Contains(row.Text);
        }

        private static void Menu(FileListView view, string tag)
        {
            // Picks the first menu item whose Tag equals the given tag. First throws
            // InvalidOperationException when no item has that tag.
            view.BindingMenuStrip.Items.Cast<ToolStripItem>().First(i => (string)i.Tag == tag).PerformClick();
        }

        private static string[] Rows(FileListView view)
        {
            return view.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
        }

        /// <summary>Waits, letting the phone report its changes and the windows work, until done.</summary>
        private static void Until(Func<bool> done)
        {
            // The 15-second deadline is fixed once, before the first check. A condition already
            // true returns without polling.
            DateTime end = DateTime.Now.AddSeconds(15);
            while (!done())
            {
                Assert.True(DateTime.Now < end, "timed out");
                // Each pass lets the stub phone report file changes, then pumps messages so the
                // list and tree apply them, then sleeps 20 ms.
                Stubs.Phone.Phone.Poll();
                Application.DoEvents();
                Thread.Sleep(20);
            }
        }

        [Fact]
        public void BrowsingListsTheFolderAndKeepsTheTreeInStep()
        {
            TestView view = Explorer(@"\My Documents\91Mobile");
            Assert.Equal(new[] { "Book", "Theme" }, Rows(view));
            // ThisPath is the lowercased device path with a trailing backslash, the same form used
            // as row keys and tree node names.
            Assert.Equal(@"\my documents\91mobile\", view.ThisPath);
            Assert.Equal(@"\my documents\91mobile\", tree.SelectedNode.Name);
            Assert.Equal("91Mobile", tree.SelectedNode.Text);
            Assert.Equal(new[] { "Book", "Theme" }, tree.SelectedNode.Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray());
            // Folder sizes come from a worker thread into the rows found by their keys.
            string size = FileUnify.GetSize(FileHelper.GetPathInfo(@"\My Documents\91Mobile\Book\").FilesSize);
            // Rows are keyed by lowercase path, folders ending in a backslash. Column 1 holds the
            // size, which is filled in later.
            Until(() => view.Items[@"\my documents\91mobile\book\"].SubItems[1].Text == size);

            // Selecting a tree node shows its folder; a folder outside the default path is refused.
            tree.SelectedNode = tree.Nodes[0];
            Assert.Contains("Windows", Rows(view));
            // Narrowing the default path to \My Documents makes LoadListItem refuse folders
            // outside it and accept folders under it.
            view.SetDefaultPath(@"\My Documents", "Documents");
            Assert.False(view.LoadListItem(@"\Windows"));
            Assert.True(view.LoadListItem(@"\My Documents\My Pictures"));
            Assert.Equal(new[] { "Beach.png" }, Rows(view));
        }

        [Fact]
        public void OpeningAFolderOrAShortcutShowsIt()
        {
            TestView view = Explorer(@"\My Documents");
            Select(view, "My Pictures");
            view.DoubleClickRow();
            Assert.Equal(@"\my documents\my pictures\", view.ThisPath);

            view.LoadListItem(@"\My Documents");
            Select(view, "News.lnk");
            Menu(view, "open");
            // Opening a .lnk shows the folder the shortcut targets, and the tree follows.
            Assert.Equal(@"\windows\favorites\news\", view.ThisPath);
            Assert.Equal("News", tree.SelectedNode.Text);
        }

        [Fact]
        public void OpeningAFileEditsALocalCopyAndOffersToSaveIt()
        {
            // Mono knows no program for .txt, so the list falls back to notepad.exe, the stand-in
            // in stubs/notepad, which opens $VISUAL: here a script that adds a line a second later
            // (file times count whole seconds).
            string editor = Path.Combine(pc, "editor.sh");
            // The script appends a line to the file passed as its first argument.
            File.WriteAllText(editor, "#!/bin/sh\nsleep 1\necho 'and milk' >> \"$1\"\n");
            // Shell scripts need the execute bit before they can be run as $VISUAL.
            System.Diagnostics.Process.Start("chmod", "+x \"" + editor + "\"").WaitForExit();
            string path = Environment.GetEnvironmentVariable("PATH");
            // The stubs/notepad folder goes first on PATH, so notepad.exe is found there before
            // any other.
            Environment.SetEnvironmentVariable("PATH", Path.Combine(StubsFolder(), "notepad") + ":" + path);
            Environment.SetEnvironmentVariable("VISUAL", editor);
            try
            {
                TestView view = Explorer(@"\My Documents");
                Select(view, "Notes.txt");
                Answering(messages, null, () => view.DoubleClickRow());
            }
            finally
            {
                // PATH and VISUAL are restored in finally so later tests in the same process do
                // not inherit the editor.
                Environment.SetEnvironmentVariable("PATH", path);
                Environment.SetEnvironmentVariable("VISUAL", null);
            }
            // Exactly one message box appears, the prompt to save the edited copy, naming the
            // file.
            Assert.Equal(new[] { string.Format(Text("FileManage.Message.IsSave"), "Notes.txt") }, messages);
            // The edited local copy was written back to the phone.
            Assert.EndsWith("and milk\n", File.ReadAllText(Local(@"My Documents\Notes.txt")));
            // The local copy in ComputerFolder.Temp is gone once the save is done.
            Assert.False(File.Exists(ComputerFolder.Temp + "Notes.txt"));
        }

        [Fact]
        public void OpeningOnThePhoneStartsTheProgramThere()
        {
            TestView view = Explorer(@"\Program Files\PriviZo\Panda Reader");
            Select(view, "Panda Reader.exe");
            Menu(view, "deviceopen");
            // ProcessList holds processes started on the phone; the exe's full device path must be
            // among them.
            Assert.Contains(WindowsMobile.Process.ProcessList, p => p.Path == @"\Program Files\PriviZo\Panda Reader\Panda Reader.exe");
        }

        [Fact]
        public void FilesAreCopiedToThePcAndFromIt()
        {
            TestView view = Explorer(@"\My Documents");
            Select(view, "Notes.txt", "My Pictures");
            // PickFolder answers the folder dialog with the PC folder. The copy runs in the
            // background, hence the Until below.
            Answering(messages, PickFolder(pc), () => Menu(view, "copyfromdevice"));
            Until(() => File.Exists(Path.Combine(pc, "My Pictures", "Beach.png")) && File.Exists(Path.Combine(pc, "Notes.txt")));

            string a = Path.Combine(pc, "a.txt"), b = Path.Combine(pc, "b.txt");
            File.WriteAllText(a, "A");
            File.WriteAllText(b, "B");
            // Nothing is selected before copying to the phone.
            Select(view);
            Answering(messages, form =>
            {
                Label label = form.Controls.OfType<Label>().First(l => l.Text == "File name:");
                // The combo box closest in height to the "File name:" label is taken as the name
                // field. Both paths go in quoted and space-separated to pick two files at once.
                form.Controls.OfType<ComboBox>().OrderBy(c => Math.Abs(c.Top - label.Top)).First().Text = "\"" + a + "\" \"" + b + "\"";
                form.Controls.OfType<Button>().First(x => x.Text == "Open").PerformClick();
            }, () => Menu(view, "copytodevice"));
            Until(() => File.Exists(Local(@"My Documents\a.txt")) && File.Exists(Local(@"My Documents\b.txt")));

            // Files dropped from the PC land in the folder shown, and show up as the phone reports them.
            File.WriteAllText(Path.Combine(pc, "c.txt"), "C");
            // A drop lands in the folder shown. The row only appears once the phone reports the
            // new file.
            view.Drop(Path.Combine(pc, "c.txt"));
            Until(() => Rows(view).Contains("c.txt"));
            Assert.Equal("C", File.ReadAllText(Local(@"My Documents\c.txt")));
        }

        [Fact]
        public void PastingACopyInItsOwnFolderNumbersIt()
        {
            TestView view = Explorer(@"\My Documents");
            Select(view, "Notes.txt", "91Mobile");
            // The copied selection holds a file and a folder. It is then deselected so the paste
            // goes into the folder shown.
            view.Key(Keys.Control | Keys.C);
            Select(view);
            view.Key(Keys.Control | Keys.V);
            view.Key(Keys.Control | Keys.V);
            string copy = Text("FilesForm.Message.Duplicate");
            // The first paste appends the Duplicate text and "(2)" before the extension, for
            // example "Notes" + copy + "(2).txt". The second paste gives "(3)".
            Assert.True(File.Exists(Local(@"My Documents\Notes" + copy + "(2).txt")));
            Assert.True(File.Exists(Local(@"My Documents\Notes" + copy + "(3).txt")));
            // A folder copy takes its contents along.
            Assert.True(File.Exists(Local(@"My Documents\91Mobile" + copy + @"(2)\Book\Harbour Town.txt")));
            Until(() => Rows(view).Contains("91Mobile" + copy + "(3)"));
        }

        [Fact]
        public void CutItemsAreFadedAndPastedElsewhere()
        {
            TestView view = Explorer(@"\My Documents");
            Select(view, "Notes.txt");
            Menu(view, "cut");
            // A cut row keeps its place but its image key gains a ".Transparent" suffix until the
            // paste.
            Assert.EndsWith(".Transparent", view.Items[@"\my documents\notes.txt"].ImageKey);

            view.LoadListItem(@"\Storage Card\My Documents");
            Select(view);
            Menu(view, "paste");
            // Cut and paste moves: the file exists only in the new folder afterwards.
            Assert.True(File.Exists(Local(@"Storage Card\My Documents\Notes.txt")));
            Assert.False(File.Exists(Local(@"My Documents\Notes.txt")));
            Until(() => Rows(view).Contains("Notes.txt"));
        }

        [Fact]
        public void DeletingAsksFirstAndListsWhatCouldNotGo()
        {
            TestView view = Explorer(@"\My Documents");
            Select(view, "Notes.txt", "News.lnk");
            // The shortcut goes behind the list's back, so the phone can't delete it any more.
            File.Delete(Local(@"My Documents\News.lnk"));
            Answering(messages, null, () => view.Key(Keys.Delete));
            // The first message asks to confirm deleting the selection.
            Assert.Equal(Text("FilesForm.Message.IsDeletingSelect"), messages[0]);
            // The second message lists the items that failed, one per line after CRLF. The folder
            // part of the path is lowercase, while the file keeps its own case.
            Assert.Equal(Text("FileManage.Message.DeleteFail") + "\r\n" + @"\my documents\News.lnk", messages[1]);
            Assert.False(File.Exists(Local(@"My Documents\Notes.txt")));
            // The shortcut's row also goes, because the phone reports it missing.
            Until(() => !Rows(view).Contains("Notes.txt") && !Rows(view).Contains("News.lnk"));
        }

        [Fact]
        public void RenamingGoesToThePhoneAndTheRowFollows()
        {
            TestView view = Explorer(@"\My Documents");
            // Rows are found by their lowercase path key. The new name is sent to the phone at
            // once.
            view.EditLabel(view.Items.IndexOfKey(@"\my documents\notes.txt"), "Memo.txt");
            Assert.True(File.Exists(Local(@"My Documents\Memo.txt")));
            view.EditLabel(view.Items.IndexOfKey(@"\my documents\my pictures\"), "Photos");
            Assert.True(Directory.Exists(Local(@"My Documents\Photos")));
            // The typed name is dropped; the rows change as the phone reports the renames.
            Assert.Equal("Notes.txt", view.Items[@"\my documents\notes.txt"].Text);
            Until(() => view.Items.ContainsKey(@"\my documents\memo.txt") && view.Items.ContainsKey(@"\my documents\photos\"));
            Assert.False(view.Items.ContainsKey(@"\my documents\notes.txt"));
            // A renamed folder is renamed in the tree as well.
            Assert.Contains("Photos", tree.SelectedNode.Nodes.Cast<TreeNode>().Select(n => n.Text));
        }

        [Fact]
        public void NamesAreEditableOnlyWhileTheRenameMenuRuns()
        {
            // With LabelEdit on, Mono's list starts an edit on a click of a selected row and later
            // throws on a right-click, which closes the program.
            TestView view = Explorer(@"\My Documents");
            // LabelEdit is off until the rename menu turns it on.
            Assert.False(view.LabelEdit);
            Select(view, "Notes.txt");
            Menu(view, "rename");
            Assert.True(view.LabelEdit);
            // A cancelled edit (null label) turns LabelEdit off again.
            view.EditLabel(view.SelectedIndices[0], null);
            Assert.False(view.LabelEdit);
        }

        [Fact]
        public void NewFoldersTakeTheNextFreeName()
        {
            TestView view = Explorer(@"\My Documents");
            Select(view);
            Menu(view, "createfolder");
            Menu(view, "createfolder");
            string name = Text("FilesForm.Message.NewDocument");
            Assert.True(Directory.Exists(Local(@"My Documents\" + name)));
            // A second new folder gets "(2)" after the name, without the Duplicate text used for
            // copies.
            Assert.True(Directory.Exists(Local(@"My Documents\" + name + "(2)")));
            // The tree under the current node picks up both new folders as the phone reports them.
            Until(() => tree.SelectedNode.Nodes.Cast<TreeNode>().Count(n => n.Text.StartsWith(name)) == 2);
        }

        [Fact]
        public void ShortcutPointsAtTheItemInQuotes()
        {
            TestView view = Explorer(@"\My Documents");
            Select(view, "Notes.txt");
            Menu(view, "shortcut");
            // The shortcut is named with the Pointing text, a space, the item's name and ".lnk",
            // in the same folder.
            string lnk = @"\My Documents\" + Text("FilesForm.Message.Pointing") + " Notes.txt.lnk";
            // The target is the item's full device path in double quotes, compared in lowercase.
            Assert.Equal("\"\\my documents\\notes.txt\"", Device.Instance.RAPI.GetDeviceShortcutTarget(lnk).ToLower());
        }

        [Fact]
        public void PropertiesDescribeOneItemOrSeveral()
        {
            TestView view = Explorer(@"\My Documents");
            Select(view, "91Mobile");
            string include = null, type = null, location = null;
            // Both labels are read and the form is closed inside the answer, so Answering returns.
            Answering(messages, form => { include = Find<Label>(form, "labelInclude").Text; type = Find<Label>(form, "labelType").Text; form.Close(); },
                () => Menu(view, "property"));
            // One folder fills both NumInclude placeholders with "3".
            Assert.Equal(string.Format(Text("Attribute.Label.NumInclude"), "3", "3"), include);
            Assert.Equal(Text("FileManage.FolderSubItem.Folder"), type);

            Select(view, "91Mobile", "Notes.txt");
            Answering(messages, form => { include = Find<Label>(form, "labelInclude").Text; location = Find<Label>(form, "labelLocation").Text; form.Close(); },
                () => Menu(view, "property"));
            // With a folder and a file selected, the dialog switches to the several-items form,
            // and NumInclude shows "1" for both placeholders.
            Assert.Equal(string.Format(Text("Attribute.Label.NumInclude"), "1", "1"), include);
            // Slashes are turned into backslashes before comparing, so the location text passes
            // with either separator.
            Assert.Equal(Text("MultiAttribute.Label.AllLocation") + @" \my documents", location.Replace('/', '\\'));
        }

        [Fact]
        public void ChangesOnThePhoneShowUpInTheListAndTree()
        {
            TestView view = Explorer(@"\My Documents");
            // Writing straight into the phone's folder is a change on the phone that the list has
            // not made itself.
            File.WriteAllText(Local(@"My Documents\todo.txt"), "call Li");
            Directory.CreateDirectory(Local(@"My Documents\Music"));
            Until(() => Rows(view).Contains("todo.txt") && Rows(view).Contains("Music"));
            Assert.Contains("Music", tree.SelectedNode.Nodes.Cast<TreeNode>().Select(n => n.Text));
            // The row count matches the cached files and folders, so reported changes add no
            // duplicate rows.
            Assert.Equal(Rows(view).Length, view.ThisDirAndFile.Files.Count + view.ThisDirAndFile.Directorys.Count);

            File.Delete(Local(@"My Documents\todo.txt"));
            Directory.Delete(Local(@"My Documents\Music"));
            Until(() => !Rows(view).Contains("todo.txt") && !Rows(view).Contains("Music"));
            Assert.DoesNotContain("Music", tree.SelectedNode.Nodes.Cast<TreeNode>().Select(n => n.Text));
        }

        /// <summary>A zip of the given files (name, text) at path.</summary>
        private static void Zip(string path, params string[] nameAndText)
        {
            // Source files go in a sibling ".src" folder. Arguments come in name, text pairs, so
            // an odd count throws at nameAndText[i + 1].
            string dir = path + ".src";
            Directory.CreateDirectory(dir);
            for (int i = 0; i < nameAndText.Length; i += 2)
                File.WriteAllText(Path.Combine(dir, nameAndText[i]), nameAndText[i + 1]);
            // Not recursive: only top-level files go into the zip. The source folder is removed
            // afterwards.
            new FastZip().CreateZip(path, dir, false, null);
            Directory.Delete(dir, true);
        }

        private static NDZReaderForm Reader(Func<NDZReaderForm, bool> which)
        {
            NDZReaderForm reader = null;
            // Returns the first open reader matching the filter, waiting for it to appear.
            Until(() => (reader = Application.OpenForms.OfType<NDZReaderForm>().FirstOrDefault(which)) != null);
            return reader;
        }

        [Fact]
        public void BookOnThePhoneOpensInTheReaderWithItsChapters()
        {
            string src = Path.Combine(pc, "book");
            Directory.CreateDirectory(src);
            // BookInfo names the book and lists its chapters by their zip file names, in reading
            // order.
            File.WriteAllText(Path.Combine(src, "BookInfo.xml"), "<BookInfo><book><name>Harbour Town</name><author>Lin Wei</author>"
                + "<updatetime>2010-03-01 08:00:00</updatetime><summary>A quiet town.</summary></book>"
                + "<ChapterInfo><ChapterName>001 Arrival.zip</ChapterName></ChapterInfo><ChapterInfo><ChapterName>002 Storm.zip</ChapterName></ChapterInfo></BookInfo>");
            Zip(Path.Combine(src, "001 Arrival.zip"), "001 Arrival.txt", "The boat came in at dawn.");
            Zip(Path.Combine(src, "002 Storm.zip"), "002 Storm.txt", "Rain all night.");
            // The .ndz is a zip of BookInfo.xml and the chapter zips, placed straight into the
            // phone's My Documents.
            new FastZip().CreateZip(Local(@"My Documents\Harbour Town.ndz"), src, false, null);

            TestView view = Explorer(@"\My Documents");
            Select(view, "Harbour Town.ndz");
            Menu(view, "open");
            NDZReaderForm book = Reader(f => true);
            RichTextBoxEx text = Find<RichTextBoxEx>(book, "txtReader");
            try
            {
                // The reader shows the title on its own line, the author after the resource
                // prefix, and the summary. The text is read-only.
                Assert.Contains("Harbour Town\n", text.Text);
                Assert.Contains(Text("Book.OpenNDZ.Author") + "Lin Wei", text.Text);
                Assert.Contains("A quiet town.", text.Text);
                Assert.True(text.ReadOnly);

                // Clicking a chapter's link opens it in a second reader.
                int link = text.Text.IndexOf("002 Storm");
                // Aims two characters into the link text and one pixel further in, so the click
                // lands inside the link.
                Point at = text.GetPositionFromCharIndex(link + 2);
                // OnMouseClick is protected on Control and RichTextBoxEx does not expose it, so it
                // is invoked by reflection.
                typeof(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(text, new object[] { new MouseEventArgs(MouseButtons.Left, 1, at.X + 1, at.Y + 1, 0) });
                // The chapter opens as a second reader, told apart from the book's reader by
                // reference.
                NDZReaderForm chapter = Reader(f => f != book);
                Assert.Contains("Rain all night.", Find<RichTextBoxEx>(chapter, "txtReader").Text);
                chapter.Close();
            }
            finally
            {
                // The book's reader is closed in finally so a failing assert does not leave it
                // open for later tests.
                book.Close();
            }
        }

        [Fact]
        public void ZipBookShowsEachFileWithItsName()
        {
            string zip = Path.Combine(pc, "Poems.zip");
            Zip(zip, "Autumn.txt", "Leaves fall.", "Winter.txt", "Snow.");
            // A PC path works as well as a device path.
            NDZReaderForm reader = new NDZReaderForm(zip);
            reader.Show();
            try
            {
                // Each file's name, then its text (in the order the folder lists them).
                string text = Find<RichTextBoxEx>(reader, "txtReader").Text.Replace("\r", "");
                // Each file appears as its name without ".txt" on its own line, followed by its
                // text.
                Assert.Contains("\nAutumn\nLeaves fall.", text);
                Assert.Contains("\nWinter\nSnow.", text);
                Assert.True(Find<RichTextBoxEx>(reader, "txtReader").ReadOnly);
            }
            finally
            {
                reader.Close();
            }
        }

        [Fact]
        public void BooksOnThePhoneWithoutBookInfoShowEachPartUnderItsName()
        {
            string src = Path.Combine(pc, "book");
            Directory.CreateDirectory(src);
            Zip(Path.Combine(src, "Poems.zip"), "Autumn.txt", "Leaves fall.");
            // The same zip is also put on the phone by itself, to be opened as a plain zip book.
            File.Copy(Path.Combine(src, "Poems.zip"), Local(@"My Documents\Poems.zip"));
            // This .ndz holds only Poems.zip and has no BookInfo.xml.
            new FastZip().CreateZip(Local(@"My Documents\Poems.ndz"), src, false, null);
            foreach (string book in new[] { @"\My Documents\Poems.zip", @"\My Documents\Poems.ndz" })
            {
                NDZReaderForm reader = new NDZReaderForm(book);
                reader.Show();
                string text = Find<RichTextBoxEx>(reader, "txtReader").Text.Replace("\r", "");
                // The reader is closed before the assert, so a failure leaves no window open.
                reader.Close();
                Assert.Contains("\nAutumn\nLeaves fall.", text);
            }
        }

        /// <summary>
        /// Values saved by SaveConfig. RestoreConfig puts them back and belongs in a finally block
        /// after SaveConfig.
        /// </summary>
        private bool savedDisplayInstallMode, savedAutoInstall;

        /// <summary>The install settings live in the test folder's Settings.ini; tests put them back.</summary>
        private void SaveConfig()
        {
            savedDisplayInstallMode = Config.DisplayInstallMode;
            savedAutoInstall = Config.AutoInstall;
        }

        private void RestoreConfig()
        {
            Config.DisplayInstallMode = savedDisplayInstallMode;
            Config.AutoInstall = savedAutoInstall;
        }

        private static InstallForm Installer()
        {
            InstallForm form = null;
            // Waits for the first open InstallForm and returns it.
            Until(() => (form = Application.OpenForms.OfType<InstallForm>().FirstOrDefault()) != null);
            return form;
        }

        [Fact]
        public void CabIsInstalledWhereTheUserPicksOnThePhone()
        {
            string cab = Path.Combine(pc, "notes.cab");
            // The cab bytes are written to a file in the PC folder.
            File.WriteAllBytes(cab, Convert.FromBase64String(NotesCab));
            SaveConfig();
            // With DisplayInstallMode on, installing first shows the dialog answered below, where
            // the manual option is chosen.
            Config.DisplayInstallMode = true;
            try
            {
                Answering(messages, form =>
                {
                    Find<RadioButton>(form, "radioManual").Checked = true;
                    Find<Button>(form, "btnOK").PerformClick();
                }, () =>
                {
                    Assert.True(AppInstall.Install(cab, false));
                    InstallForm installer = Installer();
                    // The phone asks where to install: the form mirrors its choices.
                    Until(() => Find<Panel>(installer, "SelectPanel").Visible);
                    RadioButton card = Find<RadioButton>(installer, "RadioButton2");
                    Assert.Equal("Storage Card", card.Text);
                    // The first location is checked by default. The card is the second, and the
                    // third radio button is hidden.
                    Assert.True(Find<RadioButton>(installer, "RadioButton1").Checked);
                    Assert.False(Find<RadioButton>(installer, "RadioButton3").Visible);
                    card.Checked = true;
                    // Waits 300 ms while still pumping messages, using Until with a time
                    // condition, before pressing Install.
                    DateTime wait = DateTime.Now.AddMilliseconds(300);
                    Until(() => DateTime.Now > wait);
                    Find<Button>(installer, "btnInstall").PerformClick();
                    Until(() => Find<Button>(installer, "btnSucceed").Visible);
                    Find<Button>(installer, "btnSucceed").PerformClick();
                    Until(() => installer.IsDisposed);
                });
                // Choosing manual in the dialog leaves AutoInstall false.
                Assert.False(Config.AutoInstall);
            }
            finally
            {
                RestoreConfig();
            }
            // No message boxes appeared during the whole install.
            Assert.Empty(messages);
            // The INSTALLAPP payload: the name from the file, the program's name from the cab.
            AppItem app = AppDevice.GetApps().Find(a => a.AppName == "Contoso Notes");
            // Name is the cab's file name without its extension; AppName comes from the cab
            // itself.
            Assert.Equal("notes", app.Name);
            Assert.Equal(@"\Storage Card\Program Files\Contoso Notes", app.InstallDir);
            // The cab copied to the card for installing is removed afterwards.
            Assert.False(File.Exists(Local(@"Storage Card\notes.cab")));
        }

        [Fact]
        public void StorePackageIsDownloadedAndReplacesTheOldVersion()
        {
            byte[] body = Convert.FromBase64String(NotesCab);
            int port = FreePort();
            using (HttpListener listener = new HttpListener())
            {
                listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
                listener.Start();
                // The server thread answers exactly one request with the cab bytes, then closes
                // the response.
                Thread server = new Thread(() =>
                {
                    HttpListenerContext context = listener.GetContext();
                    context.Response.ContentLength64 = body.Length;
                    context.Response.OutputStream.Write(body, 0, body.Length);
                    context.Response.Close();
                });
                server.Start();
                // The query parameters carry the ID, name, identifier, version, platform and
                // update time that the asserts at the end read back.
                AppFileItem item = new AppFileItem("http://127.0.0.1:" + port + "/down.aspx?f_id=2089&f_name=Weather&f_identifier=com.contoso.weather&f_version=1.1&f_psys=ppc&f_infoupt_time=1267401600&ext=cab");
                // Deleting any earlier download of this item means the package is fetched from the
                // listener.
                File.Delete(item.FilePath);
                SaveConfig();
                // With the dialog off and AutoInstall on, installation starts without asking about
                // the location.
                Config.DisplayInstallMode = false;
                Config.AutoInstall = true;
                try
                {
                    Answering(messages, null, () =>
                    {
                        Assert.True(AppInstall.Install(item, false));
                        InstallForm installer = Installer();
                        // Weather is on the phone already: its installer asks to remove it first.
                        Until(() => Find<Panel>(installer, "DeletePanel").Visible);
                        Assert.Contains("already installed", Find<Label>(installer, "LabelDeleteMessage").Text);
                        Find<Button>(installer, "btnOK").PerformClick();
                        Until(() => Find<Button>(installer, "btnSucceed").Visible);
                        Find<Button>(installer, "btnSucceed").PerformClick();
                        Until(() => installer.IsDisposed);
                    });
                }
                finally
                {
                    RestoreConfig();
                    File.Delete(item.FilePath);
                }
                // Joining after the install confirms the one request was served before the
                // listener is disposed.
                server.Join();
            }
            Assert.Empty(messages);
            // Single requires exactly one app with this identifier, so the earlier Weather entry
            // was replaced, not added beside the new one.
            AppItem app = AppDevice.GetApps().Single(a => a.Identifier == "com.contoso.weather");
            Assert.Equal(2089, app.ID);
            Assert.Equal("Weather", app.Name);
            Assert.Equal("Contoso Notes", app.AppName);
            Assert.Equal("1.1", app.Version);
            Assert.Equal("ppc", app.Param);
            Assert.Equal(1267401600, app.UpdateTime);
        }

        [Fact]
        public void ZipIsUnpackedIntoThePickedPhoneFolder()
        {
            string zip = Path.Combine(pc, "maps.zip");
            string src = Path.Combine(pc, "maps");
            Directory.CreateDirectory(Path.Combine(src, "City"));
            File.WriteAllText(Path.Combine(src, "read me.txt"), "Maps");
            File.WriteAllText(Path.Combine(src, "City", "north.map"), "N");
            // Recursive this time, so City/north.map keeps its subfolder in the zip.
            new FastZip().CreateZip(zip, src, true, null);
            Answering(messages, form =>
            {
                TreeView folders = Find<TreeView>(form, "treeView");
                // The phone folder dialog's first root node holds folders keyed by lowercase path
                // with a trailing backslash.
                folders.SelectedNode = folders.Nodes[0].Nodes[@"\my documents\"];
                Find<Button>(form, "btnOK").PerformClick();
            }, () =>
            {
                Assert.True(AppInstall.Install(zip, false));
                // Unpacking ends with a message box, so waiting for a message waits for the
                // install.
                Until(() => messages.Count > 0);
            });
            Assert.Equal(new[] { Text("Application.Message.InstallSuccess") }, messages);
            Assert.Equal("Maps", File.ReadAllText(Local(@"My Documents\read me.txt")));
            // The zip's folder structure is recreated under the picked folder.
            Assert.Equal("N", File.ReadAllText(Local(@"My Documents\City\north.map")));
        }

        [Fact]
        public void UninstallingSeveralGivesTheOnesRemoved()
        {
            // The app's install folder is created on the card, so the uninstall has a folder to
            // remove.
            Directory.CreateDirectory(Local(@"Storage Card\Program Files\Weather"));
            // Only names that were actually removed come back. The unknown name is skipped without
            // error.
            List<string> removed = AppInstall.UnInstall(new List<string> { "Contoso Weather", "Nothing Here" });
            Assert.Equal(new[] { "Contoso Weather" }, removed);
            Assert.DoesNotContain(AppDevice.GetApps(), a => a.AppName == "Contoso Weather");
            Assert.False(Directory.Exists(Local(@"Storage Card\Program Files\Weather")));
        }
    }
}
