using System;
using System.Collections.Generic;

namespace WindowsMobile
{
    /// <summary>
    /// One text message. Flags are the message store's: bit 1 read, bit 0x20 written on this
    /// phone. RecipientString lists the recipients as "Name" &lt;number&gt; (or the number alone)
    /// separated by ";"; PhoneAddress, PhoneName and RecipientList are read from it, or from the
    /// sender for a message received.
    /// </summary>
    public class SMSItem
    {
        private const int FlagRead = 0x01;
        private string senderMailAddress = string.Empty;
        private string senderName = string.Empty;
        private string recipientString = string.Empty;
        private string messageBody = string.Empty;
        private SMSFolderItem folderInfos = new SMSFolderItem();

        public byte[] ID { get; set; }

        public int Flags { get; set; }

        public DateTime DateTime { get; set; }

        public string SenderMailAddress
        {
            get { return senderMailAddress; }
            set { senderMailAddress = value ?? string.Empty; }
        }

        public string SenderName
        {
            get { return senderName; }
            set { senderName = value ?? string.Empty; }
        }

        public string RecipientString
        {
            get { return recipientString; }
            set { recipientString = value ?? string.Empty; }
        }

        public string MessageBody
        {
            get { return messageBody; }
            set { messageBody = value ?? string.Empty; }
        }

        /// <summary>The folder the message is in (its ID, Name, Mask and Path).</summary>
        public SMSFolderItem FolderInfos
        {
            get { return folderInfos; }
            set { folderInfos = value ?? new SMSFolderItem(); }
        }

        public byte[] FolderID
        {
            get { return folderInfos.ID; }
        }

        public bool IsRead
        {
            get { return (Flags & FlagRead) != 0; }
            set { Flags = value ? Flags | FlagRead : Flags & ~FlagRead; }
        }

        public bool IsFromMe
        {
            get { return (Flags & (int)SMSItemMask.Flags_MASK_OUTBOX) != 0; }
        }

        public List<SMSContact> RecipientList
        {
            get
            {
                List<SMSContact> list = new List<SMSContact>();
                foreach (string part in recipientString.Split(';'))
                {
                    string text = part.Trim();
                    int open = text.LastIndexOf('<');
                    if (open >= 0)
                        list.Add(new SMSContact(text.Substring(0, open).Trim().Trim('"'), text.Substring(open + 1).TrimEnd('>').Trim()));
                    else if (text.Length > 0)
                        list.Add(new SMSContact(string.Empty, text));
                }
                return list;
            }
        }

        /// <summary>The numbers: the recipients' for a message written here, else the sender's.</summary>
        public List<string> PhoneAddress
        {
            get
            {
                List<string> list = new List<string>();
                List<SMSContact> recipients = RecipientList;
                if (IsFromMe && recipients.Count > 0)
                {
                    foreach (SMSContact c in recipients)
                        list.Add(c.Number);
                }
                else if (senderMailAddress.Length > 0)
                {
                    list.Add(senderMailAddress);
                }
                return list;
            }
        }

        /// <summary>One name per PhoneAddress, joined by ";"; a number stands for a missing name.</summary>
        public string PhoneName
        {
            get
            {
                List<string> names = new List<string>();
                List<SMSContact> recipients = RecipientList;
                if (IsFromMe && recipients.Count > 0)
                {
                    foreach (SMSContact c in recipients)
                        names.Add(c.Name.Length > 0 ? c.Name : c.Number);
                }
                else if (senderMailAddress.Length > 0)
                {
                    names.Add(senderName.Length > 0 ? senderName : senderMailAddress);
                }
                return string.Join(";", names.ToArray());
            }
        }

        /// <summary>The first number in PhoneAddress; empty when there is none.</summary>
        public string MailAddress
        {
            get
            {
                List<string> list = PhoneAddress;
                return list.Count > 0 ? list[0] : string.Empty;
            }
        }

        internal static SMSItem FromRecord(Dictionary<string, string> record, SMSFolderItem folder)
        {
            SMSItem item = new SMSItem();
            item.ID = AgentStore.Id(AgentStore.Get(record, "id"));
            item.Flags = AgentStore.GetInt(record, "flags", 0);
            item.DateTime = AgentStore.GetDate(record, "time") ?? DateTime.MinValue;
            item.SenderMailAddress = AgentStore.Get(record, "from");
            item.SenderName = AgentStore.Get(record, "fromname");
            item.RecipientString = AgentStore.Get(record, "to");
            item.MessageBody = AgentStore.Get(record, "body");
            item.FolderInfos = folder;
            return item;
        }
    }

    /// <summary>A recipient: name (may be empty) and number.</summary>
    public class SMSContact
    {
        private string name = string.Empty;
        private string number = string.Empty;

        public SMSContact()
        {
        }

        public SMSContact(string name, string number)
        {
            Name = name;
            Number = number;
        }

        public string Name
        {
            get { return name; }
            set { name = value ?? string.Empty; }
        }

        public string Number
        {
            get { return number; }
            set { number = value ?? string.Empty; }
        }
    }

    /// <summary>Bits of SMSItem.Flags.</summary>
    public enum SMSItemMask
    {
        /// <summary>Written on this phone (sent, outbox, drafts).</summary>
        Flags_MASK_OUTBOX = 0x20
    }
}
