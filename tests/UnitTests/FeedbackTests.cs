using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using Feedback;
using Xunit;

namespace UnitTests
{
    public class FeedbackTests
    {
        [Fact]
        public void CrashReportShowsTheErrorTheHandlerWroteAndTheProgramVersion()
        {
            string path = Path.GetTempPath() + "\\Exception.dat";
            string program = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iPhone PC Suite.exe");
            // MainForm's crash handler ends its process, so it runs in Mono's C# shell over the built
            // program. It writes the report that Feedback.exe 2 shows in this form (it starts that only
            // from the program's folder, which the shell's is not).
            string crash = "typeof(selmevio.iPhone.PcSuite.MainForm).GetMethod(\"UchandleException\", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)"
                + ".Invoke(System.Runtime.Serialization.FormatterServices.GetUninitializedObject(typeof(selmevio.iPhone.PcSuite.MainForm)), new object[] { null, new UnhandledExceptionEventArgs(new InvalidOperationException(\"phone went away\"), true) });";
            try
            {
                Process.Start(new ProcessStartInfo("csharp", "'-r:" + program + "' -e '" + crash + "'") { UseShellExecute = false }).WaitForExit();
                using (FeedbackForm form = new FeedbackForm())
                {
                    form.Show();
                    Assert.Contains("phone went away", form.Controls.Find("txtError", true)[0].Text);
                    ListView versions = (ListView)form.Controls.Find("lvwVersion", true)[0];
                    Assert.Equal(5, versions.Items.Count);
                    Assert.Equal(FileVersionInfo.GetVersionInfo(program).FileVersion, versions.Items[3].SubItems[1].Text);
                }
            }
            finally
            {
                File.Delete(path);
            }
        }
    }
}
