/*
 * These tests check three helpers on the PC side: caller location by dialed number, the contact
 * cache's lookup by any of a contact's numbers, and version comparison.
 */
using System.IO;
using WindowsComputer;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    public class WindowsComputerTests
    {
        [Theory]
        [InlineData("13800101234", "010", "北京", "100000")]          // 手机号：前 7 位号段
        [InlineData("(010) 6552-9988", "010", "北京", "100000")]      // 三位区号
        [InlineData("12593 139-1234-5678", "021", "上海", "200000")]  // IP 拨号前缀
        [InlineData("+8618627551234", "0755", "广东深圳", "518000")]  // 国家代码
        public void LocationIsLookedUpByNumber(string number, string code, string city, string post)
        {
            // Numbers with punctuation, dialing prefixes or a country code must still resolve to
            // the expected area code, city and postal code.
            PhoneInLocation info = CallerLocation.Instance.GetLocationInfo(number);
            Assert.Equal(code, info.Code);
            Assert.Equal(city, info.City);
            Assert.Equal(post, info.Post);
        }

        [Fact]
        public void ContactIsFoundByAnyOfItsNumbers()
        {
            // A fresh sample phone supplies the contacts.
            string phone = SyncTests.NewPhone();
            // Another phone without a reconnect: clear what an earlier test's phone left, as a reconnect does.
            ContactCache.Instance.Clear();
            try
            {
                // The lookup ignores the country code, spaces and dashes, and matches a contact
                // through any of its numbers.
                Assert.Equal("Wang, Li", ContactCache.Instance.GetItemByAddress("+86 139-1234-5678").FileAs);
                Assert.Equal("Zhang, Wei", ContactCache.Instance.GetItemByAddress("13700001111").FileAs);
                Assert.Equal("Zhang, Wei", ContactCache.Instance.GetItemByAddress("02155501234").FileAs);
                // A number stored on no contact gives null.
                Assert.Null(ContactCache.Instance.GetItemByAddress("10086"));
                Assert.Equal(4, ContactCache.Instance.Contacts.Count);
                Assert.Equal(new[] { "Business", "Family", "Friends" }, ContactCache.Instance.Categories);
            }
            finally
            {
                // The phone copy is deleted even when an assert fails.
                Directory.Delete(phone, true);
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
            // The cases expect numeric fields: "2.0.10" is not older than "2.0.9" because 10 > 9.
            // A missing trailing field counts as equal, comma-and-space separators are accepted,
            // and an empty version is older.
            Assert.Equal(notOlder, FileComputer.CompareVersion(version, target));
        }
    }
}
