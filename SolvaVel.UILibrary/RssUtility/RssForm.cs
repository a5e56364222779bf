/*
 * Reads RSS and Atom feeds the user subscribes to and can send a feed's articles to the phone as
 * one text file. The feed list is a tab-separated UTF-8 file in the data folder. InitControls
 * loads it, and SaveFeeds rewrites it in full after every add, delete or title change. Selecting a
 * feed calls ReadFeed, which downloads and parses it through Read on the UI thread while a wait
 * form is shown. ShowItems then replaces the items list that the article view and the send button
 * use. The updatingTitle flag stops ReadFeed's own list update from starting another read.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;
using PriviZo.SDK.Utility;
using PriviZo.Windows.Controls;
using selmevio.ndWin32;
using WindowsMobile;
using FileHelper = WindowsMobile.FileHelper;

namespace SolvaVel.UILibrary.RssUtility
{
    /// <summary>
    /// RSS 阅读：订阅的频道（电脑上 Data\RssFeeds.txt，每行"地址 Tab 标题"），选中频道时通过 HTTP 读取
    /// 它的文章（RSS 的 item 或 Atom 的 entry），显示标题、日期和内容；"发送到手机"把频道的文章写成一个
    /// 文本文件放进手机电子书目录的 RssNews 子目录，在手机的阅读器里看。
    /// </summary>
    public class RssForm : GuiBaseForm
    {
        private IContainer components = null;
        private Label lblUrl;
        private TextBox txtUrl;
        private ndButton btnAdd;
        private Label lblFeeds;
        private ListBox lstFeeds;
        private ndButton btnDelete;
        private ListView lvItems;
        private TextBox txtContent;
        private ndButton btnRefresh;
        private ndButton btnSendToPhone;
        private ndButton btn_exit;

        /// <summary>
        /// 选中频道最近读到的文章
        /// </summary>
        private List<RssItem> items = new List<RssItem>();

        /// <summary>
        /// 正在换上频道的新标题，选中项的变化不再读取
        /// </summary>
        private bool updatingTitle;

        /// <param name="myPhone">当前手机（MyPCSuite.MyPhone）</param>
        public RssForm(MyPCSuite.Phone myPhone)
        {
            InitializeComponent();
        }

        /// <summary>
        /// 订阅的频道列表文件
        /// </summary>
        private static string FeedsFile
        {
            // Each line is "url<Tab>title"; the title may be empty, in which case the feed is
            // shown by its URL.
            get { return Folder.DataFolder + "RssFeeds.txt"; }
        }

        #region 界面

        private void InitializeComponent()
        {
            this.components = new Container();
            this.lblUrl = new Label();
            this.txtUrl = new TextBox();
            this.btnAdd = new ndButton();
            this.lblFeeds = new Label();
            this.lstFeeds = new ListBox();
            this.btnDelete = new ndButton();
            this.lvItems = new ListView();
            this.txtContent = new TextBox();
            this.btnRefresh = new ndButton();
            this.btnSendToPhone = new ndButton();
            this.btn_exit = new ndButton();
            this.SuspendLayout();

            this.lblUrl.Location = new Point(30, 48);
            this.lblUrl.Size = new Size(100, 20);
            this.lblUrl.BackColor = Color.Transparent;
            this.txtUrl.Name = "txtUrl";
            this.txtUrl.Location = new Point(130, 45);
            this.txtUrl.Size = new Size(359, 21);
            this.InitButton(this.btnAdd, "btnAdd", new Point(495, 44), new Size(75, 23));
            this.btnAdd.Click += new EventHandler(this.btnAdd_Click);
            this.lblFeeds.Location = new Point(30, 76);
            this.lblFeeds.Size = new Size(180, 20);
            this.lblFeeds.BackColor = Color.Transparent;
            this.lstFeeds.Name = "lstFeeds";
            this.lstFeeds.Location = new Point(30, 98);
            this.lstFeeds.Size = new Size(180, 300);
            this.lstFeeds.SelectedIndexChanged += new EventHandler(this.lstFeeds_SelectedIndexChanged);
            this.InitButton(this.btnDelete, "btnDelete", new Point(135, 405), new Size(75, 23));
            this.btnDelete.Click += new EventHandler(this.btnDelete_Click);
            this.lvItems.Name = "lvItems";
            this.lvItems.Location = new Point(220, 98);
            this.lvItems.Size = new Size(350, 170);
            this.lvItems.View = View.Details;
            this.lvItems.FullRowSelect = true;
            this.lvItems.HideSelection = false;
            this.lvItems.MultiSelect = false;
            this.lvItems.Columns.Add("title", "", 220);
            this.lvItems.Columns.Add("date", "", 110);
            this.lvItems.SelectedIndexChanged += new EventHandler(this.lvItems_SelectedIndexChanged);
            this.txtContent.Name = "txtContent";
            this.txtContent.Location = new Point(220, 276);
            this.txtContent.Size = new Size(350, 122);
            this.txtContent.Multiline = true;
            this.txtContent.ReadOnly = true;
            this.txtContent.ScrollBars = ScrollBars.Vertical;
            this.InitButton(this.btnRefresh, "btnRefresh", new Point(220, 405), new Size(75, 23));
            this.btnRefresh.Click += delegate { ReadFeed(); };
            this.InitButton(this.btnSendToPhone, "btnSendToPhone", new Point(301, 405), new Size(110, 23));
            this.btnSendToPhone.Click += new EventHandler(this.btnSendToPhone_Click);
            this.InitButton(this.btn_exit, "btn_exit", new Point(495, 445), new Size(75, 23));
            this.btn_exit.Click += delegate { this.Close(); };

            this.ClientSize = new Size(600, 485);
            this.Controls.AddRange(new Control[] { lblUrl, txtUrl, btnAdd, lblFeeds, lstFeeds, btnDelete, lvItems, txtContent, btnRefresh, btnSendToPhone, btn_exit });
            this.MaximizeBox = false;
            this.Name = "RssForm";
            this.ndGuiPositionData = "180,60,20,55";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ResumeLayout(false);
        }

        protected override void InitControls()
        {
            base.InitControls();
            if (File.Exists(FeedsFile))
            {
                foreach (string line in File.ReadAllLines(FeedsFile, Encoding.UTF8))
                {
                    // A line without a tab gives a feed with an empty title; lines whose URL is
                    // blank are skipped, and titles are kept untrimmed.
                    string[] parts = line.Split('\t');
                    if (parts[0].Trim().Length > 0)
                    {
                        lstFeeds.Items.Add(new RssFeed(parts[0].Trim(), parts.Length > 1 ? parts[1] : string.Empty));
                    }
                }
            }
            EnableButtons();
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Main.Button.Rss");
            lblUrl.Text = MyResource.GetString("Rss.Label.Url");
            lblFeeds.Text = MyResource.GetString("Rss.Label.Feeds");
            lvItems.Columns[0].Text = MyResource.GetString("Rss.Columns.Title");
            lvItems.Columns[1].Text = MyResource.GetString("Rss.Columns.Date");
            btnAdd.ndText = MyResource.GetString("Common.Button.Add");
            btnDelete.ndText = MyResource.GetString("Common.Button.Delete");
            btnRefresh.ndText = MyResource.GetString("Common.Button.Refresh");
            btnSendToPhone.ndText = MyResource.GetString("Rss.Button.SendToPhone");
            btn_exit.ndText = MyResource.GetString("Common.Button.Exit");
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetDialogSkin(btnAdd, btnDelete, btnRefresh, btnSendToPhone, btn_exit);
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
            // Delete and refresh need a selected feed; sending needs articles from the last read,
            // which ShowItems keeps in items.
            btnDelete.Enabled = lstFeeds.SelectedItem != null;
            btnRefresh.Enabled = lstFeeds.SelectedItem != null;
            btnSendToPhone.Enabled = items.Count > 0;
        }

        #endregion

        #region 频道

        private void SaveFeeds()
        {
            Folder.CheckFolder(Folder.DataFolder);
            List<string> lines = new List<string>();
            foreach (RssFeed feed in lstFeeds.Items)
            {
                // The file is rewritten whole from the list, so its line order follows the list
                // order.
                lines.Add(feed.Url + "\t" + feed.Title);
            }
            File.WriteAllLines(FeedsFile, lines.ToArray(), Encoding.UTF8);
        }

        /// <summary>
        /// 订阅地址栏里的频道（已订阅时只选中它），随即读取
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            string url = txtUrl.Text.Trim();
            if (url.Length == 0)
            {
                return;
            }
            foreach (RssFeed feed in lstFeeds.Items)
            {
                // URLs match case-insensitively; an existing feed is only selected, which reads it
                // if the selection actually changes.
                if (string.Equals(feed.Url, url, StringComparison.OrdinalIgnoreCase))
                {
                    lstFeeds.SelectedItem = feed;
                    return;
                }
            }
            lstFeeds.Items.Add(new RssFeed(url, string.Empty));
            SaveFeeds();
            txtUrl.Text = string.Empty;
            // Selecting the new last item raises SelectedIndexChanged, which reads the feed at
            // once and can fill in its title.
            lstFeeds.SelectedIndex = lstFeeds.Items.Count - 1;
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            if (lstFeeds.SelectedItem == null)
            {
                return;
            }
            if (MessageBox.Show(this, MyResource.GetString("Common.Message.DeleteConfirm"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)
            {
                return;
            }
            lstFeeds.Items.Remove(lstFeeds.SelectedItem);
            SaveFeeds();
            // The removed feed's articles are still on screen, so the article list is emptied
            // explicitly.
            ShowItems(new List<RssItem>());
        }

        private void lstFeeds_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!updatingTitle)
            {
                ReadFeed();
            }
        }

        /// <summary>
        /// 读取选中的频道并列出文章；频道的标题记入列表。读不到时提示并清空文章列表。
        /// </summary>
        private void ReadFeed()
        {
            RssFeed feed = lstFeeds.SelectedItem as RssFeed;
            if (feed == null)
            {
                ShowItems(new List<RssItem>());
                return;
            }
            WaitForm frmWait = new WaitForm();
            frmWait.ShowAndSetText(MyResource.GetString("Common.ConnectInternet"));
            List<RssItem> list = new List<RssItem>();
            string title = null;
            string error = null;
            try
            {
                // On any of the caught errors title stays null; the error branch below is checked
                // first, so title.Length is only used after a successful read.
                title = Read(feed.Url, list);
            }
            catch (WebException ex)
            {
                error = ex.Message;
            }
            catch (XmlException ex)
            {
                error = ex.Message;
            }
            catch (UriFormatException ex)
            {
                error = ex.Message;
            }
            catch (NotSupportedException ex)
            {
                error = ex.Message;
            }
            // The wait form is closed before the articles are shown or a message box appears.
            frmWait.Close();
            ShowItems(list);
            if (error != null)
            {
                MessageBox.Show(this, MyResource.GetString("Rss.Message.FetchFail") + "\n" + feed.Url + "\n" + error, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            else if (title.Length > 0 && title != feed.Title)
            {
                feed.Title = title;
                int index = lstFeeds.SelectedIndex;
                updatingTitle = true;
                // Reassigning the same object makes the ListBox show its new ToString text.
                // updatingTitle is set around this and the reselect so that any
                // SelectedIndexChanged they raise doesn't read the feed again.
                lstFeeds.Items[index] = feed;
                lstFeeds.SelectedIndex = index;
                updatingTitle = false;
                SaveFeeds();
            }
        }

        private void ShowItems(List<RssItem> list)
        {
            // The passed list becomes items itself, not a copy; every caller passes a fresh list.
            items = list;
            lvItems.Items.Clear();
            foreach (RssItem item in items)
            {
                ListViewItem row = new ListViewItem(item.Title);
                row.SubItems.Add(item.Date);
                row.Tag = item;
                lvItems.Items.Add(row);
            }
            // No article is selected after the rows are rebuilt, so the content box is emptied.
            txtContent.Text = string.Empty;
            EnableButtons();
        }

        private void lvItems_SelectedIndexChanged(object sender, EventArgs e)
        {
            // MultiSelect is off, so the count is 0 or 1; with nothing selected the content box
            // empties.
            txtContent.Text = lvItems.SelectedItems.Count == 1 ? ((RssItem)lvItems.SelectedItems[0].Tag).ToText() : string.Empty;
        }

        #endregion

        #region 发送到手机

        /// <summary>
        /// 把选中频道的文章写成"频道标题.txt"，复制到手机电子书目录的 RssNews 子目录
        /// </summary>
        private void btnSendToPhone_Click(object sender, EventArgs e)
        {
            RssFeed feed = lstFeeds.SelectedItem as RssFeed;
            if (feed == null || items.Count == 0)
            {
                return;
            }
            // The text starts with the feed's display name (title or URL), then each article's
            // lines, with a blank line after every block.
            StringBuilder text = new StringBuilder(feed.ToString()).Append("\r\n\r\n");
            foreach (RssItem item in items)
            {
                text.Append(item.ToText()).Append("\r\n\r\n");
            }
            string name = feed.ToString();
            // Characters Windows forbids in file names are replaced, e.g. "News: A/B" becomes
            // "News_ A_B.txt".
            foreach (char c in "\\/:*?\"<>|")
            {
                name = name.Replace(c, '_');
            }
            string local = Folder.TempFolder + name + ".txt";
            Folder.CheckFolder(Folder.TempFolder);
            File.WriteAllText(local, text.ToString(), Encoding.UTF8);
            string book = new DeviceFolder().Book;
            // An empty Book path means nothing is copied and the failure message is shown; the
            // temporary file is deleted either way.
            bool result = book.Length > 0 && new FileHelper().CopyToDevice(local, book + "RssNews\\" + name + ".txt");
            File.Delete(local);
            if (result)
            {
                MessageBox.Show(this, MyResource.GetString("Rss.Message.SendSuccess"), MyResource.GetString("Sucessed"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            else
            {
                MessageBox.Show(this, MyResource.GetString("Rss.Message.SendFail"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        #endregion

        #region 读取频道

        /// <summary>
        /// 通过 HTTP 读取频道，文章加到 list，返回频道的标题（没有时为空字符串）。
        /// RSS 0.9x/1.0/2.0 的 item 和 Atom 的 entry 都按名称（不计命名空间）读取。
        /// </summary>
        private static string Read(string url, List<RssItem> list)
        {
            XmlDocument doc = new XmlDocument();
            // With no resolver, external DTDs and entities are not fetched while the document
            // loads.
            doc.XmlResolver = null;
            using (WebClient client = new WebClient())
            using (MemoryStream stream = new MemoryStream(client.DownloadData(url)))
            {
                doc.Load(stream);
            }
            // RSS puts the title under channel. An Atom feed has no channel child, so the root
            // element itself supplies the title.
            XmlElement channel = Child(doc.DocumentElement, "channel") ?? doc.DocumentElement;
            // All elements are scanned in document order. Items are found whether they sit inside
            // channel (RSS 2.0) or beside it (RSS 1.0).
            foreach (XmlElement element in doc.GetElementsByTagName("*"))
            {
                if (element.LocalName == "item" || element.LocalName == "entry")
                {
                    RssItem item = new RssItem();
                    item.Title = Value(element, "title");
                    item.Link = Value(element, "link");
                    // The first present name wins: RSS pubDate, Atom published or updated, or a
                    // namespaced date such as "dc:date".
                    item.Date = Value(element, "pubDate", "published", "updated", "date");
                    item.Description = PlainText(Value(element, "description", "summary", "content"));
                    list.Add(item);
                }
            }
            return Value(channel, "title");
        }

        private static XmlElement Child(XmlElement parent, string localName)
        {
            foreach (XmlNode node in parent.ChildNodes)
            {
                // Only direct children count, and the match uses the local name, so "dc:date"
                // matches "date".
                if (node is XmlElement && node.LocalName == localName)
                {
                    return (XmlElement)node;
                }
            }
            return null;
        }

        /// <summary>
        /// 第一个有的子元素的文字；Atom 的 link 取 href
        /// </summary>
        private static string Value(XmlElement parent, params string[] localNames)
        {
            foreach (string name in localNames)
            {
                XmlElement child = Child(parent, name);
                if (child != null)
                {
                    string text = child.InnerText.Trim();
                    // A child with text gives its text, while an empty one such as Atom's link
                    // gives its href attribute, possibly empty. Either way the search ends at the
                    // first present name, and only the first child of that name is used.
                    return text.Length == 0 ? child.GetAttribute("href") : text;
                }
            }
            return string.Empty;
        }

        /// <summary>
        /// 去掉 HTML 标记、还原字符实体
        /// </summary>
        private static string PlainText(string html)
        {
            // Line breaks and paragraph ends become CRLF before other tags are removed, so
            // "a<br/>b</p>" gives "a\r\nb\r\n". Decoding comes last, so escaped markup like
            // "&lt;b&gt;" ends up as the text "<b>".
            string text = Regex.Replace(html, "<br\\s*/?>|</p>", "\r\n", RegexOptions.IgnoreCase);
            text = Regex.Replace(text, "<[^>]*>", string.Empty);
            return WebUtility.HtmlDecode(text).Trim();
        }

        #endregion

        /// <summary>
        /// 订阅的频道：地址和标题
        /// </summary>
        private class RssFeed
        {
            public RssFeed(string url, string title)
            {
                Url = url;
                Title = title;
            }

            public string Url;
            public string Title;

            public override string ToString()
            {
                // An empty title falls back to the URL, which the list box shows and which also
                // names the file sent to the phone.
                return Title.Length > 0 ? Title : Url;
            }
        }

        /// <summary>
        /// 频道里的一篇文章
        /// </summary>
        private class RssItem
        {
            public string Title = string.Empty;
            public string Link = string.Empty;
            public string Date = string.Empty;
            public string Description = string.Empty;

            /// <summary>
            /// 标题、日期、内容和链接，一项一行
            /// </summary>
            public string ToText()
            {
                // Empty fields still take their line, so every article is exactly four lines.
                return Title + "\r\n" + Date + "\r\n" + Description + "\r\n" + Link;
            }
        }
    }
}
