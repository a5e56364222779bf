/*
 * Tests the appointment list and the screen snapshot forms by editing the files of a fresh copy of
 * the sample phone and pressing the forms' buttons. Open keeps the form under test in a field, so
 * Find, Click and Dispose all act on it. Same compares images on a sparse pixel grid, and Rows
 * flattens list items into strings for exact comparison. The snapshot test also answers the Save
 * dialog from a Timer, reaching the FileDialog's private controls by reflection.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using selmevio.ndWin32;
using SolvaVel.UILibrary;
using SolvaVel.UILibrary.Controls;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// The phone's calendar (WmAppointmentForm) and screen snapshot (Screensnap), opened as the main
    /// window opens them, over a fresh copy of the sample phone.
    /// </summary>
    public class UILibraryCalendarTests : IDisposable
    {
        private readonly string phone;
        private readonly string pc;
        private Form form;

        public UILibraryCalendarTests()
        {
            phone = SyncTests.NewPhone();
            // Folder on the PC side that receives the saved snapshot.
            pc = Path.Combine(Path.GetTempPath(), "wmpc-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(pc);
        }

        public void Dispose()
        {
            // form is set only once Open has run. DoEvents lets the disposal messages run before
            // the folders are deleted.
            if (form != null)
                form.Dispose();
            Application.DoEvents();
            Directory.Delete(phone, true);
            Directory.Delete(pc, true);
        }

        private static string Text(string key)
        {
            return Resource.GetInstance().GetString(key);
        }

        private void Open(Form frm)
        {
            form = frm;
            form.Show();
            // Lets the form finish loading before the test reads its controls.
            Application.DoEvents();
        }

        private T Find<T>(string name) where T : Control
        {
            return TestHelpers.Find<T>(form, name);
        }

        private void Click(string button)
        {
            TestHelpers.Click(Find<Control>(button));
        }

        private static void Same(Image expected, Image actual)
        {
            // Checks sizes, then compares every 7th pixel in each direction. For example, a 240 by
            // 320 image gives 35 by 46 = 1610 samples.
            Bitmap a = new Bitmap(expected), b = new Bitmap(actual);
            Assert.Equal(a.Size, b.Size);
            for (int x = 0; x < a.Width; x += 7)
                for (int y = 0; y < a.Height; y += 7)
                    Assert.Equal(a.GetPixel(x, y).ToArgb(), b.GetPixel(x, y).ToArgb());
        }

        [Fact]
        public void CalendarListsThePhonesAppointmentsByStartAndRereadsThem()
        {
            Open(new WmAppointmentForm());
            ListView list = Find<ListView>("lvwList");
            Assert.Equal(Text("Main.Button.Calendar"), form.Text);
            Assert.Equal(new[] { Text("WmAppointment.Columns.Subject"), Text("WmAppointment.Columns.Location"), Text("WmAppointment.Columns.Start"), Text("WmAppointment.Columns.End") },
                list.Columns.Cast<ColumnHeader>().Select(c => c.Text).ToArray());
            // Each row is subject, location, start and end joined by |, with times shown to the
            // minute.
            Assert.Equal(new[] { "Dentist|Harbour Street 12|2010-03-04 09:30|2010-03-04 10:00", "Project review|Room 301|2010-03-08 14:00|2010-03-08 15:30" }, Rows(list));

            // An appointment made on the phone shows after Refresh, in its place by start time.
            File.AppendAllText(Path.Combine(phone, "appointments.txt"), "\nid=3\nSubject=Lunch\nLocation=\nStart=2010-03-05 12:00:00\nEnd=\n");
            // The appended record starts on 2010-03-05 at 12:00, so after the reread it sorts
            // between the two existing appointments.
            Click("btnRefresh");
            Assert.Equal(new[] { "Dentist", "Lunch", "Project review" }, Rows(list).Select(r => r.Split('|')[0]).ToArray());
            // An empty location and end give empty cells, and the seconds of the start are
            // dropped.
            Assert.Equal("Lunch||2010-03-05 12:00|", Rows(list)[1]);
        }

        private static string[] Rows(ListView list)
        {
            // Joins every subitem's text with |; the first subitem is the item's own text.
            return list.Items.Cast<ListViewItem>().Select(i => string.Join("|", i.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text))).ToArray();
        }

        [Fact]
        public void ScreenshotShowsThePhonesScreenAndSavesItOnThePc()
        {
            Open(new SolvaVel.UILibrary.Screensnap.Screensnap());
            ndMobileShow show = Find<ndMobileShow>("mobileShow");
            // using closes the file, since Image.FromFile keeps it locked and the later write to
            // screen.png would fail.
            using (Image screen = Image.FromFile(Path.Combine(phone, "screen.png")))
                Same(screen, show.ImageShow);
            Assert.Equal(new Size(240, 320), show.MobileSize);

            // Refresh takes a new snapshot of what the screen shows now.
            using (Bitmap now = new Bitmap(240, 320))
            {
                using (Graphics g = Graphics.FromImage(now))
                    g.Clear(Color.Red);
                // Overwrites the phone's screen file with a red image of the same size.
                now.Save(Path.Combine(phone, "screen.png"));
                Click("btnRefresh");
                Same(now, show.ImageShow);
            }

            // Save as writes it to the file chosen on the PC as a PNG.
            string file = Path.Combine(pc, "shot.png");
            // Save opens a modal dialog, so a Timer ticking in that dialog's loop fills in the
            // file name and presses the save button. It stops itself at the first dialog it finds.
            using (Timer timer = new Timer())
            {
                timer.Interval = 100;
                timer.Tick += delegate
                {
                    Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal && f.GetType().Name == "DialogForm");
                    if (dialog == null)
                        return;
                    timer.Stop();
                    // The modal DialogForm's owner field is the FileDialog. Its private combo box
                    // and button are reached through the Field helper below.
                    object owner = dialog.GetType().GetField("owner", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(dialog);
                    ((ComboBox)Field(owner, "fileNameComboBox")).Text = file;
                    ((Button)Field(owner, "openSaveButton")).PerformClick();
                };
                timer.Start();
                Click("btnSave");
            }
            using (Image saved = Image.FromFile(file))
            {
                // Compares the raw format GUID, so the file must really be a PNG, not just named
                // .png.
                Assert.Equal(System.Drawing.Imaging.ImageFormat.Png.Guid, saved.RawFormat.Guid);
                Same(show.ImageShow, saved);
            }

            // A phone that gives no picture: nothing is shown and there is nothing to save.
            File.Delete(Path.Combine(phone, "screen.png"));
            Click("btnRefresh");
            Assert.Null(show.ImageShow);
            Assert.False(Find<Control>("btnSave").Enabled);
        }

        private static object Field(object owner, string name)
        {
            // Looks the fields up on FileDialog itself: they are private to that base class, and
            // GetField on the derived type would not find them.
            return typeof(FileDialog).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
        }
    }
}
