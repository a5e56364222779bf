using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using selmevio.ndWin32;
using SolvaVel.UILibrary.Files;
using SolvaVel.UILibrary.UIForm;
using WindowsCommon;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// The main window's file forms (tags finder and document) over a fresh copy of the sample
    /// phone, and the number location lookup (tag location), which needs no phone.
    /// </summary>
    public class UILibraryFilesTests : IDisposable
    {
        private string phone;
        private Form form;

        public void Dispose()
        {
            if (form != null)
            {
                form.Close();
                form.Dispose();
            }
            Application.DoEvents();
            if (phone != null)
                Directory.Delete(phone, true);
        }

        private static string Text(string key)
        {
            return Resource.GetInstance().GetString(key);
        }

        private static string[] Rows(ListView view)
        {
            return view.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
        }

        /// <summary>The form as the main window opens it with the phone connected: created, then shown.</summary>
        private FileListView Open(Func<FileForm> create)
        {
            phone = SyncTests.NewPhone();
            form = create();
            form.Show();
            Application.DoEvents();
            return Find<FileListView>(form, "lvwFile");
        }

        [Fact]
        public void FinderBrowsesThePhoneFromItsRoot()
        {
            FileListView view = Open(() => new FileForm());
            TreeView tree = Find<TreeView>(form, "tvwFolder");
            Assert.Equal(Text("Main.Button.FileManage"), form.Text);
            Assert.Equal(new[] { "My Documents", "Program Files", "Storage Card", "Windows" }, Rows(view));
            Assert.Equal(Text("MobileFolderBrowserDialog.Mobile"), tree.Nodes[0].Text);
            Assert.Equal(Text("FileManage.Menu.Open"), view.BindingMenuStrip.Items.Cast<ToolStripItem>().First(i => (string)i.Tag == "open").Text);
            // The title close button sits in the top-right corner of the form as sized.
            Assert.Same(Find<Control>(form, "btn_close"), form.GetChildAtPoint(new System.Drawing.Point(form.ClientSize.Width - 15, 10)));

            // Choosing a folder in the tree shows it in the list.
            tree.SelectedNode = tree.Nodes[0].Nodes[@"\my documents\"];
            Assert.Equal(@"\my documents\", view.ThisPath);
            Assert.Contains("Notes.txt", Rows(view));
        }

        [Fact]
        public void DocumentsStartAtMyDocumentsAndStayThere()
        {
            FileListView view = Open(() => new FileForm(true));
            Assert.Equal(Text("Main.Item0.Button3"), form.Text);
            Assert.Equal(@"\my documents\", view.ThisPath);
            Assert.Equal(new[] { "91Mobile", "My Pictures", "News.lnk", "Notes.txt" }, Rows(view));
            Assert.False(view.LoadListItem(@"\Windows"));
        }

        [Fact]
        public void ThePhoneGoingClosesTheFiles()
        {
            Open(() => new FileForm());
            Stubs.Phone.Phone.Plug(false);
            Application.DoEvents();
            Assert.True(form.IsDisposed);
        }

        [Fact]
        public void LocationIsLookedUpForTheTypedNumber()
        {
            form = new SearchLocation();
            form.Show();
            Assert.Equal(Text("Main.Button.Location"), form.Text);
            Find<TextBox>(form, "txtNumber").Text = "0571-87654321";
            Find<Button>(form, "btnSearch").PerformClick();
            Assert.Equal("浙江杭州", Find<Label>(form, "lblCity").Text);
            Assert.Equal("0571", Find<Label>(form, "lblCode").Text);
            Assert.Equal("310000", Find<Label>(form, "lblPost").Text);
            Assert.Equal(string.Empty, Find<Label>(form, "lblResult").Text);

            // A number the database doesn't know clears the fields and says so.
            Find<TextBox>(form, "txtNumber").Text = "13999999999";
            Find<Button>(form, "btnSearch").PerformClick();
            Assert.Equal(string.Empty, Find<Label>(form, "lblCity").Text);
            Assert.Equal(Text("SearchLocation.Message.NotFound"), Find<Label>(form, "lblResult").Text);
        }
    }
}
