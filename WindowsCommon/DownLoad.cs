/*
 * Downloads one URL over HTTP to a local file, blocking until done, and reports through events.
 * DownLoadFile opens the response, creates the target folder if needed and copies the body in 64
 * KB chunks. It raises DownLoadProgress after each chunk with the total size and the bytes
 * received so far. The download succeeds when the byte count matches Content-Length or the length
 * was unknown. Otherwise, including after any exception, the file is deleted. DownLoadFinish is
 * raised once per call, on the calling thread, whatever the outcome, just before the result is
 * returned.
 */
using System;
using System.IO;
using System.Net;

namespace WindowsCommon
{
    /// <summary>
    /// 下载进度：文件总大小和已下载的字节数
    /// </summary>
    public class DownLoadProgressEventArgs : EventArgs
    {
        public DownLoadProgressEventArgs(long totalSize, long useSize)
        {
            TotalSize = totalSize;
            UseSize = useSize;
        }

        public long TotalSize { get; private set; }

        public long UseSize { get; private set; }
    }

    /// <summary>
    /// 下载结束（成功或失败）
    /// </summary>
    public class DownLoadFinishEventArges : EventArgs
    {
    }

    /// <summary>
    /// HTTP 下载：把 Address 下载到 FileName，下载中引发 DownLoadProgress，结束时引发 DownLoadFinish
    /// </summary>
    public class DownLoad
    {
        public event EventHandler<DownLoadProgressEventArgs> DownLoadProgress;
        public event EventHandler<DownLoadFinishEventArges> DownLoadFinish;

        /// <summary>
        /// 调用者附带的对象
        /// </summary>
        public object Tag { get; set; }

        /// <summary>
        /// 下载地址
        /// </summary>
        public string Address { get; set; }

        /// <summary>
        /// 保存的文件
        /// </summary>
        public string FileName { get; set; }

        /// <summary>
        /// 把 address 下载到 fileName
        /// </summary>
        public bool DownLoadFile(string address, string fileName)
        {
            Address = address;
            FileName = fileName;
            return DownLoadFile();
        }

        /// <summary>
        /// 下载（阻塞到结束）；失败时删除没有下载完的文件并返回 false
        /// </summary>
        public bool DownLoadFile()
        {
            bool result = false;
            try
            {
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(Address);
                using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
                using (Stream input = response.GetResponseStream())
                {
                    // GetFullPath comes first so that a bare file name resolves against the
                    // current directory. Without it, GetDirectoryName would return an empty string
                    // and CreateDirectory would throw.
                    string folder = Path.GetDirectoryName(Path.GetFullPath(FileName));
                    if (!Directory.Exists(folder))
                    {
                        Directory.CreateDirectory(folder);
                    }

                    // ContentLength is -1 when the server sends no length, which is why the check
                    // below accepts total < 0.
                    long total = response.ContentLength;
                    long received = 0;
                    using (FileStream output = new FileStream(FileName, FileMode.Create, FileAccess.Write))
                    {
                        byte[] buffer = new byte[64 * 1024];
                        int count;
                        while ((count = input.Read(buffer, 0, buffer.Length)) > 0)
                        {
                            output.Write(buffer, 0, count);
                            received += count;
                            // Math.Max keeps the reported total at least as large as the bytes
                            // received. With an unknown length (-1), a 10000-byte body ends by
                            // reporting 10000 of 10000 rather than a negative total.
                            OnProgress(Math.Max(total, received), received);
                        }
                    }
                    // 长度不符说明连接中途断开
                    result = total < 0 || received == total;
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }

            // Also reached after an exception, so a partial or empty file left by FileMode.Create
            // is removed. Errors from the delete itself are swallowed.
            if (!result)
            {
                try
                {
                    File.Delete(FileName);
                }
                catch (Exception)
                {
                }
            }

            // Copying the delegate to a local means a handler removed between the null check and
            // the call cannot cause a null invocation.
            EventHandler<DownLoadFinishEventArges> finish = DownLoadFinish;
            if (finish != null)
            {
                finish(this, new DownLoadFinishEventArges());
            }
            return result;
        }

        private void OnProgress(long totalSize, long useSize)
        {
            EventHandler<DownLoadProgressEventArgs> progress = DownLoadProgress;
            if (progress != null)
            {
                progress(this, new DownLoadProgressEventArgs(totalSize, useSize));
            }
        }
    }
}
