using System;

namespace PriviZo.SDK.Utility
{
    /// <summary>
    /// 下载进度。A handler sets Cancel to ask the download to stop.
    /// </summary>
    public class DownLoadEventArgs : EventArgs
    {
        private long length;
        private long receiveLength;
        private bool cancel = false;

        public DownLoadEventArgs(string url, string file, string fileName, long length, long receiveLength)
        {
            this.length = length;
            this.receiveLength = receiveLength;
        }

        /// <summary>
        /// 文件总长度，-1 when the server sends no length.
        /// </summary>
        public long Length
        {
            get { return length; }
        }

        /// <summary>
        /// 已接收的长度
        /// </summary>
        public long ReceiveLength
        {
            get { return receiveLength; }
        }

        public bool Cancel
        {
            get { return cancel; }
            set { cancel = value; }
        }
    }
}
