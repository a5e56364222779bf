/*
 * Runs the local backup and restore forms end to end against a copy of the sample phone. The
 * one-click backup writes one backup folder under a temporary root. The phone's stores are then
 * emptied, and the restore form reads the same root back into the phone. The constructor and
 * Dispose give each test its own phone copy and temp folder. A DialogAnswerer closes the message
 * boxes both forms raise and collects their texts in order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using selmevio.ndWin32;
using SolvaVel.UILibrary.UIForm;
using WebBackup;
using WindowsComputer;
using WindowsMobile;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// UILibrary's backup forms: the local one-click backup and the local restore (the main window's
    /// chooser opens them), against a fresh copy of the sample phone.
    /// </summary>
    public class UILibraryBackupTests : IDisposable
    {
        private readonly string phone;
        private readonly string tmp;

        public UILibraryBackupTests()
        {
            // Each test gets its own copy of the sample phone, which Dispose deletes again.
            phone = SyncTests.NewPhone();
            // A GUID in the name keeps each run's folder apart.
            tmp = Path.Combine(Path.GetTempPath(), "backuptest-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(tmp);
        }

        public void Dispose()
        {
            Directory.Delete(phone, true);
            Directory.Delete(tmp, true);
        }

        [Fact]
        public void ABackupOnThisComputerIsRestoredToThePhoneAndKept()
        {
            string root = Path.Combine(tmp, "Backup");
            using (DialogAnswerer answerer = new DialogAnswerer())
            {
                OneClickBackup backup = new OneClickBackup();
                // Points the form's private backup folder at the temp root before Show, so the
                // backup is written there.
                Field(backup, "m_BackupFolder", root);
                backup.Show();
                // The close button must be the control found 15 pixels left of the right edge and
                // 10 pixels down.
                Assert.Same(Find<Control>(backup, "btn_close"), backup.GetChildAtPoint(new System.Drawing.Point(backup.ClientSize.Width - 15, 10)));
                Click(backup, "btnStart_Click");
                // Single throws unless exactly one backup folder was made under the root.
                string folder = Directory.GetDirectories(root).Single();
                // Messages(1) waits for the success box, whose text is Backup.Success formatted
                // with the new folder's path.
                Assert.Equal(new[] { string.Format(Text("Backup.Success"), folder) }, answerer.Messages(1));
                Assert.True(backup.IsDisposed);
                Assert.True(File.Exists(Path.Combine(folder, "ItemContact", "Contact", "Wang, Li.vcf")));
                foreach (string item in new[] { "ItemSMS", "ItemCallHistory", "ItemBook", "ItemNote" })
                {
                    Assert.NotEmpty(Directory.GetFileSystemEntries(Path.Combine(folder, item)));
                }

                foreach (string store in new[] { "contacts.txt", "messages.txt", "calllog.txt", "tasks.txt" })
                {
                    File.WriteAllText(Path.Combine(phone, store), string.Empty);
                }
                // The caller lookup has read the emptied phone; after the restore it knows the number again.
                ContactCache.Instance.Clear();
                // The number must be unknown here, or the later check could pass without the
                // restore.
                Assert.Null(ContactCache.Instance.GetItemByAddress("13912345678"));
                RestoreForm restore = new RestoreForm();
                Field(restore, "m_BackupFolder", root);
                restore.Show();
                Click(restore, "btnRestore_Click");
                // Index 1 is the second message, the one after the backup's success.
                Assert.Equal("InterOp.Success", answerer.Messages(2)[1]);
                Assert.Contains(Contact.GetContact(), c => c.FileAs == "Wang, Li");
                Assert.Equal("Wang, Li", ContactCache.Instance.GetItemByAddress("13912345678")?.FileAs);
                Assert.Contains("body=Lunch at 12?", File.ReadAllText(Path.Combine(phone, "messages.txt")));
                Assert.Contains("number=96106", File.ReadAllText(Path.Combine(phone, "calllog.txt")));
                Assert.Contains(TaskCollection.GetInstantiated().GetAllTask(), t => t.Subject == "Renew passport");
                // The restore reads the backup without removing it.
                Assert.True(File.Exists(Path.Combine(folder, "ItemContact", "Contact", "Wang, Li.vcf")));
                restore.Close();
            }
        }

        private static string Text(string key)
        {
            return Resource.GetInstance().GetString(key);
        }

        /// <summary>
        /// Sets the field only when a value is given; passing null just reads it. Either way, the
        /// current value is returned.
        /// </summary>
        private static object Field(object form, string name, object value = null)
        {
            FieldInfo field = form.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic);
            if (value != null)
            {
                field.SetValue(form, value);
            }
            return field.GetValue(form);
        }
    }
}
