/*
 * Exercises the WebBackup sync classes by exporting the phone copy's store files into tmp,
 * emptying the stores, importing back and comparing. The backup and restore forms are also run end
 * to end against a local WebServer that serves the backup service. Service points the configured
 * web-reference URL at that server and exposes this phone's account folder under the service
 * store. Whether that folder exists decides whether a backup is accepted. DialogAnswerer from
 * TestHelpers answers the dialogs and gives back the message keys it recorded.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ICSharpCode.SharpZipLib.Zip;
using selmevio.iPhone.PcSuite;
using Stubs.Web;
using WebBackup;
using WindowsMobile;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// 011 (WebBackup): its sync classes against a fresh copy of the sample phone, and the web backup
    /// and restore through the backup service on the web stand-in.
    /// </summary>
    public class WebBackupTests : IDisposable
    {
        private readonly string phone;
        private readonly string tmp;

        public WebBackupTests()
        {
            // Each test instance gets its own phone copy and export folder, both deleted
            // recursively in Dispose.
            phone = SyncTests.NewPhone();
            tmp = Path.Combine(Path.GetTempPath(), "webbackuptest-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(tmp);
        }

        public void Dispose()
        {
            Directory.Delete(phone, true);
            Directory.Delete(tmp, true);
        }

        /// <summary>The lines of a phone store file but its record ids, sorted.</summary>
        private static string[] Fields(string file)
        {
            // Drops empty lines and id= lines and sorts the rest, so the comparison ignores record
            // ids and line order.
            return File.ReadAllLines(file).Where(l => l.Length > 0 && !l.StartsWith("id=")).OrderBy(l => l).ToArray();
        }

        [Fact]
        public void MessagesGoBackToTheirFolders()
        {
            SMSSync sync = new SMSSync(Device.Instance, tmp);
            Assert.True(sync.Export());
            // Emptying the store means every message found below came back through Import.
            File.WriteAllText(Path.Combine(phone, "messages.txt"), string.Empty);
            Assert.True(sync.Import());

            List<SMSItem> items = new List<SMSItem>();
            // Collects each top-level folder and its direct subfolders; deeper folders are not
            // searched.
            foreach (SMSFolderItem folder in new SMS().SMSFolderList)
            {
                items.AddRange(folder.SMSList);
                folder.SubFolderList.ForEach(f => items.AddRange(f.SMSList));
            }
            SMSItem balance = items.Find(m => m.MessageBody == "Your balance is 23.50.");
            Assert.Equal("10086", balance.SenderMailAddress);
            // Each message must return to its own folder, the inbox one and the sent one alike.
            Assert.Equal(SMSFolderMask.SMS_FOLDER_INBOX, balance.FolderInfos.Mask);
            SMSItem sent = items.Find(m => m.MessageBody == "Yes, see you there.");
            Assert.Equal(SMSFolderMask.SMS_FOLDER_SENT, sent.FolderInfos.Mask);
            Assert.Contains(items, m => m.MessageBody.Contains("Please bring the drawings."));
        }

        [Fact]
        public void TasksGoBackWithTheirDatesAndFlags()
        {
            // A task without dates, as an ordinary task is.
            string store = Path.Combine(phone, "tasks.txt");
            // Makes one task dateless; the replace only matches "\n" line ends, and if it finds
            // nothing the file stays unchanged.
            File.WriteAllText(store, File.ReadAllText(store).Replace("StartDate=2010-03-01 00:00:00\nDueDate=2010-03-01 00:00:00", "StartDate=\nDueDate="));
            List<Task> before = TaskCollection.GetInstantiated().GetAllTask();
            NoteSync sync = new NoteSync(Device.Instance, tmp);
            Assert.True(sync.Export());
            File.WriteAllText(Path.Combine(phone, "tasks.txt"), string.Empty);
            Assert.True(sync.Import());

            List<Task> after = TaskCollection.GetInstantiated().GetAllTask();
            // Import must restore exactly as many tasks as there were.
            Assert.Equal(before.Count, after.Count);
            Task passport = after.Find(t => t.Subject == "Renew passport");
            Assert.Equal("Photos and the old passport.", passport.Body);
            Assert.Equal(new DateTime(2010, 3, 20), passport.DueDate);
            Assert.Equal(new DateTime(2010, 3, 15, 9, 0, 0), passport.ReminderTime);
            Assert.True(passport.ReminderSet);
            Task plants = after.Find(t => t.Subject == "Water the plants");
            Assert.True(plants.Complete);
            Assert.True(plants.IsRecurring);
            // A recurring task keeps equal start and due dates.
            Assert.Equal(plants.StartDate, plants.DueDate);
        }

        [Fact]
        public void ARestoreCancelledDuringTheImportEndsAsCancelled()
        {
            string folder = Path.Combine(tmp, "Restore");
            // Notes are exported into Restore/ItemNote, the folder layout the restore form is
            // given.
            Assert.True(new NoteSync(Device.Instance, Directory.CreateDirectory(Path.Combine(folder, "ItemNote")).FullName).Export());
            using (DialogAnswerer answerer = new DialogAnswerer())
            using (WebRestoreForm form = new WebRestoreForm(folder))
            {
                // Cancel is pressed while the first task is written back.
                MobileSyncGuide.SyncManager manager = (MobileSyncGuide.SyncManager)typeof(WebRestoreForm).GetField("syncManager", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
                manager.SyncSubProgress += (s, e) => Click(form, "btnCancel_Click");
                // Cancelling during the import must close the dialog with Cancel.
                Assert.Equal(DialogResult.Cancel, form.ShowDialog());
            }
        }

        [Fact]
        public void CallHistoryGoesBackToThePhone()
        {
            string log = Path.Combine(phone, "calllog.txt");
            string[] before = Fields(log);
            CallHistorySync sync = new CallHistorySync(Device.Instance, tmp);
            Assert.True(sync.Export());
            File.WriteAllText(log, string.Empty);
            Assert.True(sync.Import());
            Assert.Equal(before, Fields(log));
        }

        [Fact]
        public void ACustomFolderIsRestoredFromItsPageFile()
        {
            string pictures = Path.Combine(phone, "files", "My Documents", "My Pictures");
            byte[] beach = File.ReadAllBytes(Path.Combine(pictures, "Beach.png"));
            string item = Path.Combine(tmp, "ItemCustom1");
            // Exported with a PageFile.xml describing the folder; the import below is built from
            // the item folder alone.
            Assert.True(new CustomSync(Device.Instance, item, @"\My Documents\My Pictures", true).Export());
            Assert.True(File.Exists(Path.Combine(item, "PageFile.xml")));
            // The whole pictures folder is removed, so the import must recreate it.
            Directory.Delete(pictures, true);

            Assert.True(new CustomSync(Device.Instance, item).Import());
            Assert.Equal(beach, File.ReadAllBytes(Path.Combine(pictures, "Beach.png")));
        }

        [Fact]
        public void WebBackupUploadsThePhoneAndWebRestoreWritesItBack()
        {
            using (Service service = new Service(tmp))
            using (DialogAnswerer answerer = new DialogAnswerer("secret"))
            {
                // With an account folder the service accepts this phone's backup (compare the test
                // without an account).
                Directory.CreateDirectory(service.Account);
                WebBackupForm backup = new WebBackupForm(false);
                backup.Show();
                Click(backup, "btnStart_Click");
                Assert.Equal(new[] { "WebBackup.BackupSuccess" }, answerer.Messages(1));
                string zip = Path.Combine(service.Account, "backup.zip");
                using (ZipFile file = new ZipFile(zip))
                {
                    // The zip must hold contacts, call history and an encrypted sms.dat entry.
                    Assert.NotNull(file.GetEntry("ItemContact/Contact/Wang, Li.vcf"));
                    Assert.NotNull(file.GetEntry("ItemCallHistory/callhistory.dat"));
                    Assert.True(file.GetEntry("ItemSMS/sms.dat").IsCrypted);
                }
                // After success the backup form is gone or hidden.
                Assert.True(backup.IsDisposed || !backup.Visible);

                // Emptying both stores means the contact and the call number found below came back
                // through the restore.
                File.WriteAllText(Path.Combine(phone, "contacts.txt"), string.Empty);
                File.WriteAllText(Path.Combine(phone, "calllog.txt"), string.Empty);
                WebBackupForm restore = new WebBackupForm(true);
                restore.Show();
                Click(restore, "btnStart_Click");
                Assert.Equal(new[] { "WebBackup.BackupSuccess", "InterOp.Success" }, answerer.Messages(2));
                Assert.Contains(Contact.GetContact(), c => c.FileAs == "Wang, Li");
                Assert.Contains("number=96106", File.ReadAllText(Path.Combine(phone, "calllog.txt")));
                // The restore's temporary folder for this serial must be deleted afterwards.
                Assert.False(Directory.Exists(Path.Combine(Path.GetTempPath(), "WebRestore", DeviceInformation.Serial)));
            }
        }

        [Fact]
        public void WebBackupsInARowDoNotWaitWhenThePhoneCameWhileTheMainWindowWasMade()
        {
            using (Service service = new Service(tmp))
            using (DialogAnswerer answerer = new DialogAnswerer("secret"))
            {
                Directory.CreateDirectory(service.Account);
                // The phone comes while the main window is made: the stand-in's timer, a thread-pool thread, announces
                // it before the window has a handle.
                Stubs.Phone.Phone.Plug(false);
                PhoneEvent("connect", "event=connect");
                MainForm main = new MainForm(new string[0]);
                // Waits until the device reports itself connected before showing the main window.
                Until(() => Device.Instance.IsConnected);
                main.Show();
                try
                {
                    // Ten backups in a row; each must end with its own success message, the i-th
                    // recorded one.
                    for (int i = 1; i <= 10; i++)
                    {
                        WebBackupForm backup = new WebBackupForm(false);
                        backup.Show();
                        Click(backup, "btnStart_Click");
                        Assert.Equal("WebBackup.BackupSuccess", answerer.Messages(i).Last());
                    }
                }
                finally
                {
                    // Closes the main window even when a backup fails.
                    CloseMainWindow(main);
                }
            }
        }

        [Fact]
        public void AddFilesListsThePhoneFolderPickedInTheDialog()
        {
            using (new DialogAnswerer("secret"))
            using (WebBackupForm backup = new WebBackupForm(false))
            {
                backup.Show();
                Click(backup, "btnAddFile_Click");
                // The private list is read by reflection; the folder picked in the dialog must be
                // its only entry.
                ListBox files = (ListBox)typeof(WebBackupForm).GetField("lstFiles", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(backup);
                Assert.Equal(new object[] { @"\My Documents\" }, files.Items.Cast<object>());
            }
        }

        [Fact]
        public void APhoneWithoutAnAccountIsNotBackedUp()
        {
            using (Service service = new Service(tmp))
            using (DialogAnswerer answerer = new DialogAnswerer("secret"))
            {
                WebBackupForm backup = new WebBackupForm(false);
                backup.Show();
                Click(backup, "btnStart_Click");
                Assert.Equal(new[] { "WebBackup.CannotBackup" }, answerer.Messages(1));
                // Without an account the backup is refused and the service creates no account
                // folder.
                Assert.False(Directory.Exists(service.Account));
                backup.Close();

                WebBackupForm restore = new WebBackupForm(true);
                restore.Show();
                Click(restore, "btnStart_Click");
                // A restore with no account reports NoBackup after the earlier CannotBackup.
                Assert.Equal(new[] { "WebBackup.CannotBackup", "WebBackup.NoBackup" }, answerer.Messages(2));
                restore.Close();
            }
        }

        [Fact]
        public void CheckBackupDataShowsTheFormWhenThePhoneHasNoBackupYet()
        {
            using (Service service = new Service(tmp))
            {
                WebBackupForm form = new WebBackupForm(false);
                form.CheckBackupData();
                // Without an account folder the form must stay hidden for the whole wait.
                Assert.False(Pump(() => form.Visible, 3));

                Directory.CreateDirectory(service.Account);
                form.CheckBackupData();
                // Once the account folder exists, the form must become visible within the longer
                // wait.
                Assert.True(Pump(() => form.Visible, 20));
                form.Close();
            }
        }

        /// <summary>
        /// The web stand-in with the backup service, the service URL pointed at it, and this phone's account folder.
        /// </summary>
        private sealed class Service : IDisposable
        {
            private readonly WebServer server;
            private readonly string url;

            public Service(string tmp)
            {
                // The server's files live under tmp/web, which the test's Dispose deletes.
                server = new WebServer(Path.Combine(tmp, "web"));
                BackupService.Register(server);
                server.Start(0);
                // The configured URL is saved here and put back in Dispose, so later code sees the
                // setting unchanged.
                url = WebBackup.Properties.Settings.Default.WebBackup_WebReference_ResBackupService;
                // The port was chosen by Start(0), so the URL is only known after the server runs.
                WebBackup.Properties.Settings.Default.WebBackup_WebReference_ResBackupService = "http://localhost:" + server.Port + BackupService.ServicePath;
                // The account folder is the store root for the host "localhost" plus this phone's
                // serial; it is not created here.
                Account = Path.Combine(BackupService.Store(server, "localhost"), DeviceInformation.Serial);
            }

            public string Account { get; private set; }

            public void Dispose()
            {
                WebBackup.Properties.Settings.Default.WebBackup_WebReference_ResBackupService = url;
                server.Stop();
            }
        }
    }
}
