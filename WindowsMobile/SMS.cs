using System;
using System.Collections.Generic;
using System.Text;

namespace WindowsMobile
{
    /// <summary>
    /// The phone's text messages. A new SMS reads the folder tree; each folder reads its messages
    /// when first asked. The static methods change messages on the phone and return the IDs the
    /// phone reports as done.
    /// </summary>
    public class SMS
    {
        private List<SMSFolderItem> smsFolderList = new List<SMSFolderItem>();

        public SMS()
        {
            List<Dictionary<string, string>> records = AgentStore.List("smsfolders", null, null);
            AddChildren(records, "0", null, smsFolderList);
        }

        private static void AddChildren(List<Dictionary<string, string>> records, string parentId, SMSFolderItem parent, List<SMSFolderItem> list)
        {
            foreach (Dictionary<string, string> record in records)
            {
                if (AgentStore.Get(record, "parent") != parentId)
                    continue;
                SMSFolderItem folder = new SMSFolderItem();
                folder.ID = AgentStore.Id(AgentStore.Get(record, "id"));
                folder.Name = AgentStore.Get(record, "name");
                folder.Mask = parent == null ? (SMSFolderMask)AgentStore.GetInt(record, "mask", 0) : parent.Mask;
                folder.Path = (parent == null ? "\\" : parent.Path) + folder.Name + "\\";
                list.Add(folder);
                AddChildren(records, AgentStore.Get(record, "id"), folder, folder.SubFolderList);
            }
        }

        /// <summary>The top folders.</summary>
        public List<SMSFolderItem> SMSFolderList
        {
            get { return smsFolderList; }
        }

        /// <summary>The top folder with this mask; null when the phone has none.</summary>
        public SMSFolderItem GetFolder(SMSFolderMask mask)
        {
            return smsFolderList.Find(f => f.Mask == mask);
        }

        internal static List<SMSItem> GetMessages(SMSFolderItem folder)
        {
            List<SMSItem> list = new List<SMSItem>();
            foreach (Dictionary<string, string> record in AgentStore.List("messages", "folder", BitConverter.ToInt32(folder.ID, 0).ToString()))
                list.Add(SMSItem.FromRecord(record, folder));
            return list;
        }

        /// <summary>Marks one message read or unread; false when the phone did not.</summary>
        public static bool SetFlags(byte[] folderId, byte[] id, bool isRead)
        {
            return SetFlags(folderId, new List<byte[]> { id }, isRead).Count == 1;
        }

        public static List<byte[]> SetFlags(byte[] folderId, List<byte[]> ids, bool isRead)
        {
            ByteWriter w = new ByteWriter();
            w.Write(folderId);
            WriteIds(w, ids);
            w.Write(isRead);
            return Done(Function.SMS_SETFLAGS, w);
        }

        /// <summary>Deletes messages for good.</summary>
        public static List<byte[]> Delete(byte[] folderId, List<byte[]> ids)
        {
            ByteWriter w = new ByteWriter();
            w.Write(folderId);
            WriteIds(w, ids);
            return Done(Function.SMS_DELETE, w);
        }

        public static bool Delete(byte[] folderId, byte[] id)
        {
            return Delete(folderId, new List<byte[]> { id }).Count == 1;
        }

        public static List<byte[]> Move(byte[] folderId, byte[] destFolderId, List<byte[]> ids)
        {
            ByteWriter w = new ByteWriter();
            w.Write(folderId);
            w.Write(destFolderId);
            WriteIds(w, ids);
            return Done(Function.SMS_MOVE, w);
        }

        /// <summary>Sends one text to the recipients; the phone keeps it in Sent Items.</summary>
        public static bool SendMessage(List<SMSContact> recipients, string text)
        {
            ByteWriter w = new ByteWriter();
            w.Write(recipients.Count);
            foreach (SMSContact c in recipients)
            {
                w.Write(c.Name);
                w.Write(c.Number);
            }
            w.Write(text);
            byte[] answer = Device.Instance.Command.Invoke(Function.SMS_SEND, w.Buffer);
            return answer != null && answer.Length >= 4 && new ByteReader(ref answer).ReadBoolean();
        }

        /// <summary>
        /// A phone number in the form used to compare numbers: the digits alone, without the
        /// country code 86 (given as +86, 0086, or 86 before an 11-digit number). For example
        /// "+86 138-0013-8000" gives "13800138000".
        /// </summary>
        public static string GeneralNumber(string number)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char c in number ?? string.Empty)
            {
                if (c >= '0' && c <= '9')
                    sb.Append(c);
            }
            string digits = sb.ToString();
            if (digits.StartsWith("0086"))
                return digits.Substring(4);
            if (digits.StartsWith("86") && (digits.Length > 11 || (number ?? string.Empty).TrimStart().StartsWith("+")))
                return digits.Substring(2);
            return digits;
        }

        /// <summary>Starts a batch of messages for one folder (a system mask, or None, and its path).</summary>
        public static void Create_Folder(SMSFolderMask mask, string path, ref ByteWriter writer)
        {
            writer.Write((int)mask);
            writer.Write(path);
        }

        /// <summary>Adds a message to the batch.</summary>
        public static void Create_Add(SMSItem item, ref ByteWriter writer)
        {
            writer.Write(item.Flags);
            writer.Write(item.DateTime);
            writer.Write(item.SenderMailAddress);
            writer.Write(item.SenderName);
            writer.Write(item.RecipientString);
            writer.Write(item.MessageBody);
        }

        /// <summary>Writes the batch on the phone; the folder is created when missing.</summary>
        public static void Create_Send(ref ByteWriter writer)
        {
            Device.Instance.Command.Invoke(Function.SMS_CREATE, writer.Buffer);
        }

        private static void WriteIds(ByteWriter w, List<byte[]> ids)
        {
            w.Write(ids.Count);
            foreach (byte[] id in ids)
                w.Write(id);
        }

        private static List<byte[]> Done(Function function, ByteWriter w)
        {
            List<byte[]> done = new List<byte[]>();
            byte[] answer = Device.Instance.Command.Invoke(function, w.Buffer);
            if (answer == null || answer.Length == 0)
                return done;
            ByteReader r = new ByteReader(ref answer);
            int count = r.ReadInt32();
            for (int i = 0; i < count; i++)
                done.Add(r.ReadBytes());
            return done;
        }
    }
}
