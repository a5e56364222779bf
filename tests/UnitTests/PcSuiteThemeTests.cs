/*
 * Opens the theme form on its phone tab over a fresh sample phone and checks the listing with
 * previews, making a theme current and undoing it, adding theme files from the PC, deleting,
 * renaming, exporting, and that a closed form ignores later plug events. Before anything runs, the
 * constructor puts the expand and explorer folders under the stubs at the front of PATH, so the
 * form's tool calls find them. Dispose closes the form, restores PATH and deletes both the phone
 * copy and the PC folder. Tiles are ndThemeItem controls in the flow panel, found by theme name;
 * Local maps phone paths to files in the copy so tests can compare bytes. Modal windows are
 * handled through Answering, which fills the shared messages list.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using selmevio.iPhone.PcSuite;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// The theme manager (010 ThemeForm) as the main window opens it, on its phone tab, over a
    /// fresh copy of the sample phone: \Windows\Ocean.tsk (in use) and
    /// \My Documents\91Mobile\Theme\Sunset.tsk. Previews come out of the .tsk through the
    /// expand.exe stand-in (stubs/expand), an export shows its folder with stubs/explorer. Modal
    /// windows are answered by a timer (Answering).
    /// </summary>
    public class PcSuiteThemeTests : IDisposable
    {
        /// <summary>
        /// Private instance fields, used here to reach into the file dialog.
        /// </summary>
        private const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Instance;
        /// <summary>
        /// Both sample themes are on the phone at the start, and Ocean is the current one.
        /// </summary>
        private const string Ocean = @"\Windows\Ocean.tsk";
        private const string Sunset = @"\My Documents\91Mobile\Theme\Sunset.tsk";
        // The colours of the sample themes' previews.
        private static readonly Color OceanBlue = Color.FromArgb(30, 90, 200), SunsetOrange = Color.FromArgb(230, 120, 40);
        // A theme (made with gcab) whose _setup.xml names its 4x4 green preview \Windows\stone.png.
        private const string ForestTsk = "TVNDRgAAAABnAQAAAAAAACwAAAAAAAAAAwEBAAIAAAAAAAAAYQAAAAEAAACrAAAAAAAAAAAAj13CXCAAX3NldHVwLnhtbABTAAAAqwAAAAAAj13CXCAAc3RvbmUucG5nAKYojwT+AP4APHdhcC1wcm92aXNpb25pbmdkb2M+PGNoYXJhY3RlcmlzdGljIHR5cGU9IlRvZGF5Ij48cGFybSBuYW1lPSJTb3VyY2UiIHZhbHVlPSJcV2luZG93c1xzdG9uZS5wbmciLz48cGFybSBuYW1lPSJOYW1lIiB2YWx1ZT0iRm9yZXN0Ii8+PC9jaGFyYWN0ZXJpc3RpYz48L3dhcC1wcm92aXNpb25pbmdkb2M+iVBORw0KGgoAAAANSUhEUgAAAAQAAAAEAQMAAACTPww9AAAAA1BMVEUooDwQTOrsAAAAC0lEQVQI12NggAAAAAgAAS8g3TEAAAAASUVORK5CYII=";
        private readonly string phone;
        private readonly string pc;
        private readonly string path;
        private readonly List<string> messages = new List<string>();
        private readonly ThemeForm form;
        private readonly FlowLayoutPanel tiles;

        public PcSuiteThemeTests()
        {
            // The old PATH is kept for Dispose; entries are joined with ':' as on Unix.
            path = Environment.GetEnvironmentVariable("PATH");
            Environment.SetEnvironmentVariable("PATH", Path.Combine(StubsFolder(), "expand") + ":" + Path.Combine(StubsFolder(), "explorer") + ":" + path);
            phone = SyncTests.NewPhone();
            // A separate PC-side folder for the themes that are added and exported.
            pc = Path.Combine(Path.GetTempPath(), "wmthemes-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(pc);
            form = new ThemeForm();
            form.Show();
            // DoEvents lets the form finish loading before its tab is clicked.
            Application.DoEvents();
            // Clicking the phone tab fills flowLayoutPanel1 with the phone's themes.
            Click(Find<Control>(form, "tabMobilePaper"));
            tiles = Find<FlowLayoutPanel>(form, "flowLayoutPanel1");
        }

        public void Dispose()
        {
            // Some tests close the form themselves, so Close runs only if it is not already
            // disposed, while Dispose always runs.
            if (!form.IsDisposed)
                form.Close();
            form.Dispose();
            Application.DoEvents();
            Environment.SetEnvironmentVariable("PATH", path);
            Directory.Delete(phone, true);
            Directory.Delete(pc, true);
        }

        private string Local(string devicePath)
        {
            // For example, "\Windows\Ocean.tsk" becomes "<phone>/files/Windows/Ocean.tsk": the
            // outer backslashes are trimmed and the rest become the platform separator.
            return Path.Combine(phone, "files", devicePath.Trim('\\').Replace('\\', Path.DirectorySeparatorChar));
        }

        private static string Text(string key)
        {
            // Localised text by key, compared with the recorded message texts.
            return selmevio.ndWin32.Resource.GetInstance().GetString(key);
        }

        private void Button(string name)
        {
            Click(Find<Control>(form, name));
        }

        private ndThemeItem Tile(string name)
        {
            // Single throws if no tile has the name or two tiles share it.
            return tiles.Controls.Cast<ndThemeItem>().Single(t => t.ThemeName == name);
        }

        private string[] Names()
        {
            // Kept in panel order, which the tests compare.
            return tiles.Controls.Cast<ndThemeItem>().Select(t => t.ThemeName).ToArray();
        }

        /// <summary>The colour of the preview beside the list.</summary>
        private Color Preview()
        {
            // Reads the image of the mobileShow preview control.
            return ((Bitmap)Find<SolvaVel.UILibrary.Controls.ndMobileShow>(form, "mobileShow").ImageShow).GetPixel(0, 0);
        }

        /// <summary>
        /// It hides TestHelpers.Field in this class and looks fields up on FileDialog only, so the
        /// owner must be a FileDialog.
        /// </summary>
        private static object Field(object owner, string name)
        {
            return typeof(FileDialog).GetField(name, Private).GetValue(owner);
        }

        [Fact]
        public void PhoneThemesAreListedWithTheirPreviews()
        {
            // Ocean comes first, then Sunset.
            Assert.Equal(new[] { "Ocean", "Sunset" }, Names());
            Assert.Equal(new[] { Ocean, Sunset }, tiles.Controls.Cast<ndThemeItem>().Select(t => t.MobilePath).ToArray());
            Assert.Equal(OceanBlue, ((Bitmap)Tile("Ocean").PictureImage).GetPixel(0, 0));
            Assert.Equal(SunsetOrange, ((Bitmap)Tile("Sunset").PictureImage).GetPixel(0, 0));
            // The first theme is selected and shown; clicking another shows that one.
            Assert.True(Tile("Ocean").IsOnFocus);
            Assert.Equal(OceanBlue, Preview());
            // Clicking a tile's picImage selects it.
            Click(Find<Control>(Tile("Sunset"), "picImage"));
            Assert.True(Tile("Sunset").IsOnFocus);
            Assert.False(Tile("Ocean").IsOnFocus);
            Assert.Equal(SunsetOrange, Preview());
        }

        [Fact]
        public void UseThemeMakesTheSelectedThemeThePhones()
        {
            Click(Find<Control>(Tile("Sunset"), "picImage"));
            // Answering runs the click with modal windows answered and their texts recorded; no
            // dialog handler is given.
            Answering(messages, null, () => Button("btnSetTheme"));
            Assert.Equal(Sunset, WindowsMobile.Theme.GetCurrentTheme());
            Assert.Equal(new[] { Text("Theme.Message.ThemeSuccess") }, messages);
            // Undo becomes available once a theme has been set.
            Assert.True(Find<Control>(form, "btnCancelTheme").Enabled);
        }

        [Fact]
        public void UndoPutsThePreviousThemeBack()
        {
            // Undo stays disabled until a theme is set.
            Assert.False(Find<Control>(form, "btnCancelTheme").Enabled);
            Click(Find<Control>(Tile("Sunset"), "picImage"));
            Answering(messages, null, () => Button("btnSetTheme"));
            Answering(messages, null, () => Button("btnCancelTheme"));
            Assert.Equal(Ocean, WindowsMobile.Theme.GetCurrentTheme());
            // Last is used because the set-theme message comes first.
            Assert.Equal(Text("Theme.Message.RestoreLast"), messages.Last());
            Assert.False(Find<Control>(form, "btnCancelTheme").Enabled);
        }

        [Fact]
        public void AddCopiesPcThemesToThePhone()
        {
            // Forest's preview is named in its _setup.xml; a PC theme named like one on the phone
            // gets a number, so nothing is overwritten.
            string forest = Path.Combine(pc, "Forest.tsk"), sunset = Path.Combine(pc, "Sunset.tsk");
            File.WriteAllBytes(forest, Convert.FromBase64String(ForestTsk));
            // It holds Ocean's bytes, so it can be told apart from the phone's Sunset.
            File.Copy(Local(Ocean), sunset);
            Answering(messages, dialog =>
            {
                // The dialog's owner field holds its FileDialog; both quoted paths go into the
                // file name box and the open button is pressed, which makes a two-file selection.
                object owner = dialog.GetType().GetField("owner", Private).GetValue(dialog);
                ((ComboBox)Field(owner, "fileNameComboBox")).Text = "\"" + forest + "\" \"" + sunset + "\"";
                ((Button)Field(owner, "openSaveButton")).PerformClick();
            }, () => Button("btnAdd"));

            // Each added file lands in the phone's Theme folder byte for byte.
            Assert.Equal(File.ReadAllBytes(forest), File.ReadAllBytes(Local(@"\My Documents\91Mobile\Theme\Forest.tsk")));
            Assert.Equal(File.ReadAllBytes(sunset), File.ReadAllBytes(Local(@"\My Documents\91Mobile\Theme\Sunset_1.tsk")));
            // The new tiles are appended after the existing ones, in the order the files were
            // chosen.
            Assert.Equal(new[] { "Ocean", "Sunset", "Forest", "Sunset_1" }, Names());
            Assert.Equal(Color.FromArgb(40, 160, 60), ((Bitmap)Tile("Forest").PictureImage).GetPixel(0, 0));
            // The last added tile takes the focus, but the preview still shows Ocean.
            Assert.True(Tile("Sunset_1").IsOnFocus);
            Assert.Equal(OceanBlue, Preview());
        }

        [Fact]
        public void DeleteRemovesTheTickedThemesFromThePhone()
        {
            // Delete is disabled until a tile is ticked.
            Assert.False(Find<Control>(form, "btnDelete").Enabled);
            Click(Find<CheckBox>(Tile("Sunset"), "chkImage"));
            Assert.True(Find<Control>(form, "btnDelete").Enabled);
            Answering(messages, null, () => Button("btnDelete"));
            // The delete question is the only box raised.
            Assert.Equal(new[] { Text("Theme.Message.IsDeleteTheme") }, messages);
            // Only the ticked theme is removed.
            Assert.False(File.Exists(Local(Sunset)));
            Assert.True(File.Exists(Local(Ocean)));
            Assert.Equal(new[] { "Ocean" }, Names());
            // No tick is left, so Delete is disabled again.
            Assert.False(Find<Control>(form, "btnDelete").Enabled);
        }

        [Fact]
        public void RenameRenamesTheThemeFileOnThePhone()
        {
            Click(Find<Control>(Tile("Sunset"), "picImage"));
            // Rename shows the txtLable edit box on the selected tile.
            Button("btnRename");
            TextBox box = Find<TextBox>(Tile("Sunset"), "txtLable");
            Assert.True(box.Visible);
            box.Text = "Dusk: red";
            // Clicking another theme ends the edit; the name loses what a file name can't hold.
            Click(Find<Control>(Tile("Ocean"), "picImage"));
            // For example, "Dusk: red" becomes "Dusk_ red": the ':' is replaced with '_' and the
            // space is kept.
            Assert.Equal(new[] { "Ocean", "Dusk_ red" }, Names());
            Assert.False(File.Exists(Local(Sunset)));
            Assert.True(File.Exists(Local(@"\My Documents\91Mobile\Theme\Dusk_ red.tsk")));
            // The tile's MobilePath follows the new file name.
            Assert.Equal(@"\My Documents\91Mobile\Theme\Dusk_ red.tsk", Tile("Dusk_ red").MobilePath);
        }

        [Fact]
        public void ExportCopiesTheTickedThemesToThePc()
        {
            Click(Find<CheckBox>(Tile("Ocean"), "chkImage"));
            Click(Find<CheckBox>(Tile("Sunset"), "chkImage"));
            // PickFolder(pc) chooses the PC folder as the export destination.
            Answering(messages, PickFolder(pc), () => Button("btnDownload"));
            // Each ticked theme is copied under its own file name.
            Assert.Equal(File.ReadAllBytes(Local(Ocean)), File.ReadAllBytes(Path.Combine(pc, "Ocean.tsk")));
            Assert.Equal(File.ReadAllBytes(Local(Sunset)), File.ReadAllBytes(Path.Combine(pc, "Sunset.tsk")));
            // Add is enabled again after the export.
            Assert.True(Find<Control>(form, "btnAdd").Enabled);
        }

        [Fact]
        public void AClosedWindowNoLongerTakesThePhonesEvents()
        {
            // The form is closed before the events, so handlers still attached would reach a
            // closed form.
            form.Close();
            // The phone's events come on another thread, as from the stand-in's timer.
            Exception error = null;
            // Plugging on another thread makes the events arrive off the UI thread; any exception
            // is kept and asserted null after Join.
            Thread thread = new Thread(() =>
            {
                try
                {
                    Stubs.Phone.Phone.Plug(false);
                    Stubs.Phone.Phone.Plug(true);
                }
                catch (Exception ex)
                {
                    error = ex;
                }
            });
            thread.Start();
            thread.Join();
            Assert.Null(error);
        }
    }
}
