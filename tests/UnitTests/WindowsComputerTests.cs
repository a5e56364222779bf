using System;
using System.IO;
using PriviZo.SDK.Utility;
using selmevio.ndWin32;
using WindowsComputer;
using WindowsMobile;
using Xunit;

namespace UnitTests
{
    public class WindowsComputerTests
    {
        [Theory]
        [InlineData("13800101234", "010", "北京", "100000")]          // 手机号：前 7 位号段
        [InlineData("(010) 6552-9988", "010", "北京", "100000")]      // 三位区号
        [InlineData("0571-87654321", "0571", "浙江杭州", "310000")]   // 四位区号
        [InlineData("12593 139-1234-5678", "021", "上海", "200000")]  // IP 拨号前缀
        [InlineData("+8618627551234", "0755", "广东深圳", "518000")]  // 国家代码
        [InlineData("13999999999", "", "", "")]                       // 库中没有的号段
        public void LocationIsLookedUpByNumber(string number, string code, string city, string post)
        {
            PhoneInLocation info = CallerLocation.Instance.GetLocationInfo(number);
            Assert.Equal(code, info.Code);
            Assert.Equal(city, info.City);
            Assert.Equal(post, info.Post);
        }

        [Fact]
        public void ConfigIsSavedAndReadBack()
        {
            string file = Folder.AppFolder + "Settings.ini";
            string saved = File.Exists(file) ? File.ReadAllText(file) : null;
            try
            {
                if (saved != null)
                {
                    File.Delete(file);
                }
                Assert.True(Config.DisplayCall);
                Assert.False(Config.ActiveRun);
                Config.DisplayCall = false;
                Config.ActiveRun = true;
                Config.Language = "en-US";
                Assert.False(Config.DisplayCall);
                Assert.True(Config.ActiveRun);
                // Autostart is the Run value that the updater writes too.
                string run = @"HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Run";
                Assert.Equal(Folder.AppFolder + "iPhone PC Suite.exe /start", Microsoft.Win32.Registry.GetValue(run, "iPhone PC Suite", null));
                Config.ActiveRun = false;
                Assert.Null(Microsoft.Win32.Registry.GetValue(run, "iPhone PC Suite", null));
                Assert.True(Config.DisplayNewSMS);
                Assert.Equal("en-US", Config.Language);
                // The language menu's choice is where Resource looks for it at the next start.
                Assert.Equal("en-US", IniClass.GetIniSectionKey("Config", "Language", file));
            }
            finally
            {
                File.Delete(file);
                if (saved != null)
                {
                    File.WriteAllText(file, saved);
                }
            }
        }

        [Fact]
        public void ContactIsFoundByAnyOfItsNumbers()
        {
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!Directory.Exists(Path.Combine(dir, "stubs")))
            {
                dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar));
            }
            string phone = Path.Combine(Path.GetTempPath(), "wmphone-" + Guid.NewGuid().ToString("N"));
            Copy(Path.Combine(dir, "stubs", "WindowsMobilePhone", "sample"), phone);
            Environment.SetEnvironmentVariable("PCSUITE_PHONE", phone);
            try
            {
                Stubs.Phone.Phone.Plug(true);
                Assert.True(Device.Instance.Agent.Check());
                Assert.Equal("Wang, Li", ContactCache.Instance.GetItemByAddress("+86 139-1234-5678").FileAs);
                Assert.Equal("Zhang, Wei", ContactCache.Instance.GetItemByAddress("13700001111").FileAs);
                Assert.Equal("Zhang, Wei", ContactCache.Instance.GetItemByAddress("02155501234").FileAs);
                Assert.Null(ContactCache.Instance.GetItemByAddress("10086"));
                Assert.Equal(4, ContactCache.Instance.Contacts.Count);
                Assert.Equal(new[] { "Business", "Family", "Friends" }, ContactCache.Instance.Categories);
            }
            finally
            {
                Directory.Delete(phone, true);
            }
        }

        private static void Copy(string from, string to)
        {
            Directory.CreateDirectory(to);
            foreach (string file in Directory.GetFiles(from))
            {
                File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
            }
            foreach (string dir in Directory.GetDirectories(from))
            {
                Copy(dir, Path.Combine(to, Path.GetFileName(dir)));
            }
        }

        [Theory]
        [InlineData("2.0.10", "2.0.9", true)]
        [InlineData("2.0.9", "2.0.10", false)]
        [InlineData("1.2", "1.2.0", true)]
        [InlineData("1, 0, 0, 2", "1.0.0.1", true)]
        [InlineData("", "1.0", false)]
        public void VersionIsComparedFieldByField(string version, string target, bool notOlder)
        {
            Assert.Equal(notOlder, FileComputer.CompareVersion(version, target));
        }
    }
}
