/*
 * Describes one bookmark entry linked to its parent by identifier rather than by reference: each
 * node has its own UUID and stores its parent's UUID. It also carries a title, URL, type, file
 * path, order number and expanded flag.
 */
using System;

namespace selmevio.iPhone.PcSuite.ndBookMark
{
    public class BookMarksNode
    {
        private string title = string.Empty;
        /// <summary>
        /// A new node starts as a leaf, with empty strings and order 0.
        /// </summary>
        private WebBookmarkType type = WebBookmarkType.WebBookmarkTypeLeaf;
        private string uRLString = string.Empty;
        /// <summary>
        /// Each instance generates a fresh GUID string, so new nodes get distinct ids unless the
        /// setter overwrites them.
        /// </summary>
        private string webBookmarkUUID = Guid.NewGuid().ToString();
        /// <summary>
        /// This stays empty until a parent's UUID is assigned.
        /// </summary>
        private string parentwebBookmarkUUID = string.Empty;
        private string filePath = string.Empty;
        private int orderid = 0;
        private bool isExpend = false;

        public string Title { get => title; set => title = value; }
        public WebBookmarkType BookmarkType { get => type; set => type = value; }
        public string URLString { get => uRLString; set => uRLString = value; }
        public string WebBookmarkUUID { get => webBookmarkUUID; set => webBookmarkUUID = value; }
        public string ParentWebBookmarkUUID { get => parentwebBookmarkUUID; set => parentwebBookmarkUUID = value; }
        public string FilePath { get => filePath; set => filePath = value; }
        public int OrderId { get => orderid; set => orderid = value; }
        public bool IsExpend { get => isExpend; set => isExpend = value; }
    }
}
