/*
 * Runs a wizard dialog that copies the iPhone address book databases to temporary files, lists the
 * contacts, and writes each contact the user selects as a .vcf file in a per-day folder under the
 * temp directory. A device connect event is posted to the UI thread, which loads the contacts.
 * UpdateUI switches the panels and buttons between five numbered states as loading and export
 * proceed. All loading and export run on the UI thread, with Application.DoEvents keeping progress
 * bars painted. The static ShowDialog hands the export folder path to the caller before the dialog
 * opens.
 */
namespace ContactSyncGuide
{
    using ContactSyncGuide.Properties;
    using MobileSyncGuide;
    using selmevio.ndWin32;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Drawing;
    using System.IO;
    using System.Windows.Forms;

    public partial class ContactSyncGuideForm : ndGuiForm
    {
        /// <summary>
        /// Device path of the contacts database. LoadContact may rewrite this and the next path
        /// from the root account's directory to the mobile account's directory, so both stay
        /// mutable.
        /// </summary>
        private string AddressBookPath = "/private/var/root/Library/AddressBook/AddressBook.sqlitedb";
        private string AddressBookImagePath = "/private/var/root/Library/AddressBook/AddressBookImages.sqlitedb";
        private ContactDB contactDb;
        /// <summary>
        /// Set by the constructor to the temp folder named after today's date. It stays empty if
        /// the constructor fails before that step, and ShowDialog hands this value to the caller
        /// either way.
        /// </summary>
        private string dataExportFolder = string.Empty;
        private int current_state;

        public ContactSyncGuideForm(string langFile)
        {
            this.InitializeComponent();
            // Cancel is the default result, so closing the window any way other than a completed
            // export reports Cancel to the caller.
            base.DialogResult = DialogResult.Cancel;
            try
            {
                this.langManager = new LanguageManager(langFile);
                this.ndMobile = new iPhone();
                this.ndMobile.Connect += new ConnectEventHandler(this.ndMobile_Connect);
                // Detaches the connect handler when the form closes so the device object no longer
                // calls back into a closed form.
                base.FormClosed += (sender, e) =>
                {
                    this.ndMobile.Connect -= new ConnectEventHandler(this.ndMobile_Connect);
                    this.ndMobile = null;
                };
                // Path.GetTempPath ends with a separator, so plain concatenation gives a subfolder
                // of the temp directory.
                string tempPath = Path.GetTempPath() + @"iPhone Contact Export\";
                if (!Directory.Exists(tempPath))
                {
                    Directory.CreateDirectory(tempPath);
                }
                this.dataExportFolder = tempPath + DateTime.Today.ToString("yyyy-MM-dd");
                // Any folder from an earlier export on the same day is deleted with all its files,
                // so each dialog starts with an empty export folder.
                if (Directory.Exists(this.dataExportFolder))
                {
                    Directory.Delete(this.dataExportFolder, true);
                }
                // Any exception in this setup is swallowed, leaving the form usable but possibly
                // without a language manager, device or export folder.
                Directory.CreateDirectory(this.dataExportFolder);
            }
            catch
            {
            }
        }

        ~ContactSyncGuideForm()
        {
        }

        protected override void InitControls()
        {
            base.InitControls();
            // Clear removes both items and columns. The column keys added here are looked up by
            // SetInterface, lvContactList_Resize and the subitem order in LoadContact.
            this.lvContactList.Clear();
            this.lvContactList.Columns.Add("name", "联络人");
            this.lvContactList.Columns.Add("mobiletel", "移动电话");
            this.lvContactList.Columns.Add("hometel", "家庭电话");
            this.lvContactList.Columns.Add("worktel", "工作电话");
            this.lvContactList.Columns.Add("maintel", "主要电话");
            // Starts the wizard in the waiting-for-connection state.
            this.UpdateUI(1);
        }

        protected override void SetInterface()
        {
            base.SetInterface();
            this.Text = this.langManager.GetString("InterOp.ContactSyncGuide.ExportContact", "导出联络人");
            this.colLastName.Text = this.langManager.GetString("InterOp.ContactSyncGuide.LastName", "姓氏");
            this.colFirstName.Text = this.langManager.GetString("InterOp.ContactSyncGuide.FirstName", "名字");
            this.btnNext.ndText = this.langManager.GetString("InterOp.ContactSyncGuide.Next", "下一步");
            this.nd_btn_Cancel.ndText = this.langManager.GetString("InterOp.ContactSyncGuide.Cancel", "取消");
            this.lblProgressText.Text = this.langManager.GetString("InterOp.ContactSyncGuide.GetContact", "正在获取联络人数据...");
            this.lblStatus.Text = this.langManager.GetString("InterOp.ContactSyncGuide.NoConnected", "未连接");
            this.lblMessage.Text = this.langManager.GetString("InterOp.ContactSyncGuide.PlzConnect", "请连接您的iPhone");
            this.btnSelectInv.ndText = this.langManager.GetString("InterOp.ContactSyncGuide.SelectInv", "反选");
            this.btnSelectNon.ndText = this.langManager.GetString("InterOp.ContactSyncGuide.SelectNon", "不选");
            this.btnSelectAll.ndText = this.langManager.GetString("InterOp.ContactSyncGuide.SelectAll", "全选");
            this.exportText.Text = this.langManager.GetString("InterOp.ContactSyncGuide.OnExporting", "正在导出联络人 {0} 的数据，请稍候...{1}/{2}");
            // Looks up the columns by key, so it depends on InitControls having already added
            // them.
            this.lvContactList.Columns["name"].Text = this.langManager.GetString("InterOp.ContactSyncGuide.ContactPerson", "联络人");
            this.lvContactList.Columns["mobiletel"].Text = this.langManager.GetString("InterOp.ContactSyncGuide.Mobile", "移动电话");
            this.lvContactList.Columns["hometel"].Text = this.langManager.GetString("InterOp.ContactSyncGuide.Home", "家庭电话");
            this.lvContactList.Columns["worktel"].Text = this.langManager.GetString("InterOp.ContactSyncGuide.Work", "工作电话");
            this.lvContactList.Columns["maintel"].Text = this.langManager.GetString("InterOp.ContactSyncGuide.Main", "主要电话");
            this.lblFAdded.Text = this.langManager.GetString("InterOp.ContactSyncGuide.FMessage", "提示：您可以使用Ctrl或Shift进行联系人的多选或全选。");
        }

        /// <summary>
        /// Downloads the device's SystemVersion.plist to a temp file and scans the text for the
        /// ProductVersion key, then takes the text of the next &lt;string&gt; element. It returns
        /// "UnKnown" if the device is not connected, the download fails, a tag is missing, or
        /// anything throws.
        /// </summary>
        private string GetPhoneVersion()
        {
            string phoneVersion = "UnKnown";
            try
            {
                string tempFile = Path.GetTempFileName();
                if (this.ndMobile.IsConnected && this.ndMobile.DownFromPhone("/System/Library/CoreServices/SystemVersion.plist", tempFile, null, null))
                {
                    using (StreamReader sr = new StreamReader(tempFile))
                    {
                        string content = sr.ReadToEnd();
                        int index = content.IndexOf("<key>ProductVersion</key>");
                        if (index > 0)
                        {
                            index = content.IndexOf("<string>", index);
                            if (index > 0)
                            {
                                // Moves the index past the opening tag so the substring starts at
                                // the version text itself; for "<string>2.0</string>" the result
                                // is "2.0".
                                index += "<string>".Length;
                                int endIndex = content.IndexOf("</string>", index);
                                if (endIndex > index)
                                {
                                    phoneVersion = content.Substring(index, endIndex - index).Trim();
                                }
                            }
                        }
                    }
                    File.Delete(tempFile);
                }
            }
            catch
            {
            }
            return phoneVersion;
        }

        /// <summary>
        /// Posts the handling to the form's thread with BeginInvoke, so LoadContact and its control
        /// updates run on the UI thread whatever thread raises the event.
        /// </summary>
        private void ndMobile_Connect(object sender, ConnectEventArgs args)
        {
            iPhoneConnectCallback callback = new iPhoneConnectCallback(this.iPhone_Connect);
            base.BeginInvoke(callback, new object[] { sender, args });
        }

        private void iPhone_Connect(object sender, ConnectEventArgs args)
        {
            // Only a Connected notification triggers a load; other connection messages are ignored
            // here.
            if (args.Message == ConnectNotificationMessage.Connected)
            {
                this.LoadContact();
            }
        }

        /// <summary>
        /// States: 1 waiting for a device, 2 loading contacts with progress shown, 3 contact list
        /// ready, 4 exporting with the export panel on top, 5 export finished. Close and Cancel are
        /// disabled during states 2 and 4. States 3 to 5 leave the connection labels and picture
        /// unchanged.
        /// </summary>
        private void UpdateUI(int state)
        {
            this.current_state = state;
            switch (state)
            {
                case 1:
                    this.nd_btn_Close.Enabled = true;
                    this.nd_btn_Cancel.Enabled = true;
                    this.btnNext.Enabled = false;
                    this.lblProgressText.Visible = false;
                    this.progress.Visible = false;
                    this.pnl_Step_1.Visible = true;
                    this.pnl_Step_1.Dock = DockStyle.Fill;
                    this.pnl_Step_2.Visible = false;
                    this.pnlExport.Visible = false;
                    this.lblMessage.Text = this.langManager.GetString("InterOp.ContactSyncGuide.PlzConnect", "请连接您的iPhone");
                    this.lblStatus.Text = this.langManager.GetString("InterOp.ContactSyncGuide.NoConnected", "未连接");
                    this.picBoxiPhone.Image = global::ContactSyncGuide.Properties.Resources.disconnected;
                    break;

                case 2:
                    this.nd_btn_Close.Enabled = false;
                    this.nd_btn_Cancel.Enabled = false;
                    this.btnNext.Enabled = false;
                    this.lblProgressText.Visible = true;
                    this.progress.Visible = true;
                    this.pnl_Step_1.Visible = true;
                    this.pnl_Step_1.Dock = DockStyle.Fill;
                    this.pnl_Step_2.Visible = false;
                    this.pnlExport.Visible = false;
                    this.lblMessage.Text = this.langManager.GetString("InterOp.ContactSyncGuide.Connected", "已连接到您的iPhone");
                    this.lblStatus.Text = this.langManager.GetString("InterOp.ContactSyncGuide.IsConnected", "已连接");
                    this.picBoxiPhone.Image = global::ContactSyncGuide.Properties.Resources.connected;
                    break;

                case 3:
                    this.nd_btn_Close.Enabled = true;
                    this.nd_btn_Cancel.Enabled = true;
                    this.btnNext.Enabled = true;
                    this.lblProgressText.Visible = false;
                    this.progress.Visible = false;
                    this.pnl_Step_1.Visible = false;
                    this.pnl_Step_2.Visible = true;
                    this.pnl_Step_2.Dock = DockStyle.Fill;
                    this.pnlExport.Visible = false;
                    break;

                case 4:
                    this.nd_btn_Close.Enabled = false;
                    this.nd_btn_Cancel.Enabled = false;
                    this.btnNext.Enabled = false;
                    this.lblProgressText.Visible = false;
                    this.progress.Visible = false;
                    this.pnl_Step_1.Visible = false;
                    this.pnl_Step_2.Visible = true;
                    this.pnl_Step_2.Dock = DockStyle.Fill;
                    this.pnlExport.Visible = true;
                    this.pnlExport.BringToFront();
                    break;

                case 5:
                    this.nd_btn_Close.Enabled = true;
                    this.nd_btn_Cancel.Enabled = true;
                    this.btnNext.Enabled = true;
                    this.lblProgressText.Visible = false;
                    this.progress.Visible = false;
                    this.pnl_Step_1.Visible = false;
                    this.pnl_Step_2.Visible = true;
                    this.pnl_Step_2.Dock = DockStyle.Fill;
                    this.pnlExport.Visible = false;
                    this.pnlExport.SendToBack();
                    break;
            }
            base.Invalidate();
            // Pumps pending messages so the new layout is painted, even though the caller goes on
            // to do long synchronous work on this thread.
            Application.DoEvents();
        }

        /// <summary>
        /// Called once per device connection. It downloads each database that exists on the device,
        /// opens them together, fills the list, and always ends in state 3, even after an error, so
        /// the user is never left on the loading screen.
        /// </summary>
        private void LoadContact()
        {
            this.UpdateUI(2);
            this.contactDb = null;
            string phoneVersion = this.GetPhoneVersion();
            // This is a plain string comparison, not a numeric version comparison. For example,
            // "2.0" sorts after "1.1.2" because '2' > '1', so the paths switch to the mobile
            // account. On a later connection the paths no longer contain "root", so the replace
            // leaves them unchanged.
            if (string.Compare(phoneVersion, "1.1.2") > 0)
            {
                this.AddressBookPath = this.AddressBookPath.Replace("root", "mobile");
                this.AddressBookImagePath = this.AddressBookImagePath.Replace("root", "mobile");
            }
            // A database that does not exist on the device is passed to ContactDB as an empty
            // string rather than as a temp file.
            string dbFile = string.Empty;
            string dbImageFile = string.Empty;
            if (this.ndMobile.Exists(this.AddressBookPath))
            {
                dbFile = Path.GetTempFileName();
                this.lblProgressText.Text = this.langManager.GetString("InterOp.ContactSyncGuide.LoadContact", "正在加载联络人数据...");
                this.ndMobile.DownFromPhone(this.AddressBookPath, dbFile, new DataTransferDelegate(this.DataTransfer), null);
            }
            if (this.ndMobile.Exists(this.AddressBookImagePath))
            {
                dbImageFile = Path.GetTempFileName();
                this.lblProgressText.Text = this.langManager.GetString("InterOp.ContactSyncGuide.LoadContact", "正在加载联络人数据...");
                this.ndMobile.DownFromPhone(this.AddressBookImagePath, dbImageFile, new DataTransferDelegate(this.DataTransfer), null);
            }
            try
            {
                this.lblProgressText.Text = this.langManager.GetString("InterOp.ContactSyncGuide.ReadContact", "正在读取联络人列表...");
                this.contactDb = new ContactDB(dbFile, dbImageFile);
                // The same progress callback used by export drives the loading bar while the
                // person list is read.
                List<ContactPerson> personList = this.contactDb.GetPersonDTOList(new LoadContactProgressCallback(this.ExportContactCallback));
                this.lvContactList.Items.Clear();
                if ((personList != null) && (personList.Count > 0))
                {
                    this.lvContactList.SuspendLayout();
                    foreach (ContactPerson person in personList)
                    {
                        ListViewItem lvi = new ListViewItem();
                        lvi.Text = person.ToString();
                        // The Tag keeps the ContactPerson so ExportContact can rebuild the contact
                        // from the selected rows.
                        lvi.Tag = person;
                        // Subitems are added in the same order as the columns created in
                        // InitControls: mobile, home, work, main.
                        lvi.SubItems.Add(this.GetPhoneNumber(person, "_$!<Mobile>!$_"));
                        lvi.SubItems.Add(this.GetPhoneNumber(person, "_$!<Home>!$_"));
                        lvi.SubItems.Add(this.GetPhoneNumber(person, "_$!<Work>!$_"));
                        lvi.SubItems.Add(this.GetPhoneNumber(person, "_$!<Main>!$_"));
                        this.lvContactList.Items.Add(lvi);
                    }
                    this.lvContactList.ResumeLayout();
                }
            }
            catch (Exception exg)
            {
                MessageBox.Show(exg.Message, this.langManager.GetString("InterOp.ContactSyncGuide.Error", "错误"));
            }
            this.UpdateUI(3);
        }

        /// <summary>
        /// Returns the text of only the first phone number carrying the given label, or an empty
        /// string if the person has none.
        /// </summary>
        private string GetPhoneNumber(ContactPerson person, string key)
        {
            List<PropertyDTO> propertyList = person.GetPropertyByType(PropertyTypes.PhoneNumber, key);
            if ((propertyList != null) && (propertyList.Count > 0))
            {
                return propertyList[0].ToString();
            }
            return string.Empty;
        }

        /// <summary>
        /// Feeds file download progress into the loading bar. The cancel flag is never set, so a
        /// transfer always runs to the end.
        /// </summary>
        private void DataTransfer(long total, long current, int speed, string text, ref bool cancel)
        {
            this.progress.MaxValue = (int)total;
            this.progress.Value = (int)current;
            Application.DoEvents();
        }

        private void ExportContactCallback(int current, int total, string text)
        {
            this.progress.MaxValue = total;
            this.progress.Value = current;
            Application.DoEvents();
        }

        /// <summary>
        /// Exports the selected rows one at a time, each to its own vCard file. Fields are copied
        /// only when present, and phone, email, URL and address entries are mapped by their label
        /// keys. Ends in state 5.
        /// </summary>
        private void ExportContact()
        {
            this.UpdateUI(4);
            int current = 0;
            int total = this.lvContactList.SelectedItems.Count;
            foreach (ListViewItem item in this.lvContactList.SelectedItems)
            {
                ContactPerson person = (ContactPerson)item.Tag;
                // The counter is incremented before the progress text, so three selected contacts
                // show 1/3, 2/3 and 3/3.
                current++;
                this.ExportTovCardProgress(current, total, string.Format(this.langManager.GetString("InterOp.ContactSyncGuide.OnExporting", "正在导出联络人 {0} 的数据，请稍候...{1}/{2}"), person.ToString(), current, total));
                vCardTool vCard = new vCardTool();
                Name name = new Name(person.LastName, person.FirstName, string.Empty, person.Prefix, person.Suffix);
                vCard.Name = name;
                vCard.FormattedName = person.ToString();
                if (!string.IsNullOrEmpty(person.NickName))
                {
                    vCard.NickName = person.NickName;
                }
                if (!string.IsNullOrEmpty(person.Organization))
                {
                    vCard.Organization = person.Organization;
                }
                if (!string.IsNullOrEmpty(person.JobTitle))
                {
                    vCard.Title = person.JobTitle;
                }
                if (!string.IsNullOrEmpty(person.Note))
                {
                    vCard.NoteText = person.Note;
                }
                if (person.Birthday.HasValue)
                {
                    vCard.BirthDate = person.Birthday.Value;
                }
                // Properties with a null value are skipped; the rest are routed by property type,
                // and types not handled below are dropped.
                if ((person.PropertyList != null) && (person.PropertyList.Count > 0))
                {
                    foreach (PropertyDTO property in person.PropertyList)
                    {
                        if (property.Value == null)
                        {
                            continue;
                        }
                        if (property.Property == PropertyTypes.PhoneNumber)
                        {
                            // Home, work, mobile and work fax map to the vCard types that 006's
                            // import reads; any other label (main, pager, home fax, the user's own)
                            // is written as NotSpecified, which the import puts in a free field.
                            switch (property.LabelKey)
                            {
                                case "_$!<Home>!$_":
                                    vCard.PhoneNumbers.Add(PhoneNumberType_enum.Home, property.Value.ToString());
                                    break;

                                case "_$!<Work>!$_":
                                    vCard.PhoneNumbers.Add(PhoneNumberType_enum.Work, property.Value.ToString());
                                    break;

                                case "_$!<Mobile>!$_":
                                    vCard.PhoneNumbers.Add(PhoneNumberType_enum.Cellular, property.Value.ToString());
                                    break;

                                case "_$!<WorkFAX>!$_":
                                    vCard.PhoneNumbers.Add(PhoneNumberType_enum.Fax | PhoneNumberType_enum.Work, property.Value.ToString());
                                    break;

                                default:
                                    vCard.PhoneNumbers.Add(PhoneNumberType_enum.NotSpecified, property.Value.ToString());
                                    break;
                            }
                        }
                        else if (property.Property == PropertyTypes.Email)
                        {
                            // Only the Main label marks an email as preferred; every other label
                            // is written without a type.
                            if (property.LabelKey == "_$!<Main>!$_")
                            {
                                vCard.EmailAddresses.Add(EmailAddressType_enum.Preferred, property.Value.ToString());
                            }
                            else
                            {
                                vCard.EmailAddresses.Add(EmailAddressType_enum.NotSpecified, property.Value.ToString());
                            }
                        }
                        else if (property.Property == PropertyTypes.HomePage)
                        {
                            // The first home page fills HomeURL and the second fills WorkURL; any
                            // further URLs are dropped.
                            if (string.IsNullOrEmpty(vCard.HomeURL))
                            {
                                vCard.HomeURL = property.Value.ToString();
                            }
                            else if (string.IsNullOrEmpty(vCard.WorkURL))
                            {
                                vCard.WorkURL = property.Value.ToString();
                            }
                        }
                        else if (property.Property == PropertyTypes.Address)
                        {
                            AddressDTO address;
                            // A property whose value is not an AddressDTO is skipped rather than
                            // ending the export.
                            try
                            {
                                address = (AddressDTO)property.Value;
                            }
                            catch
                            {
                                continue;
                            }
                            switch (property.LabelKey)
                            {
                                case "_$!<Home>!$_":
                                    vCard.Addresses.Add(DeliveryAddressType_enum.Home, string.Empty, string.Empty, address.Street, address.City, address.State, address.Zip, address.Country);
                                    break;

                                case "_$!<Work>!$_":
                                    vCard.Addresses.Add(DeliveryAddressType_enum.Work, string.Empty, string.Empty, address.Street, address.City, address.State, address.Zip, address.Country);
                                    break;

                                case "_$!<Main>!$_":
                                    vCard.Addresses.Add(DeliveryAddressType_enum.Preferred, string.Empty, string.Empty, address.Street, address.City, address.State, address.Zip, address.Country);
                                    break;

                                default:
                                    vCard.Addresses.Add(DeliveryAddressType_enum.NotSpecified, string.Empty, string.Empty, address.Street, address.City, address.State, address.Zip, address.Country);
                                    break;
                            }
                        }
                    }
                }
                // Takes the first photo data available, in this order: the full photo, then the
                // source image, then the thumbnail.
                Image photo = null;
                if ((person.Photo != null) && (person.Photo != null))
                {
                    photo = person.Photo.Data;
                }
                if ((photo == null) && (person.Phote_Src != null))
                {
                    photo = person.Phote_Src.Data;
                }
                if ((photo == null) && (person.Photo_Thumbnail != null))
                {
                    photo = person.Photo_Thumbnail.Data;
                }
                if (photo != null)
                {
                    vCard.Photo = photo;
                }
                // Replaces each of the nine characters Windows forbids in file names with an
                // underscore, so a contact shown as "A/B" becomes "A_B.vcf".
                string fileTitle = person.ToString().Replace(@"\", "_").Replace("/", "_").Replace(":", "_").Replace("*", "_").Replace("?", "_").Replace("\"", "_").Replace("<", "_").Replace(">", "_").Replace("|", "_");
                string file = this.dataExportFolder + @"\" + fileTitle + ".vcf";
                int index = 1;
                // If the name is taken, appends a counter starting at 1. Two contacts named "Li
                // Lei" give "Li Lei.vcf" and "Li Lei(1).vcf", and a third gives "Li Lei(2).vcf".
                while (File.Exists(file))
                {
                    file = this.dataExportFolder + @"\" + fileTitle + "(" + index + ").vcf";
                    index++;
                }
                vCard.ToFile(file);
            }
            this.UpdateUI(5);
        }

        /// <summary>
        /// Updates the export panel's bar and status text for one contact and pumps messages so
        /// they repaint between files.
        /// </summary>
        private void ExportTovCardProgress(int current, int total, string text)
        {
            this.exportProgress.MaxValue = total;
            this.exportProgress.Value = current;
            this.exportText.Text = text;
            Application.DoEvents();
        }

        /// <summary>
        /// Runs the whole export synchronously, then closes with OK so the caller can collect the
        /// files from the folder ShowDialog returned.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e)
        {
            if (this.lvContactList.SelectedItems.Count > 0)
            {
                this.ExportContact();
                base.DialogResult = DialogResult.OK;
                base.Close();
            }
            else
            {
                MessageBox.Show(this.langManager.GetString("InterOp.ContactSyncGuide.NoItemSelected", "没有选择要导出的项!"), this.langManager.GetString("InterOp.ContactSyncGuide.Alert", "提示"));
            }
        }

        private void nd_btn_Min_Click(object sender, EventArgs e)
        {
            base.WindowState = FormWindowState.Minimized;
        }

        private void nd_btn_Close_Click(object sender, EventArgs e)
        {
            base.Close();
        }

        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            // Returns focus to the list afterward so the changed selection shows as active.
            foreach (ListViewItem item in this.lvContactList.Items)
            {
                item.Selected = true;
            }
            this.lvContactList.Focus();
        }

        private void btnSelectNon_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in this.lvContactList.Items)
            {
                item.Selected = false;
            }
            this.lvContactList.Focus();
        }

        private void btnSelectInv_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in this.lvContactList.Items)
            {
                item.Selected = !item.Selected;
            }
            this.lvContactList.Focus();
        }

        private void lvContactList_Resize(object sender, EventArgs e)
        {
            // Font scaling in InitializeComponent resizes the list before InitControls adds the
            // columns.
            if (this.lvContactList.Columns["name"] == null)
            {
                return;
            }
            int width = this.lvContactList.Width;
            // Each column gets a fifth of the list width, and the name column gets 20 pixels less.
            // For a width of 600, that is 100 for the name and 120 for each phone column, 580 in
            // total.
            this.lvContactList.Columns["name"].Width = (width / 5) - 20;
            this.lvContactList.Columns["mobiletel"].Width = width / 5;
            this.lvContactList.Columns["hometel"].Width = width / 5;
            this.lvContactList.Columns["worktel"].Width = width / 5;
            this.lvContactList.Columns["maintel"].Width = width / 5;
        }

        /// <summary>
        /// Creates the form, copies its export folder path to the out parameter before the dialog
        /// opens, and returns the modal result, which is OK only after an export completes.
        /// </summary>
        public static DialogResult ShowDialog(IWin32Window owner, string langFile, out string exportFolder)
        {
            ContactSyncGuideForm guider = new ContactSyncGuideForm(langFile);
            exportFolder = guider.dataExportFolder;
            return guider.ShowDialog(owner);
        }

        /// <summary>
        /// Has the same parameters as the connect event handler, so ndMobile_Connect can forward
        /// the sender and arguments unchanged through BeginInvoke.
        /// </summary>
        private delegate void iPhoneConnectCallback(object sender, ConnectEventArgs args);
    }
}
