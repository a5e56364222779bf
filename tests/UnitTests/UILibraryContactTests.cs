/*
 * Drives UILibrary's contact windows and task window against a per-test copy of the sample phone.
 * It checks what ends up in the phone's lists, in ContactCache, in exported vCard files and in the
 * Outlook data folder. The constructor gives each test its own phone copy and a GUID-named scratch
 * folder, and points PCSUITE_OUTLOOK into that folder. Dispose disposes every form tracked in
 * forms, removes the Outlook App Paths key if a test created it, and deletes both folders. Modal
 * dialogs are driven with Answering from TestHelpers: it takes the message list, an action for the
 * dialog (or null) and the action that opens it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Registry = Microsoft.Win32.Registry;
using selmevio.ndWin32;
using selmevio.brireRo;
using SolvaVel.UILibrary;
using SolvaVel.UILibrary.UIForm;
using WindowsComputer;
using WindowsMobile;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// UILibrary's contacts (ContactForm, ContactEditForm) and tasks (WmNote) over a fresh copy of
    /// the sample phone, with the Outlook stand-in's data in a scratch folder. Modal windows are
    /// answered by a timer (see Answering).
    /// </summary>
    public class UILibraryContactTests : IDisposable
    {
        /// <summary>
        /// Default value of this key is set only by the Outlook round-trip test; without it the
        /// import reports Contact.Message.NoOutlook, as OutlookMissingIsReported expects.
        /// </summary>
        private const string OutlookKey = @"SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\OUTLOOK.EXE";

        /// <summary>
        /// Folder returned by SyncTests.NewPhone; tests overwrite contacts.txt or tasks.txt in it
        /// to empty the phone, and Dispose deletes it recursively.
        /// </summary>
        private readonly string phone;
        /// <summary>
        /// GUID in the name keeps each test's scratch data apart; it holds the outlook folder, the
        /// vCard folder and note.dat.
        /// </summary>
        private readonly string tmp;
        /// <summary>
        /// Texts collected by Answering; tests assert on the last entry, the single entry or the
        /// whole list.
        /// </summary>
        private readonly List<string> messages = new List<string>();
        /// <summary>
        /// Forms opened through Open, plus the editor fetched from Application.OpenForms in the SMS
        /// test, so that Dispose can dispose each of them.
        /// </summary>
        private readonly List<Form> forms = new List<Form>();

        static UILibraryContactTests()
        {
            // Set in the static constructor so it is in place before the first instance creates a
            // phone or touches Registry; under Mono this variable decides where registry data is
            // stored.
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "UILibraryContactTests-registry"));
        }

        public UILibraryContactTests()
        {
            // A fresh copy per test, so contacts or tasks added in one test are never seen by
            // another.
            phone = SyncTests.NewPhone();
            tmp = Path.Combine(Path.GetTempPath(), "contacttest-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(tmp);
            // The Outlook export writes into tmp/outlook, and ContactsGoToOutlookAndComeBack
            // counts the files under its Contacts subfolder.
            Environment.SetEnvironmentVariable("PCSUITE_OUTLOOK", Path.Combine(tmp, "outlook"));
        }

        public void Dispose()
        {
            // Forms still open after a failed assertion are released here as well.
            foreach (Form form in forms)
                form.Dispose();
            // OpenSubKey returns null when the key is absent, and DeleteSubKey(string) throws on a
            // missing key, so the delete is guarded.
            if (Registry.LocalMachine.OpenSubKey(OutlookKey) != null)
                Registry.LocalMachine.DeleteSubKey(OutlookKey);
            Directory.Delete(phone, true);
            Directory.Delete(tmp, true);
        }

        /// <summary>
        /// The form is added to forms before Show, so Dispose still gets it if showing throws;
        /// DoEvents lets Load and the first layout run before the test reads any controls.
        /// </summary>
        private T Open<T>(T form) where T : Form
        {
            forms.Add(form);
            form.Show();
            Application.DoEvents();
            return form;
        }

        /// <summary>
        /// Returns the first-column text of each item in display order; Find from TestHelpers
        /// locates the control by its name.
        /// </summary>
        private static string[] Rows(Form form, string list)
        {
            return Find<ListView>(form, list).Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
        }

        private static string Text(string key)
        {
            // Assertions compare against the resource strings, so they follow whatever language
            // the resources hold.
            return Resource.GetInstance().GetString(key);
        }

        private static void Fill(Form form, string name, string value)
        {
            // Assigning Text raises TextChanged but no key events.
            Find<TextBox>(form, name).Text = value;
        }

        [Fact]
        public void ContactFormListsThePhonesContactsAndAddsOne()
        {
            ContactForm form = Open(new ContactForm());
            // The four sample contacts, in alphabetical order of FileAs.
            Assert.Equal(new[] { "Liu, Fang", "Taxi", "Wang, Li", "Zhang, Wei" }, Rows(form, "lvwContact"));
            // Confirms the cache lacks the new contact beforehand, so the final Contains proves
            // that adding refreshed it.
            Assert.DoesNotContain(ContactCache.Instance.Contacts.Values, c => c.FileAs == "Chen, Jie");

            // The editor is modal here: the dialog action fills it and presses OK, while the last
            // argument presses Add to open it.
            Answering(messages, edit =>
            {
                Assert.IsType<ContactEditForm>(edit);
                Fill(edit, "txtFirstName", "Jie");
                Fill(edit, "txtLastName", "Chen");
                Fill(edit, "txtEmail", "jie@example.com");
                Find<Button>(edit, "btnOK").PerformClick();
            }, () => Find<Button>(form, "btnAdd").PerformClick());

            // The list stays alphabetical, so the new "Last, First" entry comes first.
            Assert.Equal(new[] { "Chen, Jie", "Liu, Fang", "Taxi", "Wang, Li", "Zhang, Wei" }, Rows(form, "lvwContact"));
            // Contact.GetContact reads back the phone's contacts; Single also proves the entry was
            // saved once.
            ContactItem added = Contact.GetContact().Single(c => c.FileAs == "Chen, Jie");
            Assert.Equal("jie@example.com", added.Email1Address);
            // A field left untouched in the editor is saved as an empty string, not null.
            Assert.Equal(string.Empty, added.MobileTelephoneNumber);
            // The caller lookup and the SMS composer see the new contact.
            Assert.Contains(ContactCache.Instance.Contacts.Values, c => c.FileAs == "Chen, Jie");
        }

        /// <summary>008's SMS manager: its list's right-click menu saves the message's number through UILibrary's ContactEditForm.</summary>
        [Fact]
        public void SaveToContactCreatesAPhoneContactWithTheNumber()
        {
            // The phone's SMS manager (SMSForm) reaches UILibrary's ContactEditForm through its
            // list's context menu.
            SMSForm sms = Open(new SMSForm());
            ListView list = Find<ListView>(sms, "lvwList");
            // Selects the message row whose first column shows the number.
            list.Items.Cast<ListViewItem>().First(i => i.Text == "10086").Selected = true;
            // OnMouseUp is protected, so it is invoked through reflection with a right-button
            // event at (5, 5), the path a real right click takes to show the menu.
            typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(list, new object[] { new MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0) });
            // The menu is shown, not kept; Mono's ToolStripManager knows it.
            List<WeakReference> strips = (List<WeakReference>)typeof(ToolStripManager).GetField("toolstrips", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            // The field holds weak references; OfType skips collected targets, and the last
            // visible ContextMenuStrip is the one just opened.
            ContextMenuStrip menu = strips.Select(r => r.Target).OfType<ContextMenuStrip>().Last(m => m.Visible);
            menu.Items["save"].PerformClick();
            // PerformClick has already returned with the editor open, so it is not modal here; it
            // is fetched from OpenForms and added to forms so that Dispose cleans it up.
            Form edit = Application.OpenForms.OfType<ContactEditForm>().Single();
            forms.Add(edit);
            // The editor opens prefilled with the message's number in the mobile field.
            Assert.Equal("10086", Find<TextBox>(edit, "txtMobile").Text);
            Fill(edit, "txtFileAs", "China Mobile");
            Find<Button>(edit, "btnOK").PerformClick();
            // Lets the close started by OK finish before IsDisposed is checked.
            Application.DoEvents();

            Assert.True(edit.IsDisposed);
            ContactItem added = Contact.GetContact().Single(c => c.MobileTelephoneNumber == "10086");
            Assert.Equal("China Mobile", added.FileAs);
            // Four sample contacts plus the saved one.
            Assert.Equal(5, Contact.GetContact().Count);
        }

        [Fact]
        public void ContactsGoToVCardFilesAndComeBack()
        {
            ContactForm form = Open(new ContactForm());
            string folder = Path.Combine(tmp, "cards");
            Directory.CreateDirectory(folder);
            // PickFolder(folder) answers the folder dialog that the export opens.
            Answering(messages, PickFolder(folder), () => Find<Button>(form, "btnExportVCard").PerformClick());
            string[] files = Directory.GetFiles(folder, "*.vcf").OrderBy(f => f).ToArray();
            // One file per contact, named after its FileAs with a .vcf extension.
            Assert.Equal(new[] { "Liu, Fang.vcf", "Taxi.vcf", "Wang, Li.vcf", "Zhang, Wei.vcf" }, files.Select(Path.GetFileName).ToArray());
            // The message carries the exported count, 4.
            Assert.Equal(string.Format(Text("Contact.Message.Exported"), 4), messages.Last());

            // Emptying the phone's contact file and pressing Refresh shows an empty list.
            File.WriteAllText(Path.Combine(phone, "contacts.txt"), string.Empty);
            Find<Button>(form, "btnRefresh").PerformClick();
            Assert.Empty(Rows(form, "lvwContact"));
            // The cache is cleared separately, so the import is seen to refill it.
            ContactCache.Instance.Clear();
            Assert.Empty(ContactCache.Instance.Contacts);
            // Four more numbers without a type: the last finds no free phone field and goes to the note.
            File.WriteAllText(files[3], File.ReadAllText(files[3]).Replace("END:VCARD", "TEL:010-1111\r\nTEL:010-2222\r\nTEL:010-3333\r\nTEL:010-4444\r\nEND:VCARD"));
            // Only the third and fourth files in name order are picked, so exactly two contacts
            // come back.
            Answering(messages, PickFiles(files[2], files[3]), () => Find<Button>(form, "btnImportVCard").PerformClick());
            Assert.Equal(new[] { "Wang, Li", "Zhang, Wei" }, Rows(form, "lvwContact"));
            // The mobile number survives the vCard round trip.
            Assert.Equal("13912345678", Contact.GetContact().Single(c => c.FileAs == "Wang, Li").MobileTelephoneNumber);
            ContactItem wei = Contact.GetContact().Single(c => c.FileAs == "Zhang, Wei");
            // Untyped numbers fill the home, car and radio phone fields in that order.
            Assert.Equal(new[] { "010-1111", "010-2222", "010-3333" }, new[] { wei.HomeTelephoneNumber, wei.CarTelephoneNumber, wei.RadioTelephoneNumber });
            // The contact's existing note text is kept.
            Assert.Contains("Prefers e-mail.", wei.BodyText);
            // The fourth number, with no free field left, is appended to the note in the form "
            // OtherPhone:<number>;".
            Assert.EndsWith(" OtherPhone:010-4444;", wei.BodyText);
            Assert.Equal(2, ContactCache.Instance.Contacts.Count);
            Assert.Equal(string.Format(Text("Contact.Message.Imported"), 2), messages.Last());
        }

        [Fact]
        public void ContactsGoToOutlookAndComeBack()
        {
            // Points Outlook's App Paths entry at OutlookApplication.dll in the test output
            // folder.
            Registry.LocalMachine.CreateSubKey(OutlookKey).SetValue("", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OutlookApplication.dll"));
            ContactForm form = Open(new ContactForm());
            // A null dialog action: only message boxes are expected, and their texts land in
            // messages.
            Answering(messages, null, () => Find<Button>(form, "btnExportOutlook").PerformClick());
            string contacts = Path.Combine(tmp, "outlook", "Contacts");
            // One .txt file per contact.
            Assert.Equal(4, Directory.GetFiles(contacts, "*.txt").Length);
            Assert.Equal(string.Format(Text("Contact.Message.Exported"), 4), messages.Last());

            // A second export updates the Outlook contacts with the same name instead of adding more.
            Answering(messages, null, () => Find<Button>(form, "btnExportOutlook").PerformClick());
            Assert.Equal(4, Directory.GetFiles(contacts, "*.txt").Length);

            // Both the phone and the cache are emptied, so every row after the import comes from
            // Outlook's data.
            File.WriteAllText(Path.Combine(phone, "contacts.txt"), string.Empty);
            ContactCache.Instance.Clear();
            Assert.Empty(ContactCache.Instance.Contacts);
            Answering(messages, null, () => Find<Button>(form, "btnImportOutlook").PerformClick());
            Assert.Equal(new[] { "Liu, Fang", "Taxi", "Wang, Li", "Zhang, Wei" }, Rows(form, "lvwContact"));
            Assert.Equal(4, ContactCache.Instance.Contacts.Count);
            // The mobile number survives the Outlook round trip.
            Assert.Equal("15800002222", Contact.GetContact().Single(c => c.FileAs == "Liu, Fang").MobileTelephoneNumber);
        }

        [Fact]
        public void OutlookMissingIsReported()
        {
            ContactForm form = Open(new ContactForm());
            // With no App Paths key present, the import only reports the missing program.
            Answering(messages, null, () => Find<Button>(form, "btnImportOutlook").PerformClick());
            Assert.Equal(Text("Contact.Message.NoOutlook"), messages.Single());
            // The phone still has its four contacts.
            Assert.Equal(4, Contact.GetContact().Count);
        }

        [Fact]
        public void WmNoteListsAddsAndEditsThePhonesTasks()
        {
            // The sample phone holds two tasks.
            WmNote form = Open(new WmNote());
            Assert.Equal(new[] { "Renew passport", "Water the plants" }, Rows(form, "lvwTask"));

            Answering(messages, edit =>
            {
                Fill(edit, "txtSubject", "Call Li");
                Fill(edit, "txtBody", "About the trip.");
                // Index 2 of the importance list maps to olImportanceHigh, as the assertion below
                // confirms.
                Find<ComboBox>(edit, "cboImportance").SelectedIndex = 2;
                Find<Button>(edit, "btnOK").PerformClick();
            }, () => Find<Button>(form, "btnAdd").PerformClick());
            Assert.Equal(new[] { "Renew passport", "Water the plants", "Call Li" }, Rows(form, "lvwTask"));
            // The new task is appended as the third, at index 2.
            Task added = TaskCollection.GetInstantiated().GetAllTask()[2];
            Assert.Equal("About the trip.", added.Body);
            Assert.Equal(OlImportance.olImportanceHigh, added.Importance);
            // The due date defaults to today when the dialog does not set one.
            Assert.Equal(DateTime.Today, added.DueDate);

            // Edit works on the selected row, so the first task is selected before Edit is
            // pressed.
            Find<ListView>(form, "lvwTask").Items[0].Selected = true;
            Answering(messages, edit =>
            {
                Assert.Equal("Renew passport", Find<TextBox>(edit, "txtSubject").Text);
                Find<CheckBox>(edit, "chkComplete").Checked = true;
                Find<Button>(edit, "btnOK").PerformClick();
            }, () => Find<Button>(form, "btnEdit").PerformClick());
            // Editing replaces the task in place: the count stays 3.
            List<Task> tasks = TaskCollection.GetInstantiated().GetAllTask();
            Assert.Equal(3, tasks.Count);
            Assert.True(tasks[0].Complete);
            // Marking the task complete keeps its reminder flag and its sample due date.
            Assert.True(tasks[0].ReminderSet);
            Assert.Equal(new DateTime(2010, 3, 20), tasks[0].DueDate);
            // The fifth column shows the status text.
            Assert.Equal(Text("Task.Status.Complete"), Find<ListView>(form, "lvwTask").Items[0].SubItems[4].Text);
        }

        [Fact]
        public void WmNoteExportsAndImportsTheTasks()
        {
            WmNote form = Open(new WmNote());
            // PickFolder(tmp) answers the folder dialog; the export writes note.dat into that
            // folder.
            Answering(messages, PickFolder(tmp), () => Find<Button>(form, "btnExport").PerformClick());
            string file = Path.Combine(tmp, "note.dat");
            Assert.True(File.Exists(file));
            Assert.Equal(Text("Backup.Completed"), messages.Last());

            // Empties the phone's tasks so that the rows after the import come only from note.dat.
            File.WriteAllText(Path.Combine(phone, "tasks.txt"), string.Empty);
            Answering(messages, PickFiles(file), () => Find<Button>(form, "btnImport").PerformClick());
            Assert.Equal(new[] { "Renew passport", "Water the plants" }, Rows(form, "lvwTask"));
            Assert.Equal(Text("Task.Message.Imported"), messages.Last());
            // The second task's completion flag survives the export and import.
            Assert.True(TaskCollection.GetInstantiated().GetAllTask()[1].Complete);
        }
    }
}
