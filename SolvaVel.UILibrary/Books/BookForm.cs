/*
 * Lists the books stored in the phone's book folder, including subfolders, next to the reader's
 * history, and lets the user open, add or delete books. LoadBooks is the single refresh path: it
 * resolves the folder, fills both lists and resets the buttons, and the refresh button, adding and
 * deleting each end by calling it. The folder path it stores in bookFolder is shared state: the
 * recursive lister strips it from paths to make display names, and adding copies files into it.
 * Each row's Tag keeps the full device path, which reading and deleting use.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using PriviZo.Windows.Controls;
using selmevio.ndWin32;
using WindowsCommon.Files;
using WindowsMobile;
using FileHelper = WindowsMobile.FileHelper;

namespace SolvaVel.UILibrary.Books
{
    /// <summary>
    /// 电子书：手机电子书目录（\My Documents\91Mobile\Book\，含子目录）里的书和阅读器（Panda Reader）的阅读记录。
    /// 可以阅读（NDZReaderForm）、从电脑添加到电子书目录、删除；双击阅读记录打开那本书。
    /// </summary>
    public class BookForm : GuiBaseForm
    {
        private IContainer components = null;
        private Label lblBooks;
        private ListView lvBooks;
        private ndButton btnRead;
        private ndButton btnAdd;
        private ndButton btnDelete;
        private ndButton btnRefresh;
        private Label lblHistory;
        private ListView lvHistory;
        private ndButton btn_exit;

        /// <summary>
        /// 手机的电子书目录，以 \ 结尾
        /// </summary>
        private string bookFolder = string.Empty;

        public BookForm()
        {
            InitializeComponent();
        }

        #region 界面

        /// <summary>
        /// Builds the controls with empty header and button texts, which SetInterface fills from
        /// the language resource. Double-clicking a book goes through the Read button's handler,
        /// and any change of selection re-runs EnableButtons.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            this.lblBooks = new Label();
            this.lvBooks = new ListView();
            this.btnRead = new ndButton();
            this.btnAdd = new ndButton();
            this.btnDelete = new ndButton();
            this.btnRefresh = new ndButton();
            this.lblHistory = new Label();
            this.lvHistory = new ListView();
            this.btn_exit = new ndButton();
            this.SuspendLayout();

            this.lblBooks.Location = new Point(30, 45);
            this.lblBooks.Size = new Size(300, 20);
            this.lblBooks.BackColor = Color.Transparent;
            this.lvBooks.Name = "lvBooks";
            this.lvBooks.Location = new Point(30, 68);
            this.lvBooks.Size = new Size(540, 200);
            this.lvBooks.View = View.Details;
            this.lvBooks.FullRowSelect = true;
            this.lvBooks.HideSelection = false;
            this.lvBooks.Columns.Add("name", "", 380);
            this.lvBooks.Columns.Add("size", "", 120);
            this.lvBooks.DoubleClick += new EventHandler(this.btnRead_Click);
            this.lvBooks.SelectedIndexChanged += delegate { EnableButtons(); };
            this.InitButton(this.btnRead, "btnRead", new Point(252, 276), new Size(75, 23));
            this.btnRead.Click += new EventHandler(this.btnRead_Click);
            this.InitButton(this.btnAdd, "btnAdd", new Point(332, 276), new Size(75, 23));
            this.btnAdd.Click += new EventHandler(this.btnAdd_Click);
            this.InitButton(this.btnDelete, "btnDelete", new Point(412, 276), new Size(75, 23));
            this.btnDelete.Click += new EventHandler(this.btnDelete_Click);
            this.InitButton(this.btnRefresh, "btnRefresh", new Point(492, 276), new Size(75, 23));
            this.btnRefresh.Click += delegate { LoadBooks(); };

            this.lblHistory.Location = new Point(30, 310);
            this.lblHistory.Size = new Size(300, 20);
            this.lblHistory.BackColor = Color.Transparent;
            this.lvHistory.Name = "lvHistory";
            this.lvHistory.Location = new Point(30, 333);
            this.lvHistory.Size = new Size(540, 100);
            this.lvHistory.View = View.Details;
            this.lvHistory.FullRowSelect = true;
            this.lvHistory.Columns.Add("name", "", 180);
            this.lvHistory.Columns.Add("comment", "", 220);
            this.lvHistory.Columns.Add("time", "", 120);
            this.lvHistory.DoubleClick += new EventHandler(this.lvHistory_DoubleClick);
            this.InitButton(this.btn_exit, "btn_exit", new Point(492, 445), new Size(75, 23));
            this.btn_exit.Click += delegate { this.Close(); };

            this.ClientSize = new Size(600, 485);
            this.Controls.AddRange(new Control[] { lblBooks, lvBooks, btnRead, btnAdd, btnDelete, btnRefresh, lblHistory, lvHistory, btn_exit });
            this.MaximizeBox = false;
            this.Name = "BookForm";
            this.ndGuiPositionData = "180,60,20,55";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void InitControls()
        {
            base.InitControls();
            LoadBooks();
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Main.Button.Book");
            lblBooks.Text = MyResource.GetString("Book.Label.Books");
            lblHistory.Text = MyResource.GetString("Book.Label.History");
            lvBooks.Columns[0].Text = MyResource.GetString("Common.Columns.Name");
            lvBooks.Columns[1].Text = MyResource.GetString("Book.Columns.BookSize");
            lvHistory.Columns[0].Text = MyResource.GetString("Common.Columns.Name");
            lvHistory.Columns[1].Text = MyResource.GetString("Book.Columns.Comment");
            lvHistory.Columns[2].Text = MyResource.GetString("Book.Columns.ReadTime");
            btnRead.ndText = MyResource.GetString("Book.Button.Read");
            btnAdd.ndText = MyResource.GetString("Common.Button.Add");
            btnDelete.ndText = MyResource.GetString("Common.Button.Delete");
            btnRefresh.ndText = MyResource.GetString("Common.Button.Refresh");
            btn_exit.ndText = MyResource.GetString("Common.Button.Exit");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin(btnRead, btnAdd, btnDelete, btnRefresh, btn_exit);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void EnableButtons()
        {
            // Reading opens a single book, so it needs exactly one selected row; deleting works on
            // any non-zero selection.
            btnRead.Enabled = lvBooks.SelectedItems.Count == 1;
            btnDelete.Enabled = lvBooks.SelectedItems.Count > 0;
        }

        #endregion

        #region 列表

        /// <summary>
        /// 重读电子书目录和阅读记录
        /// </summary>
        private void LoadBooks()
        {
            lvBooks.Items.Clear();
            DeviceFolder folder = new DeviceFolder();
            // The folder is looked up again on every reload and stored even when it does not
            // exist, in which case the book list just stays empty.
            bookFolder = folder.Book;
            if (folder.Contains(bookFolder))
            {
                AddBooks(bookFolder);
            }
            lvHistory.Items.Clear();
            foreach (ReaderHistoryItem history in PandaReader.GetHistory())
            {
                string path = history.FileFullPath;
                // The name is the text after the last backslash, so \Docs\a.txt shows a.txt; with
                // no backslash LastIndexOf gives -1 and Substring(0) shows the whole path.
                ListViewItem item = new ListViewItem(path.Substring(path.LastIndexOf('\\') + 1));
                item.SubItems.Add(history.Comment);
                item.SubItems.Add(history.DateTime.ToString("yyyy-MM-dd HH:mm"));
                item.Tag = path;
                lvHistory.Items.Add(item);
            }
            // Both lists were rebuilt with nothing selected, so this disables both buttons until
            // the user picks a row.
            EnableButtons();
        }

        /// <summary>
        /// 把目录（连同子目录）里的书加到列表，名称是相对电子书目录的路径
        /// </summary>
        private void AddBooks(string folder)
        {
            // Walks depth-first: each subfolder is listed where it is met, before the rest of the
            // current folder.
            foreach (FileItem file in DirectoryDevice.GetDirectorysAndFiles(folder))
            {
                if (file.IsFolder)
                {
                    AddBooks(file.FileFullPath);
                    continue;
                }
                // Strips the bookFolder prefix, which ends with a backslash, so a file at
                // bookFolder + novels\a.txt is shown as novels\a.txt.
                ListViewItem item = new ListViewItem(file.FileFullPath.Substring(bookFolder.Length));
                item.SubItems.Add(PriviZo.SDK.Utility.Common.FormatFileSize(file.FileSize));
                item.Tag = file.FileFullPath;
                lvBooks.Items.Add(item);
            }
        }

        #endregion

        #region 按钮

        private void btnRead_Click(object sender, EventArgs e)
        {
            if (lvBooks.SelectedItems.Count == 1)
            {
                new NDZReaderForm((string)lvBooks.SelectedItems[0].Tag).Show();
            }
        }

        private void lvHistory_DoubleClick(object sender, EventArgs e)
        {
            if (lvHistory.SelectedItems.Count == 1)
            {
                new NDZReaderForm((string)lvHistory.SelectedItems[0].Tag).Show();
            }
        }

        /// <summary>
        /// 把电脑上的书复制到手机的电子书目录
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog dialog = new OpenFileDialog())
            {
                dialog.Multiselect = true;
                // The filter's label comes from a resource format string; the part after the bar
                // limits the dialog to .txt, .ndz, .zip, .htm and .html files.
                dialog.Filter = string.Format(MyResource.GetString("Common.Type.SupportFileType"), "(*.txt;*.ndz;*.zip;*.htm;*.html)|*.txt;*.ndz;*.zip;*.htm;*.html");
                if (dialog.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                AddBooks(dialog.FileNames);
            }
        }

        /// <summary>
        /// 复制到手机的电子书目录，然后重读列表
        /// </summary>
        private void AddBooks(string[] files)
        {
            FileHelper helper = new FileHelper();
            foreach (string file in files)
            {
                // Every file lands directly in the top of the book folder under its own name,
                // whatever folder it came from on the computer.
                helper.CopyToDevice(file, bookFolder + Path.GetFileName(file));
            }
            // One reload after all copies rather than one per file.
            LoadBooks();
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            if (lvBooks.SelectedItems.Count == 0)
            {
                return;
            }
            // No is the default button, so pressing Enter does not delete.
            if (MessageBox.Show(this, MyResource.GetString("Common.Message.DeleteConfirm"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)
            {
                return;
            }
            List<string> paths = new List<string>();
            foreach (ListViewItem item in lvBooks.SelectedItems)
            {
                paths.Add((string)item.Tag);
            }
            // Delete returns the paths it removed; any requested path missing from that list
            // counts as failed.
            List<string> deleted = FileHelper.Delete(paths);
            // Reloading before the warning makes the list show what is really left on the phone
            // while the message is up.
            LoadBooks();
            if (deleted.Count < paths.Count)
            {
                string failed = string.Empty;
                foreach (string path in paths)
                {
                    if (!deleted.Contains(path))
                    {
                        // Each failed path goes on its own line after the failure text.
                        failed += "\n" + path;
                    }
                }
                MessageBox.Show(this, MyResource.GetString("FileManage.Message.DeleteFail") + failed, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        #endregion
    }
}
