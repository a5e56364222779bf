/*
 * Reads and appends the phone reader's history through AgentStore, turning each stored record of
 * string fields into a ReaderHistoryItem and back. Both methods use the same store name and the
 * same keys, path, comment, offset and time, so a key changed in one must be changed in the other.
 */
using System;
using System.Collections.Generic;

namespace WindowsMobile
{
    /// <summary>The reading history of the e-book reader on the phone.</summary>
    public static class PandaReader
    {
        public static List<ReaderHistoryItem> GetHistory()
        {
            List<ReaderHistoryItem> list = new List<ReaderHistoryItem>();
            foreach (Dictionary<string, string> record in AgentStore.List("reader", null, null))
            {
                ReaderHistoryItem item = new ReaderHistoryItem();
                item.FileFullPath = AgentStore.Get(record, "path");
                item.Comment = AgentStore.Get(record, "comment");
                item.Offset = AgentStore.GetInt(record, "offset", 0);
                // A missing or unreadable time gives DateTime.MinValue, as a missing offset gives
                // 0.
                item.DateTime = AgentStore.GetDate(record, "time") ?? DateTime.MinValue;
                list.Add(item);
            }
            return list;
        }

        public static void AddHistory(List<ReaderHistoryItem> items)
        {
            List<Dictionary<string, string>> records = new List<Dictionary<string, string>>();
            // All items go into a single AgentStore.Add call rather than one call each.
            foreach (ReaderHistoryItem item in items)
            {
                Dictionary<string, string> record = new Dictionary<string, string>();
                record["path"] = item.FileFullPath;
                record["comment"] = item.Comment;
                // The offset is stored as text; GetHistory reads it back with GetInt, which falls
                // back to 0.
                record["offset"] = item.Offset.ToString();
                record["time"] = AgentStore.Date(item.DateTime);
                records.Add(record);
            }
            AgentStore.Add("reader", records);
        }
    }

    /// <summary>One book read: the file, a snippet where reading stopped, that offset, and when.</summary>
    public class ReaderHistoryItem
    {
        /// <summary>
        /// Both strings turn null into empty, so records built from an item never hold a null path
        /// or comment.
        /// </summary>
        private string fileFullPath = string.Empty;
        private string comment = string.Empty;

        public string FileFullPath
        {
            get { return fileFullPath; }
            set { fileFullPath = value ?? string.Empty; }
        }

        public string Comment
        {
            get { return comment; }
            set { comment = value ?? string.Empty; }
        }

        public int Offset { get; set; }

        public DateTime DateTime { get; set; }
    }
}
