/*
 * Exercises the skinned-form base class and the static helpers of the shared Win32 library.
 * SkinForm overrides each GuiBaseForm hook, calls the base, and then appends the hook's name to
 * Steps. That lets the test check the order of calls and lets BeforeFormClose veto a close through
 * RefuseClose. The other tests call helpers directly: language resource lookup and switching, INI
 * reads and writes on a temp file, pinyin initials, byte-order-mark detection, and creating a
 * class by name from an assembly. State shared beyond one test, the current language and temp
 * files, is put back in finally blocks.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using PriviZo.SDK.Utility;
using selmevio.ndWin32;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    public class NdWin32Tests
    {
        /// <summary>
        /// A skinned form as the program's forms build it: it records the order of the steps that
        /// GuiBaseForm runs and can refuse to close.
        /// </summary>
        private class SkinForm : GuiBaseForm
        {
            /// <summary>
            /// Appended after each base call, so the list order is the order in which GuiBaseForm
            /// invokes the hooks.
            /// </summary>
            public readonly List<string> Steps = new List<string>();
            /// <summary>
            /// Read in BeforeFormClose after the base runs, so the test decides whether a close
            /// goes through.
            /// </summary>
            public bool RefuseClose;

            public SkinForm()
            {
                this.ClientSize = new System.Drawing.Size(400, 300);
                this.ndGuiPositionData = "185,70,39,73";
                this.StartPosition = FormStartPosition.Manual;
            }

            public ndPictureButton Button(string name)
            {
                // The title buttons are looked up by name among the form's direct controls. The
                // cast throws if the control is missing or of another type.
                return (ndPictureButton)this.Controls[name];
            }

            protected override void InitControls()
            {
                base.InitControls();
                Steps.Add("InitControls");
            }

            protected override void SetInterface()
            {
                base.SetInterface();
                Steps.Add("SetInterface");
                this.Text = MyResource.GetString("BookMark.Text");
            }

            protected override void SetSkinInterface()
            {
                base.SetSkinInterface();
                Steps.Add("SetSkinInterface");
                this.ndGuiBackground = MyResourceDLL.GetImage("bgr_white");
            }

            protected override void BeforeFormClose(ref bool pblnCancelClose)
            {
                base.BeforeFormClose(ref pblnCancelClose);
                Steps.Add("BeforeFormClose");
                // Assigned after the base call, so the test's flag replaces whatever the base
                // decided.
                pblnCancelClose = RefuseClose;
            }
        }

        [Fact]
        public void SkinnedFormOpensAndItsTitleButtonsWork()
        {
            SkinForm form = new SkinForm();
            // Turned off before Show, so the title buttons are laid out without minimize when the
            // form appears.
            form.MinimizeBox = false;
            form.Show();
            // DoEvents handles the pending messages, so the hooks run during showing have finished
            // before Steps is checked.
            Application.DoEvents();
            Assert.Equal(new[] { "InitControls", "SetInterface", "SetSkinInterface" }, form.Steps);
            Assert.Equal(FormBorderStyle.None, form.FormBorderStyle);
            Assert.NotNull(form.ndGuiBackground);
            // MinimizeBox is off, so only close and maximize show, side by side at the top right.
            Assert.False(form.Button("btn_minimize").Visible);
            // The maximize button's right edge meets the close button's left edge, so the two sit
            // with no gap.
            Assert.Equal(form.Button("btn_close").Left, form.Button("btn_maximize").Right);

            form.RefuseClose = true;
            // The first close is vetoed and the form survives. The second, with the veto off,
            // disposes it.
            Click(form.Button("btn_close"));
            Assert.False(form.IsDisposed);
            form.RefuseClose = false;
            Click(form.Button("btn_close"));
            Assert.True(form.IsDisposed);
            // Both attempts reached the hook, so the veto did not stop the hook from running next
            // time.
            Assert.Equal(2, form.Steps.FindAll(s => s == "BeforeFormClose").Count);

            // Xvfb has no window manager to change a shown window's state, so the state buttons are
            // clicked on a form whose window is not made yet.
            SkinForm other = new SkinForm();
            // Maximize toggles: the first click maximizes and the second brings the form back to
            // Normal.
            Click(other.Button("btn_maximize"));
            Assert.Equal(FormWindowState.Maximized, other.WindowState);
            Click(other.Button("btn_maximize"));
            Assert.Equal(FormWindowState.Normal, other.WindowState);
            Click(other.Button("btn_minimize"));
            Assert.Equal(FormWindowState.Minimized, other.WindowState);
            // Disposed by hand because this form was never shown or closed.
            other.Dispose();
        }

        [Fact]
        public void ResourceReadsBothPacksAndSwitchesLanguage()
        {
            // A shared instance, so the language is saved here and restored in finally for other
            // tests.
            Resource resource = Resource.GetInstance();
            string before = resource.CurrentLang;
            try
            {
                Assert.Contains(resource.LangPack, l => l.LangName == "en-US");
                Assert.Contains(resource.LangPack, l => l.LangName == "zh-CN");
                // After the switch, both the instance and the static MyPCSuite.MyResource wrapper
                // return zh-CN text, so they share the current language.
                resource.CurrentLang = "zh-CN";
                Assert.Equal("确定", resource.GetString("Common.Button.OK"));
                Assert.Equal("已连接", MyPCSuite.MyResource.GetString("Main.Label.Connect"));
                resource.CurrentLang = "en-US";
                Assert.Equal("en-US", resource.CurrentLang);
                Assert.Equal("OK", MyResource.GetString("Common.Button.OK"));
                // Keys are matched without case and surrounding spaces; \n in a value is a line break.
                Assert.Equal("Downloading:", resource.GetString("Application.Message.DownLoading "));
                Assert.Contains(Environment.NewLine, resource.GetString("Main.Message.UserInfo"));
                // An unknown key gives an empty string, not null or an exception.
                Assert.Equal(string.Empty, resource.GetString("No.Such.Key"));
            }
            finally
            {
                resource.CurrentLang = before;
            }
        }

        [Fact]
        public void IniValuesRoundTrip()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".ini");
            try
            {
                // The file has a comment line, a blank line and spaces around '='. The next lookup
                // uses a lower-case section and key and gets the trimmed value.
                File.WriteAllText(file, "; settings\n[Upgrade]\nURL = http://127.0.0.1/a\n\n[Other]\nX=1\n");
                Assert.Equal("http://127.0.0.1/a", IniClass.GetIniSectionKey("upgrade", "url", file));
                // These calls add a key to an existing section, overwrite an existing key, and add
                // a new section.
                IniClass.SetIniSectionKey("Upgrade", "LastUpgrade", "2009-1-1", file);
                IniClass.SetIniSectionKey("Upgrade", "URL", "http://127.0.0.1/b", file);
                IniClass.SetIniSectionKey("Config", "Language", "zh-CN", file);
                Assert.Equal("http://127.0.0.1/b", IniClass.GetIniSectionKey("Upgrade", "URL", file));
                Assert.Equal("2009-1-1", IniClass.GetIniSectionKey("Upgrade", "LastUpgrade", file));
                Assert.Equal("zh-CN", IniClass.GetIniSectionKey("Config", "Language", file));
                Assert.Equal("1", IniClass.GetIniSectionKey("Other", "X", file));
                // The section names come back separated by NUL characters, in file order, with the
                // new section last and the comment line not counted.
                Assert.Equal(new[] { "Upgrade", "Other", "Config" }, IniClass.GetIniAllSection(file).Split('\0'));
                // A missing key and a missing file both give an empty string.
                Assert.Equal(string.Empty, IniClass.GetIniSectionKey("Other", "Y", file));
                Assert.Equal(string.Empty, IniClass.GetIniSectionKey("Upgrade", "URL", file + ".missing"));
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void SpellCodeGivesPinyinInitials()
        {
            // Chinese characters become upper-case initials, while ASCII letters and digits pass
            // through unchanged, as "Lsabc1" shows.
            Assert.Equal("ZS", SpellClass.MakeSpellCode("张三", SpellOptions.ndSimple));
            Assert.Equal("Lsabc1", SpellClass.MakeSpellCode("李sabc1", SpellOptions.ndSimple));
            Assert.Equal("AZ", SpellClass.MakeSpellCode("啊做", SpellOptions.ndSimple));
            // Empty input gives empty output.
            Assert.Equal(string.Empty, SpellClass.MakeSpellCode("", SpellOptions.ndSimple));
        }

        [Fact]
        public void EncodingFollowsTheByteOrderMark()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".txt");
            try
            {
                // UTF-8 byte-order mark EF BB BF followed by 'A'.
                File.WriteAllBytes(file, new byte[] { 0xEF, 0xBB, 0xBF, 0x41 });
                Assert.Equal(Encoding.UTF8, Common.CheckEncoding(file));
                // FF FE marks little-endian UTF-16, which is Encoding.Unicode. FE FF below marks
                // big-endian UTF-16.
                File.WriteAllBytes(file, new byte[] { 0xFF, 0xFE, 0x41, 0x00 });
                Assert.Equal(Encoding.Unicode, Common.CheckEncoding(file));
                File.WriteAllBytes(file, new byte[] { 0xFE, 0xFF, 0x00, 0x41 });
                Assert.Equal(Encoding.BigEndianUnicode, Common.CheckEncoding(file));
                // With no byte-order mark, the result is Encoding.Default.
                File.WriteAllBytes(file, new byte[] { 0x41 });
                Assert.Equal(Encoding.Default, Common.CheckEncoding(file));
            }
            finally
            {
                File.Delete(file);
            }
            // After the file is deleted, the call still returns Default for the missing path
            // rather than throwing.
            Assert.Equal(Encoding.Default, Common.CheckEncoding(file));
        }

        [Fact]
        public void ClassIsLoadedByNameAndCalledByName()
        {
            // The assembly that defines Resource also holds LangInfo.
            string dll = typeof(Resource).Assembly.Location;
            // The class name, in upper case and padded with spaces, still resolves. The array
            // holds the constructor arguments.
            object lang = Common2.LoadClass(dll, " LANGINFO ", new object[] { "en-US", "English" });
            Assert.IsType<LangInfo>(lang);
            // Calling LangDisplayName by name returns the display name passed as the second
            // constructor argument.
            Assert.Equal("English", Common2.ndCallByName(lang, "LangDisplayName", Common2.enmCallType.Method));
            // An unknown class name and a missing assembly file both give null.
            Assert.Null(Common2.LoadClass(dll, "NoSuchClass", null));
            Assert.Null(Common2.LoadClass(dll + ".missing", "LangInfo", null));
            // A constructor that does not fit the arguments gives null as well.
            Assert.Null(Common2.LoadClass(dll, "LangInfo", null));
        }
    }
}
