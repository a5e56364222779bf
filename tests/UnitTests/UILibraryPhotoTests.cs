/*
 * Drives the photo window and the one-key transfer form through their real WinForms controls, over
 * a per-test copy of the phone folder made by SyncTests.NewPhone and a scratch temp folder, both
 * deleted in Dispose. Each test shows a form and pumps messages with Application.DoEvents so
 * loading finishes. It then clicks buttons through TestHelpers and checks controls, files in the
 * phone copy, or resource strings. Modal message boxes and the contact sync wizard are handled by
 * timers that tick on the UI thread while the modal loop runs. Those timers record each message
 * text, in order, into the shared messages list. The upload test points the settings file at a
 * local web server and puts the old settings back afterwards.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ContactSyncGuide;
using PriviZo.Functions.NetCommunity;
using PriviZo.SDK.Utility;
using selmevio.ndWin32;
using SolvaVel.UILibrary.UIForm;
using Stubs.Web;
using WindowsMobile;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// The photo window (Photos.dll PhotoForm) and the one-key transfer (OneKeyForm) against a
    /// fresh copy of the sample phone; the transfer also against a copy of the sample iPhone.
    /// Modal dialogs are answered by a timer on the test thread.
    /// </summary>
    public class UILibraryPhotoTests : IDisposable
    {
        /// <summary>
        /// Root of this test's phone copy; deleted recursively in Dispose, so edits never reach
        /// another test.
        /// </summary>
        private readonly string phone;
        /// <summary>
        /// A GUID in "N" format (32 hex digits, no dashes) gives each test instance its own scratch
        /// folder.
        /// </summary>
        private readonly string work = Path.Combine(Path.GetTempPath(), "phototest-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Expected window titles and message texts are looked up here instead of being written as
        /// literals.
        /// </summary>
        private readonly Resource res = Resource.GetInstance();
        /// <summary>
        /// Filled in order by Answering or Answerer; tests compare the whole list, so an extra or
        /// missing dialog fails the assertion.
        /// </summary>
        private readonly List<string> messages = new List<string>();

        public UILibraryPhotoTests()
        {
            // xUnit builds a new instance for every test, so every test starts from its own
            // unmodified copy.
            phone = SyncTests.NewPhone();
            Directory.CreateDirectory(work);
        }

        public void Dispose()
        {
            Directory.Delete(phone, true);
            Directory.Delete(work, true);
        }

        [Fact]
        public void ShowsThePicturesInThePhonesAlbum()
        {
            using (PhotoForm form = new PhotoForm(Resource.GetInstance()))
            {
                form.Show();
                // Lets queued window messages run before the list is read.
                Application.DoEvents();
                ListView list = Find<ListView>(form, "lvwPhoto");
                // Assert.Single fails unless the album holds exactly one item; its Tag is a file
                // path whose bytes must match the phone's Beach.png.
                ListViewItem beach = Assert.Single(list.Items.Cast<ListViewItem>());
                Assert.Equal("Beach.png", beach.Text);
                Assert.Equal(File.ReadAllBytes(Path.Combine(phone, "files", "My Documents", "My Pictures", "Beach.png")), File.ReadAllBytes((string)beach.Tag));
                Assert.Equal(res.GetString("Main.Button.Photo"), form.Text);
            }
        }

        [Fact]
        public void PicturesAddedFromThePcLeaveOnesOfTheSameNameInTheAlbum()
        {
            string picture = Path.Combine(work, "Beach.png");
            // A red picture, whose bytes differ from the phone's Beach.png (the check at the
            // NotEqual below relies on that).
            File.WriteAllBytes(picture, Picture(Color.Red));
            string album = Path.Combine(phone, "files", "My Documents", "My Pictures");
            using (PhotoForm form = new PhotoForm(res))
            {
                form.Show();
                Application.DoEvents();
                // Answering runs the click while answering dialogs, and PickFiles(picture) chooses
                // the file in the open-file dialog; the Add button is read as a field by
                // reflection.
                Answering(messages, PickFiles(picture), () => Click((Control)Field(form, "btnAdd")));

                // The phone's own Beach.png stays; the new one gets a numbered name.
                Assert.Equal(File.ReadAllBytes(picture), File.ReadAllBytes(Path.Combine(album, "Beach_1.png")));
                // Proves the existing Beach.png was not overwritten by the same-named file.
                Assert.NotEqual(File.ReadAllBytes(picture), File.ReadAllBytes(Path.Combine(album, "Beach.png")));
                // Sorting makes the check independent of the order the list shows.
                Assert.Equal(new[] { "Beach.png", "Beach_1.png" }, Find<ListView>(form, "lvwPhoto").Items.Cast<ListViewItem>().Select(i => i.Text).OrderBy(t => t));
            }
        }

        [Fact]
        public void NothingIsUploadedWithoutSigningIn()
        {
            // Start(0) lets the server take a free port, which is read back from web.Port for the
            // BaseUrl.
            WebServer web = new WebServer(Path.Combine(work, "web"));
            NetServicesHandler service = NetServicesHandler.Register(web);
            web.Start(0);
            string settingsFile = Folder.AppFolder + "Settings.ini";
            // Null when there was no settings file, so the finally block knows whether to restore
            // one.
            string savedSettings = File.Exists(settingsFile) ? File.ReadAllText(settingsFile) : null;
            IniClass.SetIniSectionKey("NetServices", "BaseUrl", "http://127.0.0.1:" + web.Port + "/", settingsFile);
            try
            {
                using (Answerer answerer = new Answerer(messages))
                using (PhotoForm form = new PhotoForm(res))
                {
                    form.Show();
                    Application.DoEvents();
                    // The web site's upload command: the service doesn't know the token.
                    form.LoginService("token", true);
                    Assert.Equal(new[] { res.GetString("Main.Message.NoLogin") }, messages);

                    // A selected picture gives Upload something to send; it must stop with a
                    // second NoLogin message.
                    Find<ListView>(form, "lvwPhoto").Items[0].Selected = true;
                    Click(Find<Control>(form, "btnUpload"));
                    Assert.Equal(new[] { res.GetString("Main.Message.NoLogin"), res.GetString("Main.Message.NoLogin") }, messages);

                    // Neither upload window may have opened, and the service must have stored no
                    // picture rows.
                    Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f is ImageUploadListForm || f is ImageCardListForm);
                    Assert.Equal(0, service.Pictures.Rows.Count);
                }
            }
            finally
            {
                // Deleting before rewriting means a settings file that did not exist before stays
                // removed.
                File.Delete(settingsFile);
                if (savedSettings != null)
                {
                    File.WriteAllText(settingsFile, savedSettings);
                }
                // Runs even when an assertion fails, so the port is released.
                web.Stop();
            }
        }

        [Fact]
        public void OneKeyMovesTheIPhonesContactsToThePhone()
        {
            string iphone = Path.Combine(work, "iphone");
            // The iPhone data is copied under work and found through PCSUITE_IPHONE; the variable
            // is cleared in finally.
            Copy(Path.Combine(StubsFolder(), "iPhone", "sample"), iphone);
            Environment.SetEnvironmentVariable("PCSUITE_IPHONE", iphone);
            try
            {
                // Baseline, so the count check below only counts the five moved contacts.
                int before = Contact.GetContact().Count;
                using (Answerer answerer = new Answerer(messages))
                using (OneKeyForm form = new OneKeyForm())
                {
                    // The wizard lists the iPhone's contacts; all are picked and exported.
                    answerer.Wizard = (wizard, list) =>
                    {
                        // Called from Answerer's tick once the wizard's list is visible and
                        // filled; every listed contact is selected.
                        foreach (ListViewItem item in list.Items)
                        {
                            item.Selected = true;
                        }
                        // BeginInvoke queues the Next click on the wizard's message loop, so it
                        // runs after this tick handler has returned.
                        wizard.BeginInvoke((MethodInvoker)(() => Click(Find<Control>(wizard, "btnNext"))));
                    };
                    form.Show();
                    Application.DoEvents();
                    // The caller lookup has read the phone before the transfer; afterwards it knows the moved numbers.
                    Assert.Null(WindowsComputer.ContactCache.Instance.GetItemByAddress("13800000001"));
                    Click(Find<Control>(form, "btnStart"));

                    // Exactly one message: the success text formatted with 5 moved contacts.
                    Assert.Equal(new[] { string.Format(res.GetString("OneKey.Message.Success"), 5) }, messages);
                    List<ContactItem> contacts = Contact.GetContact();
                    Assert.Equal(before + 5, contacts.Count);
                    // Single fails on zero or duplicate matches, so a contact written twice also
                    // fails.
                    ContactItem zhang = contacts.Single(c => c.FileAs == "张 三"), smith = contacts.Single(c => c.FileAs == "Smith John");
                    // Main, fax and pager numbers too, each in its field or a free one.
                    Assert.Equal(new[] { "13800000001", "400-800-0001" }, new[] { zhang.MobileTelephoneNumber, zhang.CarTelephoneNumber });
                    Assert.Equal("+15550101", smith.BusinessFaxNumber);
                    Assert.Contains("+15550102", new[] { smith.HomeTelephoneNumber, smith.BusinessTelephoneNumber, smith.MobileTelephoneNumber });
                    Assert.Equal("张 三", WindowsComputer.ContactCache.Instance.GetItemByAddress("13800000001")?.FileAs);
                    ProgressBar progress = Find<ProgressBar>(form, "pgbImport");
                    // The progress bar must end at its maximum.
                    Assert.Equal(progress.Maximum, progress.Value);
                }
            }
            finally
            {
                // Cleared so later tests do not read the iPhone copy.
                Environment.SetEnvironmentVariable("PCSUITE_IPHONE", null);
            }
        }

        #region helpers

        /// <summary>
        /// Answers message boxes with OK and keeps their text; hands a wizard that lists contacts
        /// to Wizard once. After a minute every window is closed.
        /// </summary>
        private class Answerer : IDisposable
        {
            /// <summary>
            /// Set by the test; cleared after its first call, so it runs for one wizard only.
            /// </summary>
            public Action<Form, ListView> Wizard;
            /// <summary>
            /// A WinForms timer, so each tick runs on the UI thread every 100 ms, also while a
            /// modal dialog's loop is running.
            /// </summary>
            private readonly Timer timer = new Timer { Interval = 100 };
            /// <summary>
            /// Fixed at construction; the one-minute limit counts from when the Answerer is made.
            /// </summary>
            private readonly DateTime deadline = DateTime.Now.AddMinutes(1);

            public Answerer(List<string> messages)
            {
                timer.Tick += delegate
                {
                    // Iterates a copy, because closing a form changes Application.OpenForms during
                    // the loop.
                    foreach (Form form in new ArrayList(Application.OpenForms))
                    {
                        // Past the deadline every open form is closed, the test's own included, so
                        // a hung modal loop returns.
                        if (DateTime.Now > deadline)
                        {
                            form.Close();
                        }
                        else if (form.GetType().Name == "MessageBoxForm" && form.Visible)
                        {
                            // The message box is matched by type name and its text read from the
                            // private field msgbox_text; setting DialogResult ends the modal loop
                            // with OK.
                            messages.Add((string)form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form));
                            form.DialogResult = DialogResult.OK;
                        }
                        else if (form is ContactSyncGuideForm && Wizard != null)
                        {
                            // The wizard is only handed over once its contact list is visible and
                            // has items; earlier ticks skip it.
                            ListView list = Find<ListView>(form, "lvContactList");
                            if (list.Visible && list.Items.Count > 0)
                            {
                                Wizard(form, list);
                                Wizard = null;
                            }
                        }
                    }
                };
                timer.Start();
            }

            public void Dispose()
            {
                // Stops the ticks; dialogs opened after this are not answered.
                timer.Dispose();
            }
        }

        #endregion
    }
}
