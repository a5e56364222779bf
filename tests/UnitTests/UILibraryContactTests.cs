using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Registry = Microsoft.Win32.Registry;
using PriviZo.SDK.Utility;
using selmevio.ndWin32;
using SolvaVel.UILibrary;
using SolvaVel.UILibrary.UIForm;
using WindowsComputer;
using WindowsMobile;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// UILibrary's contacts (ContactForm, ContactEditForm) and tasks (WmNote) over a fresh copy of
    /// the sample phone, with the Outlook stand-in's data in a scratch folder. Modal windows are
    /// answered by a timer (see Answering).
    /// </summary>
    public class UILibraryContactTests : IDisposable
    {
        private const string OutlookKey = @"SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\OUTLOOK.EXE";

        private readonly string phone;
        private readonly string tmp;
        private readonly List<string> messages = new List<string>();
        private readonly List<Form> forms = new List<Form>();

        static UILibraryContactTests()
        {
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "UILibraryContactTests-registry"));
        }

        public UILibraryContactTests()
        {
            phone = SyncTests.NewPhone();
            tmp = Path.Combine(Path.GetTempPath(), "contacttest-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(tmp);
            Environment.SetEnvironmentVariable("PCSUITE_OUTLOOK", Path.Combine(tmp, "outlook"));
        }

        public void Dispose()
        {
            foreach (Form form in forms)
                form.Dispose();
            if (Registry.LocalMachine.OpenSubKey(OutlookKey) != null)
                Registry.LocalMachine.DeleteSubKey(OutlookKey);
            Directory.Delete(phone, true);
            Directory.Delete(tmp, true);
        }

        private T Open<T>(T form) where T : Form
        {
            forms.Add(form);
            form.Show();
            Application.DoEvents();
            return form;
        }

        private static T Find<T>(Control parent, string name) where T : Control
        {
            return (T)parent.Controls.Find(name, true)[0];
        }

        private static string[] Rows(Form form, string list)
        {
            return Find<ListView>(form, list).Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
        }

        private static string Text(string key)
        {
            return Resource.GetInstance().GetString(key);
        }

        /// <summary>
        /// Runs action while a timer answers each modal window once it has been up for a tick: a
        /// message box gets its first button and its text goes to messages; any other window goes
        /// to answer.
        /// </summary>
        private void Answering(Action<Form> answer, Action action)
        {
            Dictionary<Form, int> seen = new Dictionary<Form, int>();
            using (Timer timer = new Timer())
            {
                timer.Interval = 100;
                timer.Tick += delegate
                {
                    foreach (Form form in Application.OpenForms.Cast<Form>().ToArray())
                    {
                        int ticks;
                        seen.TryGetValue(form, out ticks);
                        seen[form] = ++ticks;
                        if (!form.Modal || ticks != 2)
                            continue;
                        FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                        if (text != null)
                        {
                            messages.Add((string)text.GetValue(form));
                            ((Button[])form.GetType().GetField("buttons", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form))[0].PerformClick();
                        }
                        else
                        {
                            answer(form);
                        }
                    }
                };
                timer.Start();
                action();
            }
        }

        /// <summary>Answers a folder dialog with the folder.</summary>
        private static Action<Form> PickFolder(string folder)
        {
            return form =>
            {
                ((FolderBrowserDialog)form.GetType().GetField("owner", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form)).SelectedPath = folder;
                form.DialogResult = DialogResult.OK;
            };
        }

        /// <summary>Answers an open-file dialog with the files.</summary>
        private static Action<Form> PickFiles(params string[] files)
        {
            return form =>
            {
                Label label = form.Controls.OfType<Label>().First(l => l.Text == "File name:");
                form.Controls.OfType<ComboBox>().OrderBy(c => Math.Abs(c.Top - label.Top)).First().Text = string.Join(" ", files.Select(f => "\"" + f + "\""));
                form.Controls.OfType<Button>().First(x => x.Text == "Open").PerformClick();
            };
        }

        private static void Fill(Form form, string name, string value)
        {
            Find<TextBox>(form, name).Text = value;
        }

        [Fact]
        public void ContactFormListsThePhonesContactsAndAddsOne()
        {
            ContactForm form = Open(new ContactForm());
            Assert.Equal(new[] { "Liu, Fang", "Taxi", "Wang, Li", "Zhang, Wei" }, Rows(form, "lvwContact"));
            Assert.DoesNotContain(ContactCache.Instance.Contacts.Values, c => c.FileAs == "Chen, Jie");

            Answering(edit =>
            {
                Assert.IsType<ContactEditForm>(edit);
                Fill(edit, "txtFirstName", "Jie");
                Fill(edit, "txtLastName", "Chen");
                Fill(edit, "txtEmail", "jie@example.com");
                Find<Button>(edit, "btnOK").PerformClick();
            }, () => Find<Button>(form, "btnAdd").PerformClick());

            Assert.Equal(new[] { "Chen, Jie", "Liu, Fang", "Taxi", "Wang, Li", "Zhang, Wei" }, Rows(form, "lvwContact"));
            ContactItem added = Contact.GetContact().Single(c => c.FileAs == "Chen, Jie");
            Assert.Equal("jie@example.com", added.Email1Address);
            Assert.Equal(string.Empty, added.MobileTelephoneNumber);
            // The caller lookup and the SMS composer see the new contact.
            Assert.Contains(ContactCache.Instance.Contacts.Values, c => c.FileAs == "Chen, Jie");
        }

        /// <summary>008 SMSForm's "save to contacts": created by class name from UILibrary.dll with the number, then shown.</summary>
        [Fact]
        public void SaveToContactCreatesAPhoneContactWithTheNumber()
        {
            object obj = Common2.LoadClass(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UILibrary.dll"), "ContactEditForm", new object[] { "13800001111" });
            Form edit = Open((Form)obj);
            Assert.Equal("13800001111", Find<TextBox>(edit, "txtMobile").Text);
            Fill(edit, "txtFileAs", "Courier");
            Find<Button>(edit, "btnOK").PerformClick();
            Application.DoEvents();

            Assert.True(edit.IsDisposed);
            ContactItem added = Contact.GetContact().Single(c => c.MobileTelephoneNumber == "13800001111");
            Assert.Equal("Courier", added.FileAs);
            Assert.Equal(5, Contact.GetContact().Count);
        }

        [Fact]
        public void ContactsGoToVCardFilesAndComeBack()
        {
            ContactForm form = Open(new ContactForm());
            string folder = Path.Combine(tmp, "cards");
            Directory.CreateDirectory(folder);
            Answering(PickFolder(folder), () => Find<Button>(form, "btnExportVCard").PerformClick());
            string[] files = Directory.GetFiles(folder, "*.vcf").OrderBy(f => f).ToArray();
            Assert.Equal(new[] { "Liu, Fang.vcf", "Taxi.vcf", "Wang, Li.vcf", "Zhang, Wei.vcf" }, files.Select(Path.GetFileName).ToArray());
            Assert.Equal(string.Format(Text("Contact.Message.Exported"), 4), messages.Last());

            File.WriteAllText(Path.Combine(phone, "contacts.txt"), string.Empty);
            Find<Button>(form, "btnRefresh").PerformClick();
            Assert.Empty(Rows(form, "lvwContact"));
            ContactCache.Instance.Clear();
            Assert.Empty(ContactCache.Instance.Contacts);
            Answering(PickFiles(files[2], files[3]), () => Find<Button>(form, "btnImportVCard").PerformClick());
            Assert.Equal(new[] { "Wang, Li", "Zhang, Wei" }, Rows(form, "lvwContact"));
            Assert.Equal("13912345678", Contact.GetContact().Single(c => c.FileAs == "Wang, Li").MobileTelephoneNumber);
            Assert.Equal(2, ContactCache.Instance.Contacts.Count);
            Assert.Equal(string.Format(Text("Contact.Message.Imported"), 2), messages.Last());
        }

        [Fact]
        public void ContactsGoToOutlookAndComeBack()
        {
            Registry.LocalMachine.CreateSubKey(OutlookKey).SetValue("", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OutlookApplication.dll"));
            ContactForm form = Open(new ContactForm());
            Answering(null, () => Find<Button>(form, "btnExportOutlook").PerformClick());
            string contacts = Path.Combine(tmp, "outlook", "Contacts");
            Assert.Equal(4, Directory.GetFiles(contacts, "*.txt").Length);
            Assert.Equal(string.Format(Text("Contact.Message.Exported"), 4), messages.Last());

            // A second export updates the Outlook contacts with the same name instead of adding more.
            Answering(null, () => Find<Button>(form, "btnExportOutlook").PerformClick());
            Assert.Equal(4, Directory.GetFiles(contacts, "*.txt").Length);

            File.WriteAllText(Path.Combine(phone, "contacts.txt"), string.Empty);
            ContactCache.Instance.Clear();
            Assert.Empty(ContactCache.Instance.Contacts);
            Answering(null, () => Find<Button>(form, "btnImportOutlook").PerformClick());
            Assert.Equal(new[] { "Liu, Fang", "Taxi", "Wang, Li", "Zhang, Wei" }, Rows(form, "lvwContact"));
            Assert.Equal(4, ContactCache.Instance.Contacts.Count);
            Assert.Equal("15800002222", Contact.GetContact().Single(c => c.FileAs == "Liu, Fang").MobileTelephoneNumber);
        }

        [Fact]
        public void OutlookMissingIsReported()
        {
            ContactForm form = Open(new ContactForm());
            Answering(null, () => Find<Button>(form, "btnImportOutlook").PerformClick());
            Assert.Equal(Text("Contact.Message.NoOutlook"), messages.Single());
            Assert.Equal(4, Contact.GetContact().Count);
        }

        [Fact]
        public void WmNoteListsAddsAndEditsThePhonesTasks()
        {
            WmNote form = Open(new WmNote());
            Assert.Equal(new[] { "Renew passport", "Water the plants" }, Rows(form, "lvwTask"));

            Answering(edit =>
            {
                Fill(edit, "txtSubject", "Call Li");
                Fill(edit, "txtBody", "About the trip.");
                Find<ComboBox>(edit, "cboImportance").SelectedIndex = 2;
                Find<Button>(edit, "btnOK").PerformClick();
            }, () => Find<Button>(form, "btnAdd").PerformClick());
            Assert.Equal(new[] { "Renew passport", "Water the plants", "Call Li" }, Rows(form, "lvwTask"));
            Task added = TaskCollection.GetInstantiated().GetAllTask()[2];
            Assert.Equal("About the trip.", added.Body);
            Assert.Equal(OlImportance.olImportanceHigh, added.Importance);
            Assert.Equal(DateTime.Today, added.DueDate);

            Find<ListView>(form, "lvwTask").Items[0].Selected = true;
            Answering(edit =>
            {
                Assert.Equal("Renew passport", Find<TextBox>(edit, "txtSubject").Text);
                Find<CheckBox>(edit, "chkComplete").Checked = true;
                Find<Button>(edit, "btnOK").PerformClick();
            }, () => Find<Button>(form, "btnEdit").PerformClick());
            List<Task> tasks = TaskCollection.GetInstantiated().GetAllTask();
            Assert.Equal(3, tasks.Count);
            Assert.True(tasks[0].Complete);
            Assert.True(tasks[0].ReminderSet);
            Assert.Equal(new DateTime(2010, 3, 20), tasks[0].DueDate);
            Assert.Equal(Text("Task.Status.Complete"), Find<ListView>(form, "lvwTask").Items[0].SubItems[4].Text);
        }

        [Fact]
        public void WmNoteExportsAndImportsTheTasks()
        {
            WmNote form = Open(new WmNote());
            Answering(PickFolder(tmp), () => Find<Button>(form, "btnExport").PerformClick());
            string file = Path.Combine(tmp, "note.dat");
            Assert.True(File.Exists(file));
            Assert.Equal(Text("Backup.Completed"), messages.Last());

            File.WriteAllText(Path.Combine(phone, "tasks.txt"), string.Empty);
            Answering(PickFiles(file), () => Find<Button>(form, "btnImport").PerformClick());
            Assert.Equal(new[] { "Renew passport", "Water the plants" }, Rows(form, "lvwTask"));
            Assert.Equal(Text("Task.Message.Imported"), messages.Last());
            Assert.True(TaskCollection.GetInstantiated().GetAllTask()[1].Complete);
        }
    }
}
