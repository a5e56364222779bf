/*
 * Holds progress data for a download in flight: its identifier, source, destination and a
 * caller-defined Tag, plus the bytes received so far, the total length and a writable Cancel flag.
 * The properties are plain fields with no checks between them.
 */
using System;

namespace selmevio.iPhone.PcSuite
{
    public class DownloadingEventArgs : EventArgs
    {
        private string m_str_id;
        private string m_str_source;
        private string m_str_destination;
        private object m_tag;
        /// <summary>
        /// The counts are long, so sizes beyond the int range of about 2 GB fit.
        /// </summary>
        private long m_lng_receiveLength;
        private long m_lng_length;
        /// <summary>
        /// This defaults to false; the class only stores it and acts on it nowhere itself.
        /// </summary>
        private bool m_bol_cancel;

        public string ID { get => m_str_id; set => m_str_id = value; }
        public string Source { get => m_str_source; set => m_str_source = value; }
        public string Destination { get => m_str_destination; set => m_str_destination = value; }
        public object Tag { get => m_tag; set => m_tag = value; }
        public long ReceiveLength { get => m_lng_receiveLength; set => m_lng_receiveLength = value; }
        public long Length { get => m_lng_length; set => m_lng_length = value; }
        public bool Cancel { get => m_bol_cancel; set => m_bol_cancel = value; }
    }
}
