using System.Diagnostics;
using System.IO;
using Feedback;
using PriviZo.SDK.Utility;
using Xunit;

namespace UnitTests
{
    public class FeedbackTests
    {
        [Fact]
        public void SuiteVersionIsTheFileVersionOfTheInstalledProgram()
        {
            string program = Folder.AppFolder + "iPhone Pc Suite.exe";
            string source = typeof(FactAttribute).Assembly.Location;
            File.Copy(source, program, true);
            try
            {
                Assert.Equal(FileVersionInfo.GetVersionInfo(source).FileVersion, FilePrivoder.GetNdIpUpdateVersion());
                Assert.NotEmpty(FilePrivoder.GetNdIpUpdateVersion());
            }
            finally
            {
                File.Delete(program);
            }
            Assert.Equal(string.Empty, FilePrivoder.GetNdIpUpdateVersion());
        }
    }
}
