/*
 * Checks the resource singleton, whose images and strings are found by name and give null for
 * unknown names, and GetUserInfo, which reads one key from a score page served by a local
 * HttpListener that answers three requests with the same key=value body.
 */
using System.Net;
using System.Text;
using System.Threading;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    public class ResourceDllTests
    {
        [Fact]
        public void ImageIsFoundByNameAndAnUnknownNameGivesNull()
        {
            ResourceDll.ResourceDll resources = ResourceDll.ResourceDll.GetInstance();
            // GetInstance always hands back the same object.
            Assert.Same(resources, ResourceDll.ResourceDll.GetInstance());
            Assert.NotNull(resources.GetImage("close"));
            Assert.NotNull(resources.GetImage("BottomPanel_Background"));
            Assert.Null(resources.GetImage("NoSuchImage"));
            Assert.Null(resources.GetString("NoSuchString"));
        }

        [Fact]
        public void UserInfoIsReadFromTheScorePage()
        {
            int port = FreePort();
            using (HttpListener listener = new HttpListener())
            {
                listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
                listener.Start();
                string asked = null;
                Thread server = new Thread(() =>
                {
                    // Exactly three requests are served; the call with a null address makes none,
                    // and Join waits for all three.
                    for (int i = 0; i < 3; i++)
                    {
                        HttpListenerContext context = listener.GetContext();
                        asked = context.Request.Url.Query;
                        byte[] body = Encoding.UTF8.GetBytes("uid=7&total=10&available=4");
                        context.Response.OutputStream.Write(body, 0, body.Length);
                        context.Response.Close();
                    }
                });
                server.Start();
                // The uid fills {0}, so the query seen is "?uid=7".
                string url = "http://127.0.0.1:" + port + "/ScoreGetting.aspx?uid={0}";
                Assert.Equal("10", ResourceDll.ResourceCookie.GetUserInfo(url, "7", "total"));
                Assert.Equal("?uid=7", asked);
                // The key matches "available" whatever its case.
                Assert.Equal("4", ResourceDll.ResourceCookie.GetUserInfo(url, "7", "Available"));
                // The uid key gives an empty string although the body holds it.
                Assert.Equal(string.Empty, ResourceDll.ResourceCookie.GetUserInfo(url, "7", "uid"));
                Assert.Equal(string.Empty, ResourceDll.ResourceCookie.GetUserInfo(null, "7", "total"));
                server.Join();
            }
        }
    }
}
