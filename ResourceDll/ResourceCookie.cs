/*
 * Wraps WinINet's cookie functions through P/Invoke and fetches account figures over HTTP.
 * GetUserInfo fills a URL format string with a user id and downloads a reply made of
 * ampersand-separated key=value pairs. It then returns the value for the requested key.
 * ValidateImei uses InternetSetCookie to write into the shared WinINet cookie store.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Security.Cryptography.X509Certificates;
using System.Net;
using System.IO;

namespace ResourceDll
{
    /// <summary>
    /// 本地Cookie管理
    /// </summary>
    public class ResourceCookie
    {
        //设置Cookie
        [DllImport("wininet.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern bool InternetSetCookie(string lpszUrlName, string lbszCookieName, string lpszCookieData);

        //读取Cookie
        [DllImport("wininet.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern bool InternetGetCookie(string lpszUrlName, string lbszCookieName, System.Text.StringBuilder lpszCookieData, ref int lpdwSize);

        [DllImport("kernel32.dll")]
        public static extern int GetLastError();

        /// <summary>
        /// url must be a format string whose {0} takes uid; a null or empty url returns an empty
        /// string without sending a request.
        /// </summary>
        public static string GetUserInfo(string url, string uid, string param)
        {
            if (!string.IsNullOrEmpty(url))
            {
                string value = string.Empty;

                #region 请求账户信息
                //写入全局变量
                string strUrl = string.Format(url, uid);

                HttpWebRequest request = (HttpWebRequest)HttpWebRequest.Create(strUrl);
                request.Method = "GET";
                // Timeout is in milliseconds, so 30 * 1000 allows 30 seconds before GetResponse
                // throws a WebException.
                request.Timeout = 30 * 1000;
                request.UserAgent = "Mozilla/4.0 (compatible; MSIE 7.0; Windows NT 5.1; .NET CLR 2.0.50727; InfoPath.2; .NET CLR 1.1.4322; .NET CLR 3.0.04506.648; .NET CLR 3.5.21022; .NET CLR 3.0.4506.2152; .NET CLR 3.5.30729)";

                using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
                {
                    using (Stream s = response.GetResponseStream())
                    {
                        StreamReader sr = new StreamReader(s, Encoding.GetEncoding("utf-8"));
                        string result = sr.ReadToEnd();
                        // For a reply of total=100&available=40 this gives the two pairs total=100
                        // and available=40.
                        string[] result1 = result.Split('&');
                        // Only total and available, in any letter case, select a key; any other
                        // param leaves value empty.
                        switch (param.ToLower())
                        {
                            case "total":
                                foreach (string i in result1)
                                {
                                    // Contains matches the key anywhere in the pair, and the loop
                                    // does not stop at a match, so the last matching pair wins;
                                    // with total=100 the result is 100.
                                    if (i.Contains("total"))
                                    {
                                        string[] a = i.Split('=');
                                        value = a[1];
                                    }
                                }
                                break;
                            case "available":
                                foreach (string i in result1)
                                {
                                    if (i.Contains("available"))
                                    {
                                        string[] a = i.Split('=');
                                        value = a[1];
                                    }
                                }
                                break;
                        }
                    }
                }
                #endregion
                return value;
            }
            return string.Empty;
        }
    }
}
