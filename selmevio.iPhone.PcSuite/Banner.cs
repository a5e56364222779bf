/*
 * Shows two WebBrowser panes, an info pane and a news pane, each loading a cached page from the
 * app folder's html subfolder while DownloadHtml fetches a fresh copy from a URL. Each Refresh
 * method stores its URL and the browser it is given, sets up that browser, shows any cached page
 * at once and starts a download. When the download reports success, the finish handler reloads the
 * page from disk. A one-minute timer started in the constructor re-runs RefreshNews on every fifth
 * tick, using the stored browser and URL.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Web;
using System.Net.NetworkInformation;

namespace selmevio.iPhone.PcSuite
{
    public class Banner
    {

        public Banner()
        {
            timer = new Timer();
            // 1 * 60 * 1000 = 60,000 ms, so timePast counts whole minutes.
            timer.Interval = 1 * 60 * 1000;         //计时间隔为1分钟
            timer.Tick += new EventHandler(timer_Tick);
            timer.Start();
        }

        Timer timer;
        int timePast;
        void timer_Tick(object sender, EventArgs e)
        {
            timePast += 1;
            // Ticks 1 to 4 only count. Tick 5 resets the counter and refreshes, so news reloads
            // every five minutes, once a news browser has been stored.
            if (timePast >= 5)
            {
                timePast = 0;
                if (browserNews != null)
                {
                    // A null browser makes RefreshNews reuse the stored browserNews and the stored
                    // NewsUrl.
                    RefreshNews(null, NewsUrl);
                }
            }
        }

        WebBrowser browserInfo;
        WebBrowser browserNews;

        /// <summary>
        /// Both Refresh methods set this to the same folder, and both finish handlers build their
        /// file path from it.
        /// </summary>
        string localPath = string.Empty;

        string InfoUrl = string.Empty;
        string NewsUrl = string.Empty;

        public void RefreshInfo(WebBrowser browser,string url)
        {
            InfoUrl = url;

            // A null argument keeps the earlier browser. If none was ever stored, the method only
            // records the URL and returns.
            if (browser != null)
            {
                browserInfo = browser;
            }

            if (browserInfo == null)
            {
                return;
            }

            browserInfo.ScriptErrorsSuppressed = true;
            browserInfo.ScrollBarsEnabled = false;
            browserInfo.AllowNavigation = true;
            browserInfo.AllowWebBrowserDrop = false;
            browserInfo.IsWebBrowserContextMenuEnabled = false;

            localPath = selmevio.brireRo.PublicModule.gstrAppFolder + "html\\";
            // The cached copy gives the pane content before the download ends. Without it, Url
            // stays unset until the finish handler runs.
            if (System.IO.File.Exists(localPath + "hot.htm"))
            {
                browserInfo.Url = new Uri(localPath + "hot.htm");
            }
            DownloadHtml load = new DownloadHtml(url, localPath, "hot.htm", "hot.files");
            load.DownloadFinish += new DownloadHtml.DownloadHtmlFinshedHandle(loadInfo_DownloadFinish);
            load.BeginLoad();

            // Only the info pane gets these handlers. The news pane navigates with no network
            // check.
            browserInfo.Navigating += new WebBrowserNavigatingEventHandler(browser_Navigating);
            browserInfo.NewWindow += new System.ComponentModel.CancelEventHandler(browser_NewWindow);
        }

        public void RefreshNews(WebBrowser browser,string url)
        {
            NewsUrl = url;
            if (browser != null)
            {
                browserNews = browser;
            }

            if (browserNews == null)
            {
                return;
            }

            browserNews.ScriptErrorsSuppressed = true;
            browserNews.ScrollBarsEnabled = false;
            browserNews.AllowNavigation = true;
            browserNews.AllowWebBrowserDrop = false;
            browserNews.IsWebBrowserContextMenuEnabled = false;

            localPath = selmevio.brireRo.PublicModule.gstrAppFolder + "html\\";
            if (File.Exists(localPath + "news.htm"))
            {
                browserNews.Url = new Uri(localPath + "news.htm");
            }
            DownloadHtml load = new DownloadHtml(url, localPath, "news.htm", "news.files");
            load.DownloadFinish += new DownloadHtml.DownloadHtmlFinshedHandle(loadNews_DownloadFinish);
            load.BeginLoad();
        }
        /// <summary>
        /// Raised by DownloadHtml. On false the cached page, if any, stays shown.
        /// </summary>
        private void loadInfo_DownloadFinish(bool isFinishLoad)
        {
            if (isFinishLoad)
            {
                browserInfo.Refresh();
                browserInfo.Url = new Uri(localPath + "hot.htm");
            }
        }

        private void loadNews_DownloadFinish(bool isFinishLoad)
        {
            if (isFinishLoad)
            {
                browserNews.Refresh();
                browserNews.Url = new Uri(localPath + "news.htm");
            }
        }

        private void browser_Navigating(object sender, WebBrowserNavigatingEventArgs e)
        {
            // Any navigation is cancelled while no network interface is available.
            if (!NetworkInterface.GetIsNetworkAvailable())
            {
                e.Cancel = true;
                return;
            }

            string url = e.Url.OriginalString;
            string f_name = selmevio.brireRo.AppCommon.GetRequestValue(url, "f_name");
        }

        private void browser_NewWindow(object sender, System.ComponentModel.CancelEventArgs e)
        {
        }

        /// <summary>
        /// 获取url传递过来的参数值
        /// </summary>
        /// <param name="url"></param>
        /// <param name="param"></param>
        /// <returns></returns>
        private string GetRequestValue(string url, string param)
        {
            string value = string.Empty;
            if (!string.IsNullOrEmpty(param))
            {
                param = param.EndsWith("=") ? param : param + "=";
                // A "?" at index 0 fails this check, so the method returns an empty string.
                if (url.IndexOf("?") > 0)
                {
                    // Lowercasing the query makes matching case-insensitive only for a lowercase
                    // param, and the returned value is lowercase. For example, "a.htm?ID=5&x=1"
                    // with "id" gives "5".
                    url = url.Substring(url.IndexOf("?") + 1).ToLower();
                    // This is a plain substring search, so "id=" also matches inside "pid=7".
                    if (url.IndexOf(param) >= 0)
                    {
                        url = url.Substring(url.IndexOf(param) + param.Length);
                        if (url.IndexOf("&") >= 0)
                        {
                            value = url.Substring(0, url.IndexOf("&"));
                        }
                        else
                        {
                            value = url;
                        }
                    }
                }
            }
            // Decodes escapes, so "a%20b" becomes "a b". If nothing matched, the result is an
            // empty string.
            return HttpUtility.UrlDecode(value);
        }
    }
}
