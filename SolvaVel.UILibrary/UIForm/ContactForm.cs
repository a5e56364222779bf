/*
 * Manages phone contacts: it lists them sorted by display name and offers a row of buttons for
 * adding, refreshing, importing or exporting vCard files, and importing or exporting Outlook
 * contacts. Every path that writes to the phone clears ContactCache and then reloads the list from
 * the phone. The vCard paths work through a fresh temporary folder whose Contact subfolder is
 * exchanged with ContactSync, and that folder is deleted in a finally block. The Outlook paths
 * connect through ConnectOutlook first and stop if it returns null.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using MobileSyncGuide;
using selmevio.brireRo;
using selmevio.ndWin32;
using WindowsMobile;

namespace SolvaVel.UILibrary.UIForm
{
    /// <summary>
    /// 联系人：手机上的联系人列表；新建（ContactEditForm），vCard 文件导入导出（ContactSync），
    /// 与 Outlook 联系人互相导入导出（OutlookContact）
    /// </summary>
    public class ContactForm : GuiBaseForm
    {
        private readonly ListView lvwContact = new ListView();
        private readonly FlowLayoutPanel pnlButtons = new FlowLayoutPanel();

        public ContactForm()
        {
            Resource res = Resource.GetInstance();
            this.Text = res.GetString("Main.Button.Contact");
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ClientSize = new Size(714, 497);
            this.Padding = new Padding(17, 60, 17, 17);
            this.ndGuiPositionData = "185,70,39,73";
            this.Resizeable = true;

            lvwContact.Name = "lvwContact";
            lvwContact.Dock = DockStyle.Fill;
            lvwContact.View = View.Details;
            lvwContact.FullRowSelect = true;
            lvwContact.HideSelection = false;
            string[] columns = { "Common.Columns.Name", "Contact.Columns.Mobile", "Contact.Columns.Home", "Contact.Columns.Work", "Contact.Columns.Email" };
            foreach (string key in columns)
            {
                lvwContact.Columns.Add(res.GetString(key), 130);
            }

            pnlButtons.Dock = DockStyle.Top;
            pnlButtons.Height = 34;
            AddButton(pnlButtons, "btnAdd", "Common.Button.Add", delegate { AddContact(); });
            AddButton(pnlButtons, "btnRefresh", "Common.Button.Refresh", delegate { LoadContacts(); });
            AddButton(pnlButtons, "btnImportVCard", "Contact.Button.ImportVCard", delegate { ImportVCard(); });
            AddButton(pnlButtons, "btnExportVCard", "Contact.Button.ExportVCard", delegate { ExportVCard(); });
            AddButton(pnlButtons, "btnImportOutlook", "Contact.Button.ImportOutlook", delegate { ImportOutlook(); });
            AddButton(pnlButtons, "btnExportOutlook", "Contact.Button.ExportOutlook", delegate { ExportOutlook(); });

            // The panel is added after the list, so with docking it claims the top 34 pixels first
            // and the list fills the rest.
            this.Controls.Add(lvwContact);
            this.Controls.Add(pnlButtons);
            this.Load += delegate { LoadContacts(); };
        }

        protected override void SetSkinInterface()
        {
            base.SetSkinInterface();
            SetListSkin(true);
        }

        /// <summary>
        /// 从手机读取联系人，按显示名称排序列出
        /// </summary>
        private void LoadContacts()
        {
            List<ContactItem> contacts = Contact.GetContact();
            // Sorting ignores case under the current culture; contacts that share a display name
            // have no guaranteed order, since List.Sort is not stable.
            contacts.Sort(delegate(ContactItem a, ContactItem b) { return string.Compare(a.FileAs, b.FileAs, StringComparison.CurrentCultureIgnoreCase); });
            lvwContact.BeginUpdate();
            lvwContact.Items.Clear();
            foreach (ContactItem contact in contacts)
            {
                ListViewItem item = new ListViewItem(new string[] { contact.FileAs, contact.MobileTelephoneNumber, contact.HomeTelephoneNumber, contact.BusinessTelephoneNumber, contact.Email1Address });
                // Each row keeps its ContactItem in Tag.
                item.Tag = contact;
                lvwContact.Items.Add(item);
            }
            lvwContact.EndUpdate();
        }

        private void AddContact()
        {
            // An empty number opens the editor with a blank mobile field, and the list is reloaded
            // only when the editor closes with OK.
            using (ContactEditForm edit = new ContactEditForm(string.Empty))
            {
                if (edit.ShowDialog(this) == DialogResult.OK)
                {
                    LoadContacts();
                }
            }
        }

        private static void ShowInfo(string text)
        {
            MessageBox.Show(text, Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        private static string NewTempFolder()
        {
            // The GUID, formatted as 32 hex digits with no dashes, gives each call its own folder,
            // so the recursive delete in the callers removes only what that call created.
            string folder = Path.Combine(Path.GetTempPath(), "Contact" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            return folder;
        }

        /// <summary>
        /// 选择的 .vcf 文件放到临时文件夹的 Contact 下，由 ContactSync 写入手机
        /// </summary>
        private void ImportVCard()
        {
            string[] files;
            using (OpenFileDialog dialog = new OpenFileDialog())
            {
                dialog.Multiselect = true;
                dialog.Filter = Resource.GetInstance().GetString("Contact.VCard.Filter");
                if (dialog.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                files = dialog.FileNames;
            }
            string tmp = NewTempFolder();
            try
            {
                // ContactSync is given the root folder, and the files are staged in its Contact
                // subfolder.
                string folder = Path.Combine(tmp, "Contact");
                Directory.CreateDirectory(folder);
                for (int i = 0; i < files.Length; i++)
                {
                    // 编号避免不同文件夹里的同名文件互相覆盖
                    File.Copy(files[i], Path.Combine(folder, i + "_" + Path.GetFileName(files[i])));
                }
                this.Cursor = Cursors.WaitCursor;
                // Import returns a bool that picks the message: success reports the number of
                // selected files, not the number of contacts inside them, and failure shows the
                // generic failure text.
                bool done = new ContactSync(Device.Instance, tmp).Import();
                WindowsComputer.ContactCache.Instance.Clear();
                this.Cursor = Cursors.Default;
                LoadContacts();
                ShowInfo(done ? string.Format(Resource.GetInstance().GetString("Contact.Message.Imported"), files.Length) : Resource.GetInstance().GetString("Application.Message.HandleFail"));
            }
            finally
            {
                // Removed recursively whether the copy or the import succeeds or throws.
                Directory.Delete(tmp, true);
            }
        }

        /// <summary>
        /// ContactSync 把每个联系人写成临时文件夹 Contact 下的 .vcf，再复制到选择的文件夹
        /// </summary>
        private void ExportVCard()
        {
            string target;
            using (FolderBrowserDialog dialog = new FolderBrowserDialog())
            {
                if (dialog.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                target = dialog.SelectedPath;
            }
            string tmp = NewTempFolder();
            try
            {
                this.Cursor = Cursors.WaitCursor;
                new ContactSync(Device.Instance, tmp).Export();
                this.Cursor = Cursors.Default;
                // The result is judged only by the .vcf files that appear under tmp\Contact; if
                // that folder was never created, nothing is copied and zero is reported.
                string folder = Path.Combine(tmp, "Contact");
                string[] files = Directory.Exists(folder) ? Directory.GetFiles(folder, "*.vcf") : new string[0];
                foreach (string file in files)
                {
                    // A file of the same name in the chosen folder is overwritten.
                    File.Copy(file, Path.Combine(target, Path.GetFileName(file)), true);
                }
                ShowInfo(string.Format(Resource.GetInstance().GetString("Contact.Message.Exported"), files.Length));
            }
            finally
            {
                Directory.Delete(tmp, true);
            }
        }

        /// <summary>
        /// 连接 Outlook；没有安装或连不上时提示并返回 null。
        /// 不调用 Dispose：它用 ReleaseComObject 释放，而 Outlook 替身的对象是托管对象，ReleaseComObject 不接受
        /// </summary>
        private static OutlookContact ConnectOutlook()
        {
            OutlookContact outlook = new OutlookContact();
            if (!outlook.CreateOutlookObject())
            {
                ShowInfo(Resource.GetInstance().GetString("Contact.Message.NoOutlook"));
                return null;
            }
            return outlook;
        }

        /// <summary>
        /// Outlook 的全部联系人（含子文件夹）添加到手机
        /// </summary>
        private void ImportOutlook()
        {
            OutlookContact outlook = ConnectOutlook();
            if (outlook == null)
            {
                return;
            }
            // The count shown is the number of contacts read from Outlook, whatever Contact.Add
            // does with them.
            List<ContactItem> contacts = outlook.GetOutlookContacts();
            Contact.Add(contacts);
            WindowsComputer.ContactCache.Instance.Clear();
            LoadContacts();
            ShowInfo(string.Format(Resource.GetInstance().GetString("Contact.Message.Imported"), contacts.Count));
        }

        /// <summary>
        /// 手机联系人写入 Outlook：已有同一显示名称的联系人时更新它，否则新建
        /// </summary>
        private void ExportOutlook()
        {
            OutlookContact outlook = ConnectOutlook();
            if (outlook == null)
            {
                return;
            }
            int count = 0;
            // Phone contacts are matched to Outlook by display name only, and the count covers
            // only the contacts whose create or update call returned true.
            foreach (ContactItem contact in Contact.GetContact())
            {
                List<ContactItem> found = outlook.Find(contact.FileAs);
                bool done;
                if (found.Count > 0)
                {
                    // When several Outlook entries share the name, only the first match's Tag is
                    // copied onto the phone contact before updating, so the other matches are left
                    // unchanged.
                    contact.Tag = found[0].Tag;
                    done = outlook.UpdateContact(contact);
                }
                else
                {
                    done = outlook.CreateContact(contact);
                }
                if (done)
                {
                    count++;
                }
            }
            ShowInfo(string.Format(Resource.GetInstance().GetString("Contact.Message.Exported"), count));
        }
    }
}
