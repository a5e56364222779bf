/*
 * Runs the WindowsMobile phone layer against a sample phone. The constructor takes a fresh copy
 * from SyncTests.NewPhone and xUnit calls Dispose after each test to delete it, so renames,
 * deletes, moves and sends in one test never reach another. Local maps a backslash device path
 * onto that copy's "files" folder, so results can be checked on disk directly. Most tests change
 * the phone and read it back through the same layer. The last few tests cover helpers that need no
 * phone: number and path normalisation, store URL parsing and the ByteWriter/ByteReader byte
 * layout.
 */
using System;
using System.Collections.Generic;
using System.IO;
using WindowsMobile;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// The phone layer (014) over a fresh copy of the sample phone in stubs/ for each test.
    /// </summary>
    public class WindowsMobileTests : IDisposable
    {
        /// <summary>
        /// Root folder of this test's phone copy. xUnit builds a new class instance for every test,
        /// so each test gets its own folder.
        /// </summary>
        private readonly string phone;

        public WindowsMobileTests()
        {
            phone = SyncTests.NewPhone();
        }

        public void Dispose()
        {
            // The recursive delete also removes anything the test created, moved or renamed inside
            // the copy.
            Directory.Delete(phone, true);
        }

        private string Local(string devicePath)
        {
            // Leading and trailing backslashes are trimmed and the rest become host separators, so
            // @"My Documents\New\note.txt" becomes phone/files/My Documents/New/note.txt on a
            // system that uses "/".
            return Path.Combine(phone, "files", devicePath.Trim('\\').Replace('\\', Path.DirectorySeparatorChar));
        }

        [Fact]
        public void FileCopiedToThePhoneLandsInItsFolderAndComesBack()
        {
            string pc = Path.GetTempFileName();
            File.WriteAllText(pc, "hello phone");
            FileHelper helper = new FileHelper();
            long copied = 0;
            // The handler keeps only the last reported UseSize, which after the copy is the total:
            // "hello phone" is 11 one-byte characters, hence 11.
            helper.CopyEvent += (s, e) => copied = e.UseSize;

            Assert.True(helper.CopyToDevice(pc, @"\my documents\New\note.txt"));
            Assert.Equal("hello phone", File.ReadAllText(Local(@"My Documents\New\note.txt")));
            Assert.Equal(11, copied);

            string back = pc + ".back";
            Assert.True(helper.CopyFromDevice(@"\My Documents\New\note.txt", back));
            Assert.Equal("hello phone", File.ReadAllText(back));
            // A missing source makes CopyFromDevice return false instead of throwing.
            Assert.False(helper.CopyFromDevice(@"\My Documents\missing.txt", back + "2"));
            File.Delete(pc);
            File.Delete(back);
        }

        [Fact]
        public void FolderListsFoldersFirstWithTheirKeys()
        {
            List<FileItem> items = DirectoryDevice.GetDirectorysAndFiles(@"\My Documents");
            // Folders come before files in the expected order, each group sorted by name.
            Assert.Equal(new[] { "91Mobile", "My Pictures", "News.lnk", "Notes.txt" }, items.ConvertAll(i => i.FileName).ToArray());
            // A folder's full path ends with a backslash; Key is the full path in lower case.
            Assert.Equal(@"\My Documents\91Mobile\", items[0].FileFullPath);
            Assert.True(items[0].SubDirectoryExist);
            Assert.False(items[1].SubDirectoryExist);
            Assert.Equal(@"\my documents\notes.txt", items[3].Key);

            // The path is given with its trailing backslash, the form UnifiedPath produces.
            FileStructItem info = FileHelper.GetPathInfo(@"\My Documents\91Mobile\");
            Assert.Equal(3, info.FilesCount);
            Assert.Equal(3, info.FoldersCount);
            Assert.Equal(@"\Storage Card", DeviceInformation.CardName);
        }

        [Fact]
        public void RenameKeepsTheItemInItsFolder()
        {
            // Rename takes only the new name, and the item stays in its folder.
            Assert.True(FileDevice.Rename(@"\My Documents\Notes.txt", "Old notes.txt"));
            Assert.True(File.Exists(Local(@"My Documents\Old notes.txt")));
            Assert.True(DirectoryDevice.Rename(@"\My Documents\My Pictures\", "Photos"));
            Assert.True(DirectoryDevice.Exists(@"\My Documents\Photos"));
            // A new name that contains a separator is refused with false.
            Assert.False(DirectoryDevice.Rename(@"\My Documents\Photos", @"a\b"));
        }

        [Fact]
        public void DeleteRemovesFilesAndWholeFolders()
        {
            List<string> asked = new List<string> { @"\My Documents\Notes.txt", @"\My Documents\91Mobile\", @"\nothing.txt" };
            // Only paths that were actually removed come back, in request order. The missing file
            // is left out, and the folder goes with all its contents.
            List<string> deleted = FileHelper.Delete(asked);
            Assert.Equal(asked.GetRange(0, 2), deleted);
            Assert.False(Directory.Exists(Local(@"My Documents\91Mobile")));
            Assert.False(File.Exists(Local(@"My Documents\Notes.txt")));
        }

        [Fact]
        public void MessagesAreListedByFolder()
        {
            SMS sms = new SMS();
            // The folder's Path has backslashes at both ends, and each subfolder carries its
            // parent's mask.
            SMSFolderItem inbox = sms.GetFolder(SMSFolderMask.Inbox);
            Assert.Equal(@"\Inbox\", inbox.Path);
            Assert.Equal(3, inbox.SMSList.Count);
            Assert.Equal(@"\Inbox\Work\", inbox.SubFolderList[0].Path);
            Assert.Equal(SMSFolderMask.Inbox, inbox.SubFolderList[0].Mask);

            SMSItem sent = sms.GetFolder(SMSFolderMask.SENT_ITEMS).SMSList[1];
            Assert.True(sent.IsFromMe);
            // With several recipients, PhoneAddress lists each number and PhoneName joins the
            // display names with ';'.
            Assert.Equal(new[] { "13700001111", "15800002222" }, sent.PhoneAddress.ToArray());
            Assert.Equal("Zhang, Wei;Liu, Fang", sent.PhoneName);
            // A body with a line break comes back with a single '\n'.
            Assert.Equal("The meeting moved to Thursday.\nPlease bring the drawings.", inbox.SMSList[1].MessageBody);
        }

        [Fact]
        public void MessagesMoveAndAreDeleted()
        {
            SMS sms = new SMS();
            SMSFolderItem inbox = sms.GetFolder(SMSFolderMask.Inbox);
            SMSFolderItem bin = sms.GetFolder(SMSFolderMask.Wastebasket);
            List<byte[]> ids = new List<byte[]> { inbox.SMSList[0].ID, inbox.SMSList[1].ID };

            // Move returns the ids it moved, two here.
            Assert.Equal(2, SMS.Move(inbox.ID, bin.ID, ids).Count);
            // Setting the list to null makes the next read fetch it from the phone again. Without
            // this, the cached lists would still show the old counts: inbox 3 to 1 and bin up to
            // 3.
            inbox.SMSList = null;
            bin.SMSList = null;
            Assert.Single(inbox.SMSList);
            Assert.Equal(3, bin.SMSList.Count);

            // Only the id that is really in the bin is deleted. The one still in the inbox is
            // skipped, so the bin drops from 3 to 2.
            Assert.Single(SMS.Delete(bin.ID, new List<byte[]> { ids[0], inbox.SMSList[0].ID }));
            bin.SMSList = null;
            Assert.Equal(2, bin.SMSList.Count);
        }

        [Fact]
        public void ReadFlagIsSetOnThePhone()
        {
            SMSFolderItem inbox = new SMS().GetFolder(SMSFolderMask.INBOX);
            SMSItem unread = inbox.SMSList[1];
            Assert.False(unread.IsRead);
            // The single-id overload returns a bool. The list overload below returns the ids it
            // changed, so an unknown 4-byte id gives an empty list.
            Assert.True(SMS.SetFlags(unread.FolderID, unread.ID, true));
            inbox.SMSList = null;
            Assert.True(inbox.SMSList[1].IsRead);
            Assert.Empty(SMS.SetFlags(unread.FolderID, new List<byte[]> { BitConverter.GetBytes(99) }, true));
        }

        [Fact]
        public void SentMessageIsKeptInSentItems()
        {
            // A recipient with an empty name is shown by its number, so PhoneName becomes
            // "Li;10086".
            List<SMSContact> to = new List<SMSContact> { new SMSContact("Li", "13912345678"), new SMSContact("", "10086") };
            Assert.True(SMS.SendMessage(to, "On my way"));
            // The sent copy is added at the end of Sent Items, already read and marked as from me.
            List<SMSItem> sent = new SMS().GetFolder(SMSFolderMask.SentItems).SMSList;
            SMSItem last = sent[sent.Count - 1];
            Assert.Equal("On my way", last.MessageBody);
            Assert.Equal("Li;10086", last.PhoneName);
            Assert.True(last.IsRead && last.IsFromMe);
        }

        [Fact]
        public void RestoredMessagesGoIntoTheirFolderPath()
        {
            // The same writer, passed by ref, collects the folder, then the message, then the
            // send. The folder path is written with doubled backslashes and still ends up as the
            // subfolder "Old" under the inbox.
            ByteWriter writer = new ByteWriter();
            SMS.Create_Folder(SMSFolderMask.Inbox, @"\\inbox\\Old\\", ref writer);
            SMSItem item = new SMSItem();
            item.SenderMailAddress = "13912345678";
            item.MessageBody = "restored";
            item.DateTime = new DateTime(2009, 5, 1, 8, 0, 0);
            SMS.Create_Add(item, ref writer);
            SMS.Create_Send(ref writer);

            SMSFolderItem old = new SMS().GetFolder(SMSFolderMask.Inbox).SubFolderList.Find(f => f.Name == "Old");
            Assert.Equal("restored", old.SMSList[0].MessageBody);
            // The DateTime set on the item survives the write-and-restore round trip unchanged.
            Assert.Equal(item.DateTime, old.SMSList[0].DateTime);
        }

        [Fact]
        public void IncomingMessageRaisesSmsCreated()
        {
            SMSItem received = null;
            EventHandler handler = (sender, e) => received = sender as SMSItem;
            // The handler is attached to a shared singleton, so it is removed in finally even if
            // ReceiveSms throws. Otherwise it would fire in later tests.
            SocketMessage.Instance.SmsCreated += handler;
            try
            {
                Stubs.Phone.Phone.ReceiveSms("13912345678", "Are you there?");
            }
            finally
            {
                SocketMessage.Instance.SmsCreated -= handler;
            }
            Assert.Equal("Are you there?", received.MessageBody);
            // The sender's name is resolved from the contact whose mobile number matches the
            // incoming number.
            Assert.Equal("Wang, Li", received.PhoneName);
            Assert.False(received.IsRead);
            // The incoming message is stored with a folder and id, so its read flag can be set
            // like any other message.
            Assert.True(SMS.SetFlags(received.FolderID, received.ID, true));
        }

        [Fact]
        public void ContactsAreListedAndAdded()
        {
            List<ContactItem> contacts = Contact.GetContact();
            Assert.Equal(4, contacts.Count);
            // Categories come back as a list, split and in stored order.
            Assert.Equal(new[] { "business", "friends" }, contacts[1].CategoriesList.ToArray());
            Assert.Equal("13912345678", contacts[0].GetItem(PIMPR_CONTACT.MobileTelephoneNumber));
            // A multi-line address keeps its CRLF line breaks.
            Assert.Equal("12 Garden Road\r\nBeijing 100080\r\nChina", contacts[0].HomeAddress);
            // A contact with no first name gives an empty string, not null.
            Assert.Equal(string.Empty, contacts[3].FirstName);

            ContactItem added = new ContactItem();
            added.FileAs = "Zhao, Min";
            added.MobileTelephoneNumber = "13600003333";
            added.Picture = new byte[] { 1, 2, 3 };
            Contact.Add(new List<ContactItem> { added });
            // The added contact is appended, so it is read back at index 4, with its picture bytes
            // intact.
            ContactItem back = Contact.GetContact()[4];
            Assert.Equal("Zhao, Min", back.FileAs);
            Assert.Equal(new byte[] { 1, 2, 3 }, back.Picture);
        }

        [Fact]
        public void TasksAreReadAndSaved()
        {
            List<Task> tasks = TaskCollection.GetInstantiated().GetAllTask();
            Assert.Equal(2, tasks.Count);
            Assert.True(tasks[0].ReminderSet);
            Assert.Equal(OlImportance.olImportanceHigh, tasks[0].Importance);
            Assert.Equal(RecurrenceType.olRecursWeekly, tasks[1].RecurrencePattern.RecurrenceType);
            // A task with no reminder has a null ReminderTime.
            Assert.Null(tasks[1].ReminderTime);

            tasks[0].Complete = true;
            // Save on a task that was read back updates it in place. Save on a new Task appends
            // it, so the new task is third, at index 2.
            tasks[0].Save();
            Task task = new Task();
            task.Subject = "Pay rent";
            task.DueDate = new DateTime(2010, 4, 1);
            task.Save();
            tasks = TaskCollection.GetInstantiated().GetAllTask();
            Assert.True(tasks[0].Complete);
            Assert.Equal(3, tasks.Count);
            Assert.Equal(new DateTime(2010, 4, 1), tasks[2].DueDate);
        }

        [Fact]
        public void ProcessIsKilledWithItsWindows()
        {
            List<ProcessItem> processes = WindowsMobile.Process.ProcessList;
            Assert.Equal(3, processes.Count);
            List<WindowItem> windows = WindowsMobile.Process.WindowsList;
            Assert.Equal(@"\Program Files\PriviZo\Panda Reader\Panda Reader.exe", windows[1].Path);

            // CloseProcess returns 0 on success and nonzero when the process is already gone.
            Assert.Equal(0, WindowsMobile.Process.CloseProcess(3));
            Assert.Equal(2, WindowsMobile.Process.ProcessList.Count);
            // Closing a process also removes its windows, so closing window 102 afterwards fails.
            Assert.DoesNotContain(WindowsMobile.Process.WindowsList, w => w.HWND == 102);
            Assert.NotEqual(0, WindowsMobile.Process.CloseProcess(3));
            Assert.NotEqual(0, WindowsMobile.Process.CloseWindows(102));
        }

        [Fact]
        public void PowerOffDisconnectsThePhone()
        {
            bool gone = false;
            InactiveHandler handler = () => gone = true;
            // The Disconnect event is raised during PowerOFF itself. The handler is removed in
            // finally because Device.Instance is shared between tests.
            Device.Instance.Disconnect += handler;
            try
            {
                new PowerDevice().PowerOFF();
            }
            finally
            {
                Device.Instance.Disconnect -= handler;
            }
            Assert.True(gone);
            Assert.False(Device.Instance.IsConnected);
            Assert.False(Agent.IsCorrect);
            // After power-off, listing the root returns an empty list instead of throwing.
            Assert.Empty(DirectoryDevice.GetDirectorysAndFiles(@"\"));
        }

        [Fact]
        public void ThemeInUseIsSetInTheRegistry()
        {
            // Theme files are found both in the Windows folder and in a user theme folder.
            string[] themes = Theme.GetAllTheme();
            Assert.Equal(new[] { @"\Windows\Ocean.tsk", @"\My Documents\91Mobile\Theme\Sunset.tsk" }, themes);
            Assert.Equal(@"\Windows\Ocean.tsk", Theme.GetCurrentTheme());
            Assert.True(Theme.SetTheme(themes[1]));
            Assert.Equal(themes[1], Theme.GetCurrentTheme());
            // An unknown theme path makes SetTheme return false.
            Assert.False(Theme.SetTheme(@"\Windows\none.tsk"));
        }

        [Fact]
        public void PhoneDescribesItself()
        {
            Assert.Equal("352099001761481", DeviceInformation.SerialFilter);
            Assert.Equal(1, DeviceInformation.Param);
            Assert.True(DeviceInformation.Contains(DeviceInformation.Line));
            Assert.Equal("Alex Chen", DeviceInformation.OwnerName);
            // SetOwnerName changes what OwnerName reads back afterwards.
            Assert.True(AutoRegister.SetOwnerName("Kim"));
            Assert.Equal("Kim", DeviceInformation.OwnerName);
            Assert.True(new DeviceFolder().Contains(new DeviceFolder().DocumentsFlashCard));
            // In the sample, the card has more free space than main storage.
            Assert.True(DeviceInformation.CardFreeSize > DeviceInformation.FreeSize);
        }

        /// <summary>
        /// Separators and brackets are dropped, and a leading +86, 86 or 0086 country code is
        /// removed. A local number keeps its leading 0. "86123456" stays whole, so 86 is not
        /// stripped from every number. Null gives an empty string.
        /// </summary>
        [Theory]
        [InlineData("+86 138-0013-8000", "13800138000")]
        [InlineData("8613800138000", "13800138000")]
        [InlineData("0086 10 6234 5678", "1062345678")]
        [InlineData("(010) 6234-5678", "01062345678")]
        [InlineData("86123456", "86123456")]
        [InlineData(null, "")]
        public void GeneralNumberKeepsDigitsWithoutCountryCode(string number, string expected)
        {
            Assert.Equal(expected, SMS.GeneralNumber(number));
        }

        /// <summary>
        /// Every form ends as one backslash at each end with single separators. Doubled backslashes
        /// collapse and forward slashes become backslashes; an empty path gives the root.
        /// </summary>
        [Theory]
        [InlineData(@"\My Documents\a", @"\My Documents\a\")]
        [InlineData(@"\\My Documents\\a\\", @"\My Documents\a\")]
        [InlineData("Storage Card", @"\Storage Card\")]
        [InlineData("/Windows/Favorites", @"\Windows\Favorites\")]
        [InlineData("", @"\")]
        public void UnifiedPathGivesOneFolderForm(string path, string expected)
        {
            Assert.Equal(expected, DirectoryDevice.UnifiedPath(path));
        }

        [Fact]
        public void StoreUrlGivesThePackage()
        {
            // The query fields fill the item: f_id gives ID and the decoded f_name gives Name.
            // Name plus ext gives FileName, and that file in the temp folder gives FilePath.
            AppFileItem item = new AppFileItem("http://store.example/down.aspx?f_id=1021&f_name=Panda%20Reader&f_identifier=com.privizo.pandareader&f_version=2.1&f_psys=ppc&f_infoupt_time=1262304000&ext=cab");
            Assert.True(item.UrlCorrect);
            Assert.Equal(1021, item.ID);
            Assert.Equal("Panda Reader", item.Name);
            Assert.Equal("com.privizo.pandareader", item.Identifier);
            Assert.Equal(1262304000, item.UpdateTime);
            Assert.Equal("Panda Reader.cab", item.FileName);
            Assert.Equal(Path.Combine(Path.GetTempPath(), "Panda Reader.cab"), item.FilePath);

            // A URL on a different page, or one with no query at all, is rejected.
            Assert.False(new AppFileItem("http://store.example/index.aspx?f_name=x").UrlCorrect);
            Assert.False(new AppFileItem("http://store.example/").UrlCorrect);
        }

        [Fact]
        public void ByteWriterLayoutIsReadBack()
        {
            ByteWriter w = new ByteWriter();
            w.Write(7);
            w.Write("ab");
            w.Write(true);
            w.Write(new byte[] { 9 });
            w.Write(new DateTime(2010, 1, 2));
            byte[] data = w.Buffer;
            // The first 16 bytes are the int 7 as four little-endian bytes, then the string's byte
            // length 4, then "ab" as UTF-16LE. True takes the four bytes 1,0,0,0.
            Assert.Equal(new byte[] { 7, 0, 0, 0, 4, 0, 0, 0, (byte)'a', 0, (byte)'b', 0, 1, 0, 0, 0 }, new List<byte>(data).GetRange(0, 16).ToArray());

            // Reading back must follow the same order and types as the writes.
            ByteReader r = new ByteReader(ref data);
            Assert.Equal(7, r.ReadInt32());
            Assert.Equal("ab", r.ReadString());
            Assert.True(r.ReadBoolean());
            Assert.Equal(new byte[] { 9 }, r.ReadBytes());
            Assert.Equal(new DateTime(2010, 1, 2), r.ReadDateTime());
            // Reading past the end of the buffer throws an ArgumentException or a subclass.
            Assert.ThrowsAny<ArgumentException>(() => r.ReadInt32());
        }
    }
}
