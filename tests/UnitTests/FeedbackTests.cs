using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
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

        [Fact]
        public void CrashReportShowsTheErrorTheHandlerWrote()
        {
            string path = Path.GetTempPath() + "\\Exception.dat";
            try
            {
                throw new InvalidOperationException("phone went away");
            }
            catch (Exception ex)
            {
                // As MainForm's UchandleException writes it.
                WindowsMobile.Common.Serialize<object>(path, ex);
            }
            using (FeedbackForm form = new FeedbackForm())
            {
                form.Show();
                Assert.Contains("phone went away", form.Controls.Find("txtError", true)[0].Text);
                Assert.Equal(5, ((ListView)form.Controls.Find("lvwVersion", true)[0]).Items.Count);
            }
            File.Delete(path);
        }
    }
}
