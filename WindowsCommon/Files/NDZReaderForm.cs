/*
 * Shows a book file in a rich text box. A path that exists on disk is read directly; any other
 * path is treated as a path on the device, copied into the temp folder, and rendered according to
 * its extension. NDZ books are unzipped next to their copy, and if they hold BookInfo.xml the box
 * gets a cover, a title block and one link per chapter; clicking a link opens the matching
 * extracted file in a new reader. Text and images mostly reach the box by being put on the
 * clipboard and pasted at the caret, so loading replaces whatever is on the clipboard. The font
 * combos and color swatches restyle the whole box, and isLoadFile keeps the font handlers quiet
 * while ControlInit fills the combos.
 */
namespace WindowsCommon.Files
{
    using ICSharpCode.SharpZipLib.Zip;
    using Microsoft.VisualBasic;
    using selmevio.ndWin32;
    using System;
    using System.Data;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.IO;
    using System.Windows.Forms;
    using WindowsComputer;
    using WindowsMobile;

    public partial class NDZReaderForm : selmevio.ndWin32.GuiBaseForm
    {
        /// <summary>
        /// Path passed to the constructor. It may be a local file or a path on the device;
        /// InitControls decides which by checking File.Exists.
        /// </summary>
        private string bookFile = string.Empty;
        /// <summary>
        /// Temp-folder copy of a device book, built in InitControls. It is what gets parsed when
        /// bookFile is not a local file.
        /// </summary>
        private string bookOnPC = string.Empty;
        private System.Windows.Forms.WebBrowser objWebBrowser = new System.Windows.Forms.WebBrowser();
        /// <summary>
        /// Folder the last NDZ book was extracted to. It stays set after loading, so
        /// txtReader_LinkClicked can find chapter files in it.
        /// </summary>
        private string unZipToPath = string.Empty;

        /// <summary>
        /// Only stores the path; nothing is read here. Loading happens later in InitControls, when
        /// the base form calls it.
        /// </summary>
        public NDZReaderForm(string file)
        {
            this.InitializeComponent();
            this.bookFile = file;
        }

        /// <summary>
        /// Rebuilds the box font from both combos, so a change to either combo applies the current
        /// pair of values.
        /// </summary>
        private void cbo_Font_SelectedIndexChanged(object sender, EventArgs e)
        {
            // ControlInit sets this flag while it fills and preselects the combos, so those
            // programmatic changes don't rebuild the font.
            if (!this.isLoadFile)
            {
                try
                {
                    // If the size text is empty or does not parse, float.Parse throws and the
                    // empty catch leaves the current font unchanged.
                    this.txtReader.Font = new System.Drawing.Font(this.cbo_Font.Text, float.Parse(this.cbo_FontSize.Text));
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Same rebuild as cbo_Font_SelectedIndexChanged, fired from the size combo.
        /// </summary>
        private void cbo_FontSize_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!this.isLoadFile)
            {
                try
                {
                    this.txtReader.Font = new System.Drawing.Font(this.cbo_Font.Text, float.Parse(this.cbo_FontSize.Text));
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Fills the font and size combos, selects the box's current font in them, and copies the
        /// box colors into the two swatches. InitControls calls it after loading for a local file
        /// and before loading for a device file.
        /// </summary>
        private void ControlInit()
        {
            this.cbo_Font.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cbo_FontSize.DropDownStyle = ComboBoxStyle.DropDownList;
            this.isLoadFile = true;
            this.cbo_Font.Items.Clear();
            foreach (FontFamily family in FontFamily.Families)
            {
                this.cbo_Font.Items.Add(family.Name);
            }
            this.cbo_FontSize.Items.Clear();
            // Point sizes from 8 to 72. The hex entries are 16, 18, 22, 24, 26, 28, 36, 48 and 72.
            int[] numArray = new int[] { 8, 9, 10, 11, 12, 14, 0x10, 0x12, 20, 0x16, 0x18, 0x1a, 0x1c, 0x24, 0x30, 0x48 };
            foreach (int num in numArray)
            {
                this.cbo_FontSize.Items.Add(num);
            }
            // The size goes in as text, so a 9-point font gives "9" and selects the matching item.
            this.cbo_FontSize.Text = this.txtReader.Font.Size.ToString();
            this.cbo_Font.Text = this.txtReader.Font.Name;
            this.isLoadFile = false;
            this.pic_BackColor.BackColor = this.txtReader.BackColor;
            this.pic_FontColor.BackColor = this.txtReader.ForeColor;
        }

        /// <summary>
        /// Looks in dir for a file whose name starts with filename and returns its full path, or an
        /// empty string when there is no match or an error occurs. If several files match, the last
        /// one listed wins.
        /// </summary>
        private string FindFile(string dir, string filename, bool chilederDir)
        {
            string fullName = string.Empty;
            DirectoryInfo info = new DirectoryInfo(dir);
            try
            {
                foreach (FileInfo info2 in info.GetFiles())
                {
                    string name = info2.Name;
                    if (name.StartsWith(filename))
                    {
                        fullName = info2.FullName;
                    }
                }
                // The link handler passes false here, so only the extraction folder itself is
                // searched.
                if (chilederDir)
                {
                    foreach (DirectoryInfo info3 in info.GetDirectories())
                    {
                        fullName = this.FindFile(info3.FullName, filename, chilederDir);
                    }
                }
            }
            catch (Exception)
            {
            }
            return fullName;
        }

        /// <summary>
        /// Reads a file as text, using the encoding that ZipHelper.CheckEncoding picks. For
        /// .htm/.html names it renders the markup in the hidden browser and returns the body's
        /// visible text. Any failure returns an empty string.
        /// </summary>
        private string FormatHtml(string file)
        {
            string str = string.Empty;
            try
            {
                // The extension checks below match upper-case names too; the path keeps its case,
                // which a case-sensitive file system needs to open the file.
                file = file.Trim();
                using (StreamReader reader = new StreamReader(file, ZipHelper.CheckEncoding(file)))
                {
                    str = reader.ReadToEnd();
                }
                if (file.ToLower().EndsWith(".htm") || file.ToLower().EndsWith(".html"))
                {
                    // OpenNew and Write replace the hidden browser's page with this file's markup,
                    // so OuterText reflects only this file.
                    this.objWebBrowser.Document.OpenNew(false);
                    this.objWebBrowser.ScriptErrorsSuppressed = true;
                    this.objWebBrowser.Document.Write(str);
                    // Each non-overlapping pair of newlines is collapsed once. For example,
                    // "a\n\n\nb" becomes "a\n\nb".
                    str = this.objWebBrowser.Document.Body.OuterText.Replace("\n\n", "\n");
                }
            }
            catch (Exception)
            {
                str = string.Empty;
            }
            return str;
        }

        /// <summary>
        /// Extracts an NDZ archive and writes its contents into the box. With BookInfo.xml it
        /// writes a cover, details and chapter links, then makes the box read-only. Without it, the
        /// inner zips are unpacked and every extracted file is pasted as a name followed by its
        /// text.
        /// </summary>
        private string FormatNDZ(string file)
        {
            // Clears the box first so that the pastes and SelectedText inserts that follow build
            // the page from the top.
            this.txtReader.Text = "";
            // Extracts into a folder named after the archive, beside it. For example,
            // C:\Temp\book.ndz extracts to C:\Temp\book\.
            this.unZipToPath = Path.Combine(Path.GetDirectoryName(file), Path.GetFileNameWithoutExtension(file)) + @"\";
            ZipHelper.CheckFolder(this.unZipToPath);
            ZipHelper.unzip(file, this.unZipToPath);
            Application.DoEvents();
            string path = Path.Combine(this.unZipToPath, "cover.jpg");
            if (File.Exists(path))
            {
                // The alignment is set before the paste so the cover image goes in centered.
                this.txtReader.SelectionAlignment = HorizontalAlignment.Center;
                Image image = null;
                try
                {
                    // The clone lets the pasted image stand apart from the Image that FromFile
                    // loaded. If the cover cannot be loaded, a "cover" image from the resource
                    // library is pasted instead.
                    image = (Image)Image.FromFile(path).Clone();
                }
                catch
                {
                    image = ResourceDll.ResourceDll.GetInstance().GetImage("cover");
                }
                // Passing false means the image is not left on the clipboard after the application
                // exits. Paste then inserts it at the caret.
                Clipboard.SetDataObject(image, false);
                this.txtReader.Paste();
            }
            Application.DoEvents();
            string filename = Path.Combine(this.unZipToPath, "BookInfo.xml");
            if (File.Exists(filename))
            {
                DataSet set = new DataSet();
                set.ReadXml(filename);
                DataTable table = set.Tables["book"];
                // The whole details block shares one try, so a missing column, such as name or
                // author, or a bad updatetime stops the block at that point. Anything written
                // before the failure stays in the box.
                if (table.Rows.Count > 0)
                {
                    try
                    {
                        string str3 = Convert.ToString(table.Rows[0]["name"]);
                        this.txtReader.SelectionFont = new Font(new FontFamily("Arial"), 14f, FontStyle.Bold);
                        this.txtReader.SelectionAlignment = HorizontalAlignment.Center;
                        // Assigning SelectedText inserts at the caret and takes on the
                        // SelectionFont, alignment and color set just before it. That is why each
                        // piece sets its style again first.
                        this.txtReader.SelectedText = "\n";
                        this.txtReader.SelectionFont = new Font(new FontFamily("Arial"), 14f, FontStyle.Bold);
                        this.txtReader.SelectionAlignment = HorizontalAlignment.Center;
                        this.txtReader.SelectedText = str3 + "\n";
                        string str4 = MyResource.GetString("Book.OpenNDZ.Author") + Convert.ToString(table.Rows[0]["author"]);
                        this.txtReader.SelectionAlignment = HorizontalAlignment.Left;
                        this.txtReader.SelectionColor = Color.FromArgb(0, 0x80, 0x80);
                        this.txtReader.SelectionFont = new Font(new FontFamily("Arial"), 12f, FontStyle.Regular);
                        this.txtReader.SelectedText = str4 + "\n";
                        // For example, an updatetime of 2 p.m. on 5 March, 2021, formats as
                        // "03/05/2021 14:00". It appears on its own indented line under the
                        // localized label.
                        DateTime time = Convert.ToDateTime(table.Rows[0]["updatetime"]);
                        string str5 = MyResource.GetString("Book.OpenNDZ.Update") + "\n    " + time.ToString("MM/dd/yyyy HH:mm");
                        this.txtReader.SelectionAlignment = HorizontalAlignment.Left;
                        this.txtReader.SelectionColor = Color.FromArgb(0, 0x80, 0x80);
                        this.txtReader.SelectionFont = new Font(new FontFamily("Arial"), 12f, FontStyle.Regular);
                        this.txtReader.SelectedText = "\n" + str5 + "\n";
                        string str6 = MyResource.GetString("Book.OpenNDZ.Summary") + "\n    " + Convert.ToString(table.Rows[0]["summary"]);
                        this.txtReader.SelectionAlignment = HorizontalAlignment.Left;
                        this.txtReader.SelectionFont = new Font(new FontFamily("Arial"), 12f, FontStyle.Regular);
                        this.txtReader.SelectionColor = Color.FromArgb(0, 0x80, 0x80);
                        this.txtReader.SelectedText = str6 + "\n";
                    }
                    catch (Exception)
                    {
                    }
                }
                // This is read whenever BookInfo.xml exists, independently of the book table. Each
                // row's ChapterName becomes one clickable link.
                DataTable table2 = set.Tables["ChapterInfo"];
                if (table2.Rows.Count > 0)
                {
                    string founally = MyResource.GetString("SMS.Columns.FoldName");
                    this.txtReader.SelectionAlignment = HorizontalAlignment.Left;
                    this.txtReader.SelectionFont = new Font(new FontFamily("Arial"), 12f, FontStyle.Regular);
                    this.txtReader.SelectedText = founally;
                    for (int i = 0; i < table2.Rows.Count; i++)
                    {
                        string str8 = table2.Rows[i]["ChapterName"].ToString();
                        Path.Combine(this.unZipToPath, str8);
                        string s = Path.GetFileNameWithoutExtension(str8);
                        this.txtReader.SelectedText = "\r\n";
                        // The link text is the chapter file name without its extension.
                        // txtReader_LinkClicked uses it as a prefix to find the file again.
                        this.txtReader.InsertLink("\n" + s, this.txtReader.Text.Length);
                    }
                }
                // With a table of contents shown, the style controls are disabled and the box is
                // made read-only.
                this.SetControl(false);
            }
            else
            {
                // Without BookInfo.xml, only the zip files at the top of the extraction folder are
                // unpacked, all into contentFile\. A zip that fails is skipped, and the rest are
                // still tried.
                string[] files = Directory.GetFiles(this.unZipToPath);
                string str10 = Path.Combine(this.unZipToPath, @"contentFile\");
                ZipHelper.CheckFolder(str10);
                for (int j = 0; j < files.Length; j++)
                {
                    try
                    {
                        string str11 = files[j];
                        if (str11.EndsWith(".zip", StringComparison.OrdinalIgnoreCase))
                        {
                            ZipHelper.unzip(str11, str10);
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
                // Each extracted file appears as its trimmed name on a new line, followed by its
                // text from FormatHtml. The name line is left out when the name is blank.
                foreach (string str12 in Directory.GetFiles(str10))
                {
                    string str13 = Path.GetFileNameWithoutExtension(str12).Trim();
                    if (!string.IsNullOrEmpty(str13))
                    {
                        Clipboard.SetDataObject("\r\n" + str13, false);
                        this.txtReader.Paste();
                    }
                    Clipboard.SetDataObject("\r\n" + this.FormatHtml(str12), false);
                    this.txtReader.Paste();
                }
                // The extraction folder is cleared after this branch, because these contents have
                // already been pasted and no links point into it.
                ZipHelper.ClearFolder(this.unZipToPath);
            }
            return "";
        }

        /// <summary>
        /// Unpacks a .zip into a temp subfolder named after the file, then pastes each file's name
        /// and text the same way the NDZ fallback branch does. For example, book.zip goes to
        /// %TEMP%\book.zip\.
        /// </summary>
        private void FormatZip(string file)
        {
            string tempPath = Path.GetTempPath();
            string fileName = Path.GetFileName(file);
            string path = Path.Combine(tempPath, fileName + @"\");
            ZipHelper.CheckFolder(path);
            try
            {
                // For a name that does not end in .zip, nothing is unpacked. The loop below then
                // lists whatever the folder already holds.
                if (file.EndsWith(".zip", StringComparison.OrdinalIgnoreCase))
                {
                    ZipHelper.unzip(file, path);
                }
            }
            catch (Exception)
            {
            }
            foreach (string str4 in Directory.GetFiles(path))
            {
                string str5 = Path.GetFileNameWithoutExtension(str4).Trim();
                if (!string.IsNullOrEmpty(str5))
                {
                    Clipboard.SetDataObject("\r\n" + str5, false);
                    this.txtReader.Paste();
                }
                Clipboard.SetDataObject("\r\n" + this.FormatHtml(str4), false);
                this.txtReader.Paste();
            }
            ZipHelper.ClearFolder(this.unZipToPath);
            // Makes the box read-only after loading, without disabling the style controls.
            this.txtReader.ReadOnly = true;
        }

        /// <summary>
        /// The check is case-sensitive, so a name ending in ".JPG" is not treated as a picture.
        /// </summary>
        private bool IsPic(string file)
        {
            return (((file.EndsWith(".jpg") || file.EndsWith(".png")) || file.EndsWith(".gif")));
        }

        /// <summary>
        /// Uses the shared color dialog. On OK, the new color is applied to the box and mirrored in
        /// the swatch; Cancel changes nothing.
        /// </summary>
        private void pic_BackColor_Click(object sender, EventArgs e)
        {
            if (this.col_Dialog.ShowDialog() == DialogResult.OK)
            {
                this.txtReader.BackColor = this.col_Dialog.Color;
                this.pic_BackColor.BackColor = this.txtReader.BackColor;
            }
        }

        private void pic_FontColor_Click(object sender, EventArgs e)
        {
            if (this.col_Dialog.ShowDialog() == DialogResult.OK)
            {
                this.txtReader.ForeColor = this.col_Dialog.Color;
                this.pic_FontColor.BackColor = this.txtReader.ForeColor;
            }
        }

        /// <summary>
        /// Used only for local files. A name ending in lower-case ".zip" goes to FormatZip, a
        /// picture is pasted as a thumbnail, and any other name leaves the box empty.
        /// </summary>
        private void ReadFile(string file)
        {
            if (file.EndsWith(".zip"))
            {
                this.FormatZip(file);
            }
            else if (this.IsPic(file))
            {
                try
                {
                    if (File.Exists(file))
                    {
                        Image image = (Image)Image.FromFile(file).Clone();
                        // The width given to GetThumbnail is the box width minus 200, so a
                        // 775-pixel box asks for 575 pixels. The image's own height is passed
                        // along with it.
                        Image thumbnail = ImageClass.GetThumbnail(image, this.txtReader.Width - 200, image.Height, true);
                        Clipboard.SetDataObject(thumbnail, false);
                        this.txtReader.Paste();
                        image.Dispose();
                    }
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// true enables the style controls and editing; false disables the controls and makes the
        /// box read-only.
        /// </summary>
        private void SetControl(bool end)
        {
            this.cbo_Font.Enabled = end;
            this.cbo_FontSize.Enabled = end;
            this.pic_FontColor.Enabled = end;
            this.pic_BackColor.Enabled = end;
            this.txtReader.ReadOnly = !end;
        }

        /// <summary>
        /// Opens a chapter link from an NDZ table of contents. It finds the extracted file whose
        /// name starts with the trimmed link text and shows it in a new, non-modal reader.
        /// </summary>
        private void txtReader_LinkClicked(object sender, LinkClickedEventArgs e)
        {
            string text = e.LinkText.Trim();
            // This needs an extraction folder that still exists. The no-BookInfo branch of
            // FormatNDZ clears that folder, so after it links find nothing.
            if ((!string.IsNullOrEmpty(this.unZipToPath) && Directory.Exists(this.unZipToPath)) && !string.IsNullOrEmpty(text))
            {
                string file = this.FindFile(this.unZipToPath, text, false);
                if (File.Exists(file))
                {
                    // The new form gets a local path that exists, so its InitControls takes the
                    // ReadFile route.
                    NDZReaderForm form = new NDZReaderForm(file);
                    form.Show();
                }
            }
        }

        /// <summary>
        /// True only while ControlInit fills the combos. The two font handlers check it.
        /// </summary>
        private bool isLoadFile;
        private bool indent;

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Loading hook run by the base form. It shows a wait form, loads the book either locally
        /// or from the device, and closes the wait form at the end of both branches.
        /// </summary>
        protected override void InitControls()
        {
            base.InitControls();
            WaitForm waitForm = new WaitForm();
            if (File.Exists(this.bookFile))
            {
                string str = Path.GetFileNameWithoutExtension(this.bookFile);
                waitForm.ShowAndSetText(string.Format(MyResource.GetString("Book.OpenNDZ.Wait"), str));
                // Clears the hidden browser's page. FormatHtml later writes HTML through this
                // browser's Document.
                this.objWebBrowser.DocumentText = "";
                this.ReadFile(this.bookFile);
                this.ControlInit();
            }
            else
            {
                // Gets the file name for the wait message from the last backslash-separated part.
                // For example, \Books\a.ndz gives a.ndz.
                string[] strArray = this.bookFile.Split(new char[] { '\\' });
                waitForm.ShowAndSetText(string.Format(MyResource.GetString("Book.OpenNDZ.Wait"), strArray[strArray.Length - 1]));
                Application.DoEvents();
                // Builds the temp path from the part after the last backslash. The search starts
                // one character before the end, so a trailing backslash is skipped: \Books\a.ndz
                // gives Temp\a.ndz, and \Books\dir\ gives Temp\dir.
                this.bookOnPC = ComputerFolder.Temp.TrimEnd(new char[] { '\\' }) + @"\" + Strings.Mid(this.bookFile, Strings.InStrRev(this.bookFile, @"\", this.bookFile.Length - 1, CompareMethod.Binary)).Trim(new char[] { '\\' });
                // If no device is connected or the agent check fails, the form closes without
                // loading. If the copy fails, the form stays open and empty.
                if (Device.Instance.IsConnected && Agent.IsCorrect)
                {
                    FileHelper helper = new FileHelper();
                    if (helper.CopyFromDevice(this.bookFile, this.bookOnPC))
                    {
                        // Here ControlInit runs before the content is loaded, so the combos show
                        // the box's default font rather than styles set while loading.
                        this.ControlInit();
                        this.objWebBrowser.DocumentText = "";
                        // These extension checks are case-sensitive. Any other extension,
                        // including upper-case ones, is read as plain text by FormatHtml, which
                        // only renders markup for .htm/.html names.
                        if (this.bookFile.EndsWith(".htm") || this.bookFile.EndsWith(".html"))
                        {
                            this.txtReader.Text = this.FormatHtml(this.bookOnPC);
                        }
                        else if (this.bookFile.EndsWith(".ndz"))
                        {
                            this.FormatNDZ(this.bookOnPC);
                        }
                        else if (this.bookFile.EndsWith(".zip"))
                        {
                            this.FormatZip(this.bookOnPC);
                        }
                        else
                        {
                            this.txtReader.Text = this.FormatHtml(this.bookOnPC);
                        }
                    }
                }
                else
                {
                    base.Close();
                }
            }
            waitForm.Close();
        }

        /// <summary>
        /// Localization hook from the base form. It sets the window title and the exit button text
        /// from resource keys.
        /// </summary>
        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = MyResource.GetString("Backup.Book");
            this.btnClose.ndText = MyResource.GetString("Common.Button.Exit");
        }

        /// <summary>
        /// Skin hook from the base form. The background is assigned before CreateControlRegion is
        /// called, because that call is handed ndGuiBackground.
        /// </summary>
        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            this.ndGuiBackground = ResourceDll.ResourceDll.GetInstance().GetImage("background_white_small");
            this.btnClose.ndImageMouseDown = ResourceDll.ResourceDll.GetInstance().GetImage("button_d");
            this.btnClose.ndImageMouseHover = ResourceDll.ResourceDll.GetInstance().GetImage("button_h");
            this.btnClose.ndImageMouseLeave = ResourceDll.ResourceDll.GetInstance().GetImage("button");
            selmevio.ndWin32.BitmapRegion.CreateControlRegion(this, base.ndGuiBackground);
        }
    }
}
