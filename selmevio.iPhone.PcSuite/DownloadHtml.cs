/*
 * Fetches one HTML page on a background thread and downloads the .js, .css, .jpg, .png and .gif
 * files it links into a subfolder. It then points those links at the local copies and saves the
 * page under a local directory. BeginLoad starts a thread running DownloadPage, which requests the
 * page, decodes it, hands the text to loadJsCssImages and writes the result. The outcome goes out
 * through DownloadFinish: true after the page file is written, and false when the network is down,
 * the body is empty or an exception is caught. Subscribers are called on the worker thread.
 */
using PriviZo.SDK.Utility;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.NetworkInformation;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
namespace selmevio.iPhone.PcSuite
{
    public class DownloadHtml
    {
        #region 属性
        /// <summary>
        /// This prefix is joined to htmlFile and folderName by plain concatenation, so it needs a
        /// trailing separator for the files to land inside it.
        /// </summary>
        string localPath = string.Empty;
        string url = string.Empty;
        string htmlFile = string.Empty;
        string folderName = string.Empty;
        #endregion
        #region 事件
        public delegate void DownloadHtmlFinshedHandle(bool isFinishLoad);
        /// <summary>
        /// This is the backing delegate for DownloadFinish; it is null with no subscribers, hence
        /// the null check before each call.
        /// </summary>
        event DownloadHtmlFinshedHandle f;
        public event DownloadHtmlFinshedHandle DownloadFinish
        {
            add
            {
                f += value;
            }
            remove
            {
                f -= value;
            }
        }
        #endregion
        #region 构造函数
        public DownloadHtml(string url, string localPath, string htmlFile, string folderName)
        {
            this.url = url;
            this.htmlFile = htmlFile;
            this.folderName = folderName;
            this.localPath = localPath;
        }
        #endregion
        #region 启动下载线程
        /// <summary>
        /// 启动下载线程
        /// </summary>
        public void BeginLoad()
        {
            // A background thread does not keep the process alive if the application exits
            // mid-download.
            Thread t = new Thread(new ThreadStart(this.DownloadPage));
            t.IsBackground = true;
            t.Start();
        }
        #endregion
        #region 下载处理
        /// <summary>
        /// 下载处理
        /// </summary>
        private void DownloadPage()
        {
            //判断网络
            if (!NetworkInterface.GetIsNetworkAvailable())
            {
                if (f != null)
                    f(false);
                return;
            }
            // It is declared outside the try so the finally block can close it on every path.
            HttpWebResponse response = null;
            try
            {
                string content = string.Empty;
                HttpWebRequest request = (HttpWebRequest)System.Net.WebRequest.Create(url);
                //请求超时为3秒
                request.Timeout = 3000;
                request.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0;"
                + " Windows NT 5.1; SV1; .NET CLR 2.0.40607; .NET CLR 1.1.4322)";
                response = (HttpWebResponse)request.GetResponse();
                System.Text.Encoding encoding;
                // An unknown charset name makes GetEncoding throw, which the catch reports as
                // false.
                if (response.CharacterSet != string.Empty)
                {
                    encoding = System.Text.Encoding.GetEncoding(response.CharacterSet.ToLower());
                }
                else
                {
                    encoding = System.Text.Encoding.Default;
                }
                // The encoding is kept only if it compares equal to Encoding.UTF8; otherwise
                // Encoding.Default is used, both for reading and for writing the saved file.
                if (encoding != System.Text.Encoding.UTF8)
                {
                    encoding = System.Text.Encoding.Default;
                }

                using (Stream stream = response.GetResponseStream())
                {
                    StreamReader sr = new StreamReader(stream, encoding);
                    content = sr.ReadToEnd();
                    sr.Close();
                }
                // An empty body counts as failure, and nothing is written.
                if (content != string.Empty)
                {
                    // Resources are fetched before the page is written, so the saved file already
                    // refers to the local copies.
                    content = loadJsCssImages(content);
                    if (!Directory.Exists(localPath))
                    {
                        Directory.CreateDirectory(localPath);
                    }
                    // false means an existing file is overwritten rather than appended to.
                    using (StreamWriter sw = new StreamWriter(localPath + htmlFile, false, encoding))
                    {
                        sw.Write(content);
                        sw.Flush();
                        // If a handler throws here, the catch below raises the event again with
                        // false.
                        if (f != null)
                        {
                            f(true);
                        }
                    }
                }
                else
                {
                    if (f != null)
                    {
                        f(false);
                    }
                }
                return;
            }
            catch
            {
                // Any failure, such as the 3000 ms request timeout, a bad charset or an I/O error,
                // reports false, and the exception itself is discarded.
                if (f != null)
                {
                    f(false);
                }
                return;
            }
            finally
            {
                if (response != null)
                {
                    response.Close();
                }
            }
        }
        private string loadJsCssImages(string content)
        {
            // Creates localPath + folderName + "\" if it is missing; resources are saved there,
            // and the page refers to them as folderName/filename.
            DirectoryInfo dirInfo = new DirectoryInfo(localPath + folderName + "\\");
            if (!dirInfo.Exists)
            {
                dirInfo.Create();
            }
            // This is the absolute form of the resource folder, a prefix every target path has to
            // keep.
            string baseFolder = Path.GetFullPath(localPath + folderName + "\\");
            // Matches text running through :// up to the next whitespace or ')', so a quoted URL
            // can bring its opening quote along.
            Regex r = new Regex(@"[a-zA-z|""]+://[^\s)]*", RegexOptions.IgnoreCase | RegexOptions.Multiline);
            MatchCollection mc = r.Matches(content);
            string htmlUrl;
            string lastUrl;
            string filename;
            // Maps each local file name, ignoring case, to the URL saved under it; used to skip
            // repeated URLs and to rename clashing names.
            Dictionary<string, string> usedNames = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (Match s1 in mc)
            {
                htmlUrl = s1.ToString();
                lastUrl = htmlUrl.Trim(new char[] { ' ', '\"' });
                // A URL with anything after the extension, such as a query string like a.js?v=1,
                // does not match and is left alone.
                if (lastUrl.ToLower().Trim().EndsWith(".js")
                        || lastUrl.ToLower().Trim().EndsWith(".css")
                        || lastUrl.ToLower().Trim().EndsWith(".jpg")
                        || lastUrl.ToLower().Trim().EndsWith(".png")
                        || lastUrl.ToLower().Trim().EndsWith(".gif"))
                {
                    // An exception for one resource is swallowed and the loop moves on, leaving
                    // that URL unchanged in the text.
                    try
                    {
                        // The file name is taken from the text after the last '/'.
                        filename = Path.GetFileName(lastUrl.Substring(lastUrl.LastIndexOf('/') + 1));
                        // A URL already handled is skipped, whether or not its download worked,
                        // since usedNames records it before the attempt.
                        if (string.IsNullOrEmpty(filename) || usedNames.ContainsValue(lastUrl))
                        {
                            continue;
                        }
                        string baseName = Path.GetFileNameWithoutExtension(filename);
                        string extension = Path.GetExtension(filename);
                        // Clashing names get a numeric suffix: if a.png already belongs to another
                        // URL, this one becomes a_1.png, then a_2.png, and so on.
                        for (int n = 1; usedNames.ContainsKey(filename); n++)
                        {
                            filename = baseName + "_" + n + extension;
                        }
                        usedNames[filename] = lastUrl;
                        string targetPath = Path.GetFullPath(Path.Combine(baseFolder, filename));
                        // Skips a name that would resolve outside the resource folder or to the
                        // folder itself.
                        if (!targetPath.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase)
                            || targetPath.Length == baseFolder.Length)
                        {
                            continue;
                        }
                        DownloadHelper dlh = new DownloadHelper();
                        valtaTia.Http http = new valtaTia.Http();
                        // No progress bar is passed, and the link is rewritten only when this
                        // returns true.
                        if (http.DownLoadFile(lastUrl, localPath + folderName + "\\" + filename, (System.Windows.Forms.ProgressBar)null, false))
                        {
                            content = content.Replace(lastUrl, folderName + "/" + filename);
                        }
                    }
                    catch
                    {
                    }
                }
            }
            return content;
        }
        #endregion
    }
}
