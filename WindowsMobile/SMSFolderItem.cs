using System.Collections.Generic;

namespace WindowsMobile
{
    /// <summary>
    /// A message folder. Path is its full path, e.g. "\Inbox\Work\"; a subfolder has the mask of
    /// the system folder it lies in. SMSList is read from the phone when first used and again
    /// after it was set to null; a folder made on the computer starts with an empty list.
    /// </summary>
    public class SMSFolderItem
    {
        private string name = string.Empty;
        private string path = string.Empty;
        private List<SMSItem> smsList;
        private List<SMSFolderItem> subFolderList = new List<SMSFolderItem>();

        public byte[] ID { get; set; }

        public string Name
        {
            get { return name; }
            set { name = value ?? string.Empty; }
        }

        public SMSFolderMask Mask { get; set; }

        public string Path
        {
            get { return path; }
            set { path = value ?? string.Empty; }
        }

        public List<SMSItem> SMSList
        {
            get
            {
                if (smsList == null)
                    smsList = ID == null ? new List<SMSItem>() : SMS.GetMessages(this);
                return smsList;
            }
            set
            {
                smsList = value;
            }
        }

        public List<SMSFolderItem> SubFolderList
        {
            get { return subFolderList; }
        }
    }

    /// <summary>
    /// The system message folders. Temporary (drafts) to Wastebasket are the system folders;
    /// None is any other. Other spellings of the same folders are kept as aliases.
    /// </summary>
    public enum SMSFolderMask
    {
        None = 0,
        Temporary = 1,
        Inbox = 2,
        Outbox = 3,
        SentItems = 4,
        Wastebasket = 5,

        DRAFTS = Temporary,
        INBOX = Inbox,
        OUTBOX = Outbox,
        SENT_ITEMS = SentItems,
        DELETED_ITEMS = Wastebasket,
        SMS_FOLDER_INBOX = Inbox,
        SMS_FOLDER_SENT = SentItems
    }
}
