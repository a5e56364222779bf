/*
 * Uploads files over FTP with FtpWebRequest. Connect stores the server address and credentials in
 * fields and checks them by asking for the working directory. UploadAsync runs only if that check
 * succeeded; it creates each parent folder and then streams the file. Every request is built by
 * Request with the same settings and opens its own connection, since keep-alive is off.
 */
using System;
using System.IO;
using System.Net;

namespace PriviZo.SDK.NetServices
{
    /// <summary>
    /// 上传结果；OK 与 Success 是同一个值（调用处两种写法都有）
    /// </summary>
    public enum UploadCode
    {
        Success = 0,
        OK = Success,
        Failed = 1
    }

    /// <summary>
    /// 相册照片的 FTP 上传（被动模式、二进制）
    /// </summary>
    public class FtpHelper
    {
        private string server;
        private NetworkCredential credential;
        private bool connected;

        /// <summary>
        /// 准备 FTP 组件；FtpWebRequest 不需要准备，总是返回 true
        /// </summary>
        public bool InitFtpComponent()
        {
            return true;
        }

        /// <summary>
        /// 最近一次 Connect 是否登录成功
        /// </summary>
        public bool IsConnected
        {
            get { return connected; }
        }

        /// <summary>
        /// 登录 FTP 服务器（主机[:端口]，或 ftp:// 地址），登录成功时返回 true
        /// </summary>
        public bool Connect(string server, string user, string password)
        {
            this.server = (server ?? string.Empty).Contains("://") ? server.TrimEnd('/') : "ftp://" + server;
            this.credential = new NetworkCredential(user, password);
            try
            {
                // The response body is ignored; only whether the request throws decides the login
                // result.
                using (Request(string.Empty, WebRequestMethods.Ftp.PrintWorkingDirectory).GetResponse())
                {
                }
                connected = true;
            }
            catch (Exception)
            {
                connected = false;
            }
            return connected;
        }

        /// <summary>
        /// 把本地文件上传到 remoteFile（相对登录目录，用 / 分隔），先逐级建立目录；上传完成后才返回
        /// </summary>
        public UploadCode UploadAsync(string localFile, string remoteFile)
        {
            if (!connected)
            {
                return UploadCode.Failed;
            }
            try
            {
                // For a/b/c.jpg the loop tries to create a, then a/b, and the last part is the
                // file name. A null remoteFile throws and ends in Failed.
                string[] parts = remoteFile.Trim('/').Split('/');
                string folder = string.Empty;
                for (int i = 0; i < parts.Length - 1; i++)
                {
                    folder += (i == 0 ? string.Empty : "/") + parts[i];
                    try
                    {
                        using (Request(folder, WebRequestMethods.Ftp.MakeDirectory).GetResponse())
                        {
                        }
                    }
                    catch (WebException)
                    {
                        // 目录已经存在
                    }
                }
                FtpWebRequest request = Request(remoteFile.Trim('/'), WebRequestMethods.Ftp.UploadFile);
                using (FileStream input = File.OpenRead(localFile))
                {
                    // ContentLength must be set before GetRequestStream starts sending the
                    // request.
                    request.ContentLength = input.Length;
                    using (Stream output = request.GetRequestStream())
                    {
                        input.CopyTo(output);
                    }
                }
                using (FtpWebResponse response = (FtpWebResponse)request.GetResponse())
                {
                    // 226 (closing data) and 250 (file action OK) both count as a completed
                    // upload.
                    return response.StatusCode == FtpStatusCode.ClosingData || response.StatusCode == FtpStatusCode.FileActionOK ? UploadCode.OK : UploadCode.Failed;
                }
            }
            catch (Exception)
            {
                return UploadCode.Failed;
            }
        }

        private FtpWebRequest Request(string path, string method)
        {
            FtpWebRequest request = (FtpWebRequest)WebRequest.Create(server + "/" + path);
            request.Method = method;
            request.Credentials = credential;
            request.UsePassive = true;
            request.UseBinary = true;
            request.KeepAlive = false;
            // A null proxy makes each request connect directly to the server instead of through
            // the system proxy.
            request.Proxy = null;
            return request;
        }
    }
}
