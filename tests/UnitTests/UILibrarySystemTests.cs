/*
 * Opens the system info, registry and ringtone windows over a fresh phone copy and checks what
 * their lists show after clicks. The phone's answers come from text files in the copy, such as
 * device.txt and registry.txt. Edit rewrites those files between steps to change what the phone
 * reports, and Local maps a device path onto the copy's files folder. Open stores the shown form
 * in a shared field that Find and Click read, so each test works on the form it opened last.
 * DeviceInformation's cached values are cleared both in the constructor and in Dispose, so no test
 * sees another test's device data.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using selmevio.ndWin32;
using SolvaVel.UILibrary.Regedit;
using SolvaVel.UILibrary.RingTone;
using SolvaVel.UILibrary.UIForm;
using WindowsMobile;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// The system info, registry and ringtone windows (UILibrary) as the main window opens them,
    /// over a fresh copy of the sample phone. Modal windows are answered by a timer (Answering).
    /// </summary>
    public class UILibrarySystemTests : IDisposable
    {
        private readonly string phone;
        private readonly string pc;
        private readonly List<string> messages = new List<string>();
        /// <summary>
        /// Last form passed to Open; Find and Click use it, so Open must come first.
        /// </summary>
        private Form form;

        public UILibrarySystemTests()
        {
            phone = SyncTests.NewPhone();
            pc = Path.Combine(Path.GetTempPath(), "wmpc-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(pc);
            // Clears device data cached by an earlier test before this one reads the phone.
            DeviceInformation.ClearAllInfo();
        }

        public void Dispose()
        {
            if (form != null)
                form.Dispose();
            // Lets messages queued by the disposed form run before the cache is cleared and the
            // folders deleted.
            Application.DoEvents();
            DeviceInformation.ClearAllInfo();
            Directory.Delete(phone, true);
            Directory.Delete(pc, true);
        }

        private static string Text(string key)
        {
            return Resource.GetInstance().GetString(key);
        }

        private string Local(string devicePath)
        {
            // Example: @"\Storage Card\My Documents\bell_1.mp3" loses its leading backslash in
            // Trim and becomes phone/files/Storage Card/My Documents/bell_1.mp3.
            return Path.Combine(phone, "files", devicePath.Trim('\\').Replace('\\', Path.DirectorySeparatorChar));
        }

        /// <summary>Rewrites name=value lines of a phone file; a null value drops the line.</summary>
        private void Edit(string file, string name, string value)
        {
            string path = Path.Combine(phone, file);
            // Drops every line starting with "name=", duplicates included; "Card=" does not match
            // "CardFreeSize=" because the "=" is part of the prefix.
            List<string> lines = File.ReadAllLines(path).Where(l => !l.StartsWith(name + "=")).ToList();
            // The new value goes on the end, so line order in the file changes, e.g.
            // Edit("device.txt", "Line", "0") moves Line=0 to the last line.
            if (value != null)
                lines.Add(name + "=" + value);
            File.WriteAllLines(path, lines);
        }

        private T Open<T>(T opened) where T : Form
        {
            // The field is set before Show, so Find and Click work as soon as Open returns.
            form = opened;
            form.Show();
            Application.DoEvents();
            return opened;
        }

        private T Find<T>(string name) where T : Control
        {
            return TestHelpers.Find<T>(form, name);
        }

        private void Click(string name)
        {
            TestHelpers.Click(Find<Control>(name));
        }

        private static string[] Column(ListView list, int column)
        {
            // Reads one column per item in display order; column 0 is the item's own text.
            return list.Items.Cast<ListViewItem>().Select(i => i.SubItems[column].Text).ToArray();
        }

        [Fact]
        public void SystemInfoListsWhatThePhoneSaysAboutItself()
        {
            SystemInfoForm info = Open(new SystemInfoForm());
            ListView list = Find<ListView>("lvwInfo");
            Assert.Equal(Text("Main.Button.SystemInfo"), info.Text);
            // Eleven labels in this order; the expected texts are the resource strings for these
            // keys.
            Assert.Equal(new[] { "SystemInfo.Label.Model", "SystemInfo.Label.Serial", "SystemInfo.Label.Platform", "SystemInfo.Label.Version", "SystemInfo.Label.Screen", "SystemInfo.Label.Number", "Application.Label.NameInfo", "SystemInfo.Label.Line", "SystemInfo.Label.FreeSize", "SystemInfo.Label.Card", "SystemInfo.Label.CardFreeSize" }.Select(Text).ToArray(), Column(list, 0));
            // The free sizes are computed the same way the test expects the form to show them,
            // DeviceInformation values times 1024 through FileUnify.GetSize, so no size is fixed
            // here.
            Assert.Equal(new[] { "Contoso Touch 200", "35-209900-176148-1", Text("SystemInfo.Platform.1"), "5.2", "240 x 320", "13800000000", "Alex Chen", Text("SystemInfo.Line.On"), FileUnify.GetSize(DeviceInformation.FreeSize * 1024), @"\Storage Card", FileUnify.GetSize(DeviceInformation.CardFreeSize * 1024) }, Column(list, 1));

            // Refresh reads the phone again; what it no longer gives is left out.
            Edit("device.txt", "Subscriber", null);
            Edit("device.txt", "Card", null);
            Edit("device.txt", "Line", "0");
            // Refresh must read device.txt again, not reuse the values shown on opening.
            Click("btnRefresh");
            Assert.DoesNotContain("13800000000", Column(list, 1));
            Assert.DoesNotContain(@"\Storage Card", Column(list, 1));
            // With the Number row (index 5) gone, the Line row moves from index 7 to index 6.
            Assert.Equal(Text("SystemInfo.Line.Off"), list.Items[6].SubItems[1].Text);
        }

        [Fact]
        public void RegistryKeysOpenByPathAndShowTheirValues()
        {
            // dword:30 should be shown as 0x0000001e (30), since 0x1e is 30.
            Edit("registry.txt", "Timeout", "dword:30");
            RegeditForm regedit = Open(new RegeditForm());
            TreeView tree = Find<TreeView>("tvwKeys");
            ListView values = Find<ListView>("lvwValues");
            Assert.Equal(new[] { "HKEY_CLASSES_ROOT", "HKEY_CURRENT_USER", "HKEY_LOCAL_MACHINE" }, tree.Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray());

            // Lower-case hive name and trailing backslash; the assertion below expects the
            // upper-case path without the trailing separator.
            Find<TextBox>("txtKey").Text = @"hkey_local_machine\Software\PriviZo\Panda Reader\";
            Click("btnOpen");
            Assert.Equal(@"HKEY_LOCAL_MACHINE\Software\PriviZo\Panda Reader", tree.SelectedNode.FullPath);
            // Value rows come in this order: default, Timeout, Version, with types and data in
            // columns 1 and 2.
            Assert.Equal(new[] { "default", "Timeout", "Version" }, Column(values, 0));
            Assert.Equal(new[] { "REG_SZ", "REG_DWORD", "REG_SZ" }, Column(values, 1));
            Assert.Equal(new[] { @"\Program Files\PriviZo\Panda Reader\Panda Reader.exe", "0x0000001e (30)", "2.1" }, Column(values, 2));

            // A second key joins the nodes already there; a key without values is refused.
            Find<TextBox>("txtKey").Text = @"HKEY_LOCAL_MACHINE\Software\PriviZo\Panda Reader\Skins";
            // The Skins key has no values, so opening it must give the NoKey message, answered by
            // Answering.
            Answering(messages, null, () => Click("btnOpen"));
            Assert.Equal(new[] { Text("Regedit.Message.NoKey") }, messages);
            Find<TextBox>("txtKey").Text = @"HKEY_CURRENT_USER\ControlPanel\Owner";
            Click("btnOpen");
            Assert.Equal(new[] { "Alex Chen" }, Column(values, 2));
            // After a key under HKEY_CURRENT_USER is opened, the HKEY_LOCAL_MACHINE branch still
            // holds the single node opened first.
            Assert.Equal(new[] { "Panda Reader" }, tree.Nodes[2].Nodes[0].Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray());

            // Selecting a node shows its key again; the folders between hold no values.
            tree.SelectedNode = tree.Nodes[2].Nodes[0].Nodes[0].Nodes[0];
            // Selecting the deepest node lists its values again; row 2 is Version.
            Assert.Equal("2.1", values.Items[2].SubItems[2].Text);
            // Nodes[1].Nodes[0] is ControlPanel under HKEY_CURRENT_USER, a folder with no values;
            // the text box follows the selection.
            tree.SelectedNode = tree.Nodes[1].Nodes[0];
            Assert.Empty(values.Items);
            Assert.Equal(@"HKEY_CURRENT_USER\ControlPanel", Find<TextBox>("txtKey").Text);
        }

        [Fact]
        public void RingsAreListedAddedFromThePcAndDeleted()
        {
            RingsForm rings = Open(new RingsForm());
            ListView list = Find<ListView>("lvwRings");
            Assert.Equal(new[] { "Morning.wav" }, Column(list, 0));
            // Column 2 holds the folder of each ring.
            Assert.Equal(new[] { @"\Storage Card\My Documents\" }, Column(list, 2));

            // Rings from the PC go to the card's My Documents, under a new name when taken.
            string bell = Path.Combine(pc, "bell.mp3");
            File.WriteAllText(bell, "ID3 bell");
            Answering(messages, PickFiles(bell), () => Click("btnAdd"));
            // Adding the same file again gives it a free numbered name, bell_1.mp3.
            Answering(messages, PickFiles(bell), () => Click("btnAdd"));
            Assert.Equal(new[] { "bell.mp3", "bell_1.mp3", "Morning.wav" }, Column(list, 0).OrderBy(n => n).ToArray());
            Assert.Equal("ID3 bell", File.ReadAllText(Local(@"Storage Card\My Documents\bell_1.mp3")));
            // After adding, only the newest ring is selected.
            Assert.Equal(new[] { "bell_1.mp3" }, list.SelectedItems.Cast<ListViewItem>().Select(i => i.Text).ToArray());

            // Deleting asks first, then removes the selected rings from the phone.
            foreach (ListViewItem item in list.Items)
                item.Selected = item.Text != "bell.mp3";
            // All rings but bell.mp3 are selected; the confirmation is answered and must be the
            // only message.
            Answering(messages, null, () => Click("btnDelete"));
            Assert.Equal(new[] { Text("Common.Message.DeleteConfirm") }, messages);
            Assert.Equal(new[] { "bell.mp3" }, Column(list, 0));
            // Deleting removes the file from the phone copy, not just the list row.
            Assert.False(File.Exists(Local(@"Storage Card\My Documents\Morning.wav")));
        }

        [Fact]
        public void WithoutACardRingsGoToThePhoneWhenThereIsRoom()
        {
            // Without a Card line the phone reports no card, so the card's Morning.wav is not
            // listed.
            Edit("device.txt", "Card", null);
            string bell = Path.Combine(pc, "bell.mp3");
            File.WriteAllText(bell, "ID3 bell");
            RingsForm rings = Open(new RingsForm());
            Assert.Empty(Find<ListView>("lvwRings").Items);
            Answering(messages, PickFiles(bell), () => Click("btnAdd"));
            Assert.Equal(new[] { @"\My Documents\" }, Column(Find<ListView>("lvwRings"), 2));
            Assert.True(File.Exists(Local(@"My Documents\bell.mp3")));

            // A StoreSize of 1 leaves no room for the file.
            Edit("device.txt", "StoreSize", "1");
            // Removes the first copy so the File.Exists check below can only pass if this add
            // wrote nothing.
            File.Delete(Local(@"My Documents\bell.mp3"));
            Answering(messages, PickFiles(bell), () => Click("btnAdd"));
            Assert.Equal(new[] { Text("Ringtone.Message.NoSpaceRoom") }, messages);
            Assert.False(File.Exists(Local(@"My Documents\bell.mp3")));
        }
    }
}
