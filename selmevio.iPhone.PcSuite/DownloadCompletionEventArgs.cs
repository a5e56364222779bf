/*
 * Holds the event data for a finished download: an identifier, source and destination strings, the
 * final DownloadStates value and a caller-defined Tag, all in settable properties with no checks.
 */
using System;

namespace selmevio.iPhone.PcSuite
{
    public class DownloadCompletionEventArgs : EventArgs
    {
        private string m_str_id;
        private string m_str_source;
        private string m_str_destination;
        private DownloadStates m_downloadState;
        /// <summary>
        /// This is an opaque object for the caller's own use; this class never reads it.
        /// </summary>
        private object m_tag;

        public string ID { get => m_str_id; set => m_str_id = value; }
        public string Source { get => m_str_source; set => m_str_source = value; }
        public string Destination { get => m_str_destination; set => m_str_destination = value; }
        public DownloadStates DownloadState { get => m_downloadState; set => m_downloadState = value; }
        public object Tag { get => m_tag; set => m_tag = value; }
    }
}
