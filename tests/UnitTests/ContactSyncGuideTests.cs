/*
 * Runs the contact export wizard modally against a throwaway copy of the sample phone and checks
 * the vCard files it writes. The constructor copies the sample into a unique temp folder and
 * points PCSUITE_IPHONE at it. Dispose clears the variable and deletes the copy, so each test
 * starts from the same contacts. ShowWizard starts a WinForms timer before the blocking ShowDialog
 * call. Its ticks find the wizard, wait until the contact list is shown and filled, and then hand
 * control to the test's step delegate, which presses buttons through Click. The exported files are
 * read back with Read.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ContactSyncGuide;
using MobileSyncGuide;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// The contact export wizard of 002 (ContactSyncGuide) against a copy of the sample iPhone
    /// (stubs/iPhone/sample as PCSUITE_IPHONE), driven by a timer on its own message loop.
    /// </summary>
    public class ContactSyncGuideTests : IDisposable
    {
        /// <summary>
        /// Set per test instance from a GUID, so two runs never share a phone folder.
        /// </summary>
        private readonly string phone;
        private readonly string langFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Language", "en-US.lang");

        public ContactSyncGuideTests()
        {
            // The "N" format gives 32 hex digits without dashes, which keeps the folder name short
            // and plain.
            phone = Path.Combine(Path.GetTempPath(), "iphone-" + Guid.NewGuid().ToString("N"));
            Copy(Path.Combine(StubsFolder(), "iPhone", "sample"), phone);
            Environment.SetEnvironmentVariable("PCSUITE_IPHONE", phone);
        }

        public void Dispose()
        {
            // Cleared before the folder goes, so nothing later in the process reads a path to a
            // deleted copy.
            Environment.SetEnvironmentVariable("PCSUITE_IPHONE", null);
            Directory.Delete(phone, true);
        }

        [Fact]
        public void ExportsTheSelectedContactsToVCardFiles()
        {
            string folder;
            // The step selects every contact but one, found by its display text, and clicks Next
            // once. Returning true stops the timer, so the step does not run again while the
            // export goes on.
            DialogResult result = ShowWizard((wizard, list) =>
            {
                foreach (ListViewItem item in list.Items)
                    item.Selected = item.Text != "王 五";
                Click(wizard, "btnNext");
                return true;
            }, out folder);

            // OK from the wizard together with four files means the one unselected contact was
            // left out.
            Assert.Equal(DialogResult.OK, result);
            // The names are sorted ordinally, so "Li(1).vcf" comes before "Li.vcf": '(' (0x28)
            // sorts below '.' (0x2E).
            Assert.Equal(new[] { "Li(1).vcf", "Li.vcf", "Smith John.vcf", "张 三.vcf" },
                Directory.GetFiles(folder).Select(Path.GetFileName).OrderBy(f => f, StringComparer.Ordinal));

            vCardTool zhang = Read(folder, "张 三.vcf");
            Assert.Equal("张", zhang.Name.LastName);
            Assert.Equal("三", zhang.Name.FirstName);
            Assert.Equal("张 三", zhang.FormattedName);
            Assert.Equal("小张", zhang.NickName);
            Assert.Equal("示例公司", zhang.Organization);
            Assert.Equal("经理", zhang.Title);
            Assert.Equal("老同学", zhang.NoteText);
            Assert.Equal(new DateTime(1980, 5, 17), zhang.BirthDate);
            // Each number is shown as its type followed by its number, in the order the card lists
            // them.
            Assert.Equal(new[] { "Cellular 13800000001", "Home 010-62345678", "Work 010-87654321", "NotSpecified 400-800-0001" },
                zhang.PhoneNumbers.Cast<PhoneNumber>().Select(p => p.NumberType + " " + p.Number));
            Assert.Equal(new[] { "Preferred zhang@example.com", "NotSpecified zhangsan@example.net" },
                zhang.EmailAddresses.Cast<EmailAddress>().Select(e => e.EmailType + " " + e.Email));
            // The first two home pages; the third is dropped.
            Assert.Equal("http://zhang.example.com/", zhang.HomeURL);
            Assert.Equal("http://work.example.com/zhang", zhang.WorkURL);
            DeliveryAddress home = Assert.Single(zhang.Addresses.Cast<DeliveryAddress>());
            Assert.Equal(DeliveryAddressType_enum.Home, home.AddressType);
            Assert.Equal(new[] { "", "", "中关村大街1号", "北京", "北京", "100080", "中国" },
                new[] { home.PostOfficeAddress, home.ExtendedAddress, home.Street, home.Locality, home.Region, home.PostalCode, home.Country });
            // The medium photo wins over the thumbnail.
            Assert.Equal(new System.Drawing.Size(12, 16), zhang.Photo.Size);

            vCardTool smith = Read(folder, "Smith John.vcf");
            Assert.Equal("Dr.", smith.Name.HonorificPrefix);
            Assert.Equal("Jr.", smith.Name.HonorificSuffix);
            Assert.Equal(new DateTime(1975, 11, 3), smith.BirthDate);
            // A label of the user's own ("iPhone") and a pager are NotSpecified; a work fax is Work and Fax.
            Assert.Equal(new[] { "NotSpecified +1 555 0100", (PhoneNumberType_enum.Fax | PhoneNumberType_enum.Work) + " +1 555 0101", "NotSpecified +1 555 0102" },
                smith.PhoneNumbers.Cast<PhoneNumber>().Select(p => p.NumberType + " " + p.Number));
            Assert.Equal("NotSpecified john@example.org", smith.EmailAddresses.Cast<EmailAddress>().Select(e => e.EmailType + " " + e.Email).Single());
            DeliveryAddress work = Assert.Single(smith.Addresses.Cast<DeliveryAddress>());
            Assert.Equal(DeliveryAddressType_enum.Work, work.AddressType);
            Assert.Equal("95014", work.PostalCode);
            // Only a thumbnail on the phone.
            Assert.Equal(new System.Drawing.Size(8, 8), smith.Photo.Size);

            // Two contacts named Li: the second file gets "(1)".
            Assert.Equal(new[] { "13900000003", "13900000004" },
                new[] { "Li.vcf", "Li(1).vcf" }.Select(f => Read(folder, f).PhoneNumbers[0].Number).OrderBy(n => n));
        }

        [Fact]
        public void NothingSelectedShowsTheMessageAndExportsNothing()
        {
            // Loaded from the same language file the wizard is given, so the expected caption and
            // text follow that file.
            LanguageManager lang = new LanguageManager(langFile);
            string[] shown = null;
            // Tick state: 0 means Next has not been clicked yet, and 1 means the step is waiting
            // for the message box.
            int step = 0;
            string folder;
            DialogResult result = ShowWizard((wizard, list) =>
            {
                // Looked up by type name on every tick, because the message box type is not
                // referenced here.
                Form box = OpenForms().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm");
                // The first tick with a filled list clicks Next without changing any selection.
                if (step == 0)
                {
                    Click(wizard, "btnNext");
                    step = 1;
                }
                else if (box != null)
                {
                    // The caption is the form's Text. The body sits in the private msgbox_text
                    // field, which is read by reflection.
                    shown = new[] { box.Text, (string)box.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(box) };
                    box.Close();
                    // Cancel ends the wizard, so ShowDialog returns Cancel.
                    Click(wizard, "nd_btn_Cancel");
                    return true;
                }
                // False keeps the timer running, so the next tick looks for the box again.
                return false;
            }, out folder);

            Assert.Equal(DialogResult.Cancel, result);
            Assert.Equal(new[] { lang.GetString("InterOp.ContactSyncGuide.Alert", null), lang.GetString("InterOp.ContactSyncGuide.NoItemSelected", null) }, shown);
            // The out folder is still assigned when the wizard is cancelled, and it must hold no
            // files.
            Assert.Empty(Directory.GetFiles(folder));
        }

        /// <summary>
        /// Shows the wizard as its caller does. Once it lists the phone's contacts, step runs on
        /// each tick until it returns true; after a minute every window is closed.
        /// </summary>
        private DialogResult ShowWizard(Func<Form, ListView, bool> step, out string folder)
        {
            // Past this time the tick closes every form instead of running the step.
            DateTime deadline = DateTime.Now.AddMinutes(1);
            using (Timer timer = new Timer())
            {
                timer.Interval = 200;
                timer.Tick += delegate
                {
                    // The timer starts before the wizard exists, so early ticks find nothing and
                    // return.
                    Form wizard = OpenForms().FirstOrDefault(f => f is ContactSyncGuideForm);
                    if (wizard == null)
                        return;
                    ListView list = (ListView)wizard.Controls.Find("lvContactList", true)[0];
                    // Closing every open form ends ShowDialog, so a stuck run fails on its
                    // assertions instead of hanging.
                    if (DateTime.Now > deadline)
                    {
                        timer.Stop();
                        OpenForms().ForEach(f => f.Close());
                    }
                    else if (list.Visible && list.Items.Count > 0 && step(wizard, list))
                    {
                        timer.Stop();
                    }
                };
                timer.Start();
                // ShowDialog blocks and runs its own message loop on this thread, and that loop is
                // what raises the timer's Tick.
                return ContactSyncGuideForm.ShowDialog(null, langFile, out folder);
            }
        }

        private static List<Form> OpenForms()
        {
            // Copied into a list, so forms closed while the list is walked do not change the
            // collection being enumerated.
            return Application.OpenForms.Cast<Form>().ToList();
        }

        /// <summary>
        /// Clicks a button of the wizard from its message loop, outside the timer's tick.
        /// </summary>
        private static void Click(Form wizard, string name)
        {
            // Controls.Find searches all nested children and the first match is taken. Indexing
            // throws if no control has the name.
            Control button = wizard.Controls.Find(name, true)[0];
            // OnClick is protected on Control, so it is reached by reflection. This raises the
            // click handlers of any control type, not only Button.
            MethodInfo onClick = typeof(Control).GetMethod("OnClick", BindingFlags.Instance | BindingFlags.NonPublic);
            // Posted with BeginInvoke, so the click runs after the tick returns. Ticks keep coming
            // while a box opened by the click is up, which the second test relies on.
            wizard.BeginInvoke((MethodInvoker)(() => onClick.Invoke(button, new object[] { EventArgs.Empty })));
        }

        private static vCardTool Read(string folder, string file)
        {
            // Parse fills the card from the file at the combined path.
            vCardTool card = new vCardTool();
            card.Parse(Path.Combine(folder, file));
            return card;
        }
    }
}
