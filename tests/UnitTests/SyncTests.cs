/*
 * Runs the contact and book sync classes against a fresh sample phone and a temp folder, along
 * with the vCard reader and writer, the sync manager's cancel, and the language pack reader.
 * NewPhone is shared with other test classes. It copies the sample phone to a new temp folder,
 * points PCSUITE_PHONE at it, starts the socket agent and plugs the phone in, and asserts the
 * connection and the agent before returning; the caller deletes the folder. Each test gets its own
 * phone and tmp folder, both deleted in Dispose. The phone's stores are plain text files in the
 * copy, which tests edit to set up data or empty to stand for a cleared phone.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using MobileSyncGuide;
using WindowsMobile;
using Xunit;
using static UnitTests.TestHelpers;

namespace UnitTests
{
    /// <summary>
    /// The sync classes of 006 (MobileSyncGuide) against a fresh copy of the sample phone, and its vCards.
    /// </summary>
    public class SyncTests : IDisposable
    {
        private readonly string phone;
        private readonly string tmp;

        public SyncTests()
        {
            phone = NewPhone();
            // Export target for the syncs and vCard files.
            tmp = Path.Combine(Path.GetTempPath(), "synctest-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(tmp);
        }

        public void Dispose()
        {
            Directory.Delete(phone, true);
            Directory.Delete(tmp, true);
        }

        /// <summary>
        /// A copy of stubs/WindowsMobilePhone/sample as the connected phone (PCSUITE_PHONE), with its agent running.
        /// </summary>
        internal static string NewPhone()
        {
            // A new folder on each call, so tests never share phone state.
            string phone = Path.Combine(Path.GetTempPath(), "wmphone-" + Guid.NewGuid().ToString("N"));
            Copy(Path.Combine(StubsFolder(), "WindowsMobilePhone", "sample"), phone);
            // The variable is process-wide; the phone from the latest call is the one in use.
            Environment.SetEnvironmentVariable("PCSUITE_PHONE", phone);
            SocketAgent.Instance.StartListen();
            Stubs.Phone.Phone.Plug(true);
            // The asserts make sure the plug and the agent check have taken effect before any test
            // uses the phone.
            Assert.True(Device.Instance.IsConnected);
            Assert.True(Device.Instance.Agent.Check());
            return phone;
        }

        [Fact]
        public void ContactsGoToVCardFilesAndBackToThePhone()
        {
            string store = Path.Combine(phone, "contacts.txt");
            // Adds an OtherAddressStreet line after the HomeAddressCountry line, so that the round
            // trip of other addresses is checked too.
            File.WriteAllText(store, File.ReadAllText(store).Replace("HomeAddressCountry=China", "HomeAddressCountry=China\nOtherAddressStreet=1 Other St"));
            ContactSync sync = new ContactSync(Device.Instance, tmp);
            Assert.True(sync.Export());
            // Export writes one .vcf per contact into a Contact subfolder, named by the contact's
            // FileAs.
            string[] files = Directory.GetFiles(Path.Combine(tmp, "Contact"), "*.vcf");
            Assert.Equal(Contact.GetContact().Count, files.Length);
            Assert.Contains("VERSION:2.1", File.ReadAllText(Path.Combine(tmp, "Contact", "Wang, Li.vcf")));

            // Emptying the store means that Import has to restore every contact.
            File.WriteAllText(Path.Combine(phone, "contacts.txt"), string.Empty);
            Assert.Empty(Contact.GetContact());
            Assert.True(sync.Import());

            List<ContactItem> contacts = Contact.GetContact();
            // Each file comes back as one contact.
            Assert.Equal(files.Length, contacts.Count);
            ContactItem li = contacts.Find(c => c.FileAs == "Wang, Li");
            Assert.Equal("Li", li.FirstName);
            Assert.Equal("Wang", li.LastName);
            Assert.Equal("13912345678", li.MobileTelephoneNumber);
            Assert.Equal("010-62345678", li.HomeTelephoneNumber);
            Assert.Equal("li.wang@example.com", li.Email1Address);
            Assert.Equal("1982-04-16", li.Birthday);
            Assert.Equal("Friends", li.Categories);
            Assert.Equal("12 Garden Road", li.HomeAddressStreet);
            Assert.Equal("Beijing", li.HomeAddressCity);
            Assert.Equal("100080", li.HomeAddressCode);
            Assert.Equal("China", li.HomeAddressCountry);
            Assert.Equal("1 Other St", li.OtherAddressStreet);
            ContactItem wei = contacts.Find(c => c.FileAs == "Zhang, Wei");
            Assert.Equal("Fabrikam", wei.CompanyName);
            Assert.Equal("Engineer", wei.JobTitle);
            Assert.Equal("+8613700001111", wei.MobileTelephoneNumber);
            Assert.Equal("021-55501234", wei.BusinessTelephoneNumber);
            Assert.Equal("021-55501235", wei.BusinessFaxNumber);
            Assert.Equal("Business, Friends", wei.Categories);
            // The note is compared with a fresh read from the phone.
            Assert.Equal(Contact.GetContact().Find(c => c.FileAs == "Zhang, Wei").BodyText, wei.BodyText);
            Assert.Contains("Prefers e-mail.", wei.BodyText);
        }

        [Fact]
        public void ARestoredContactGetsEachEmailAddressOnceInItsSlot()
        {
            string store = Path.Combine(phone, "contacts.txt");
            // A second address is added after the first.
            File.WriteAllText(store, File.ReadAllText(store).Replace("Email1Address=li.wang@example.com", "Email1Address=li.wang@example.com\nEmail2Address=li@work.example"));
            ContactSync sync = new ContactSync(Device.Instance, tmp);
            sync.Export();
            File.WriteAllText(store, string.Empty);
            Assert.True(sync.Import());

            ContactItem li = Contact.GetContact().Find(c => c.FileAs == "Wang, Li");
            // Each address lands once in its own slot; the unused third slot is an empty string,
            // not null.
            Assert.Equal(new[] { "li.wang@example.com", "li@work.example", "" }, new[] { li.Email1Address, li.Email2Address, li.Email3Address });
        }

        [Fact]
        public void VCardWritesVersion21AndReadsBackTheFieldsContactSyncMaps()
        {
            vCardTool card = new vCardTool();
            // The family name comes first and the given name second, as the asserts after parsing
            // show.
            card.Name = new Name("王", "丽", string.Empty, string.Empty, string.Empty);
            card.FormattedName = "王丽";
            // The semicolons inside the organisation survive the round trip.
            card.Organization = "Fabrikam;R&D;Room 5";
            card.Title = "Engineer";
            card.WorkURL = "http://fabrikam.example";
            // The line break and the '=' in the note must survive quoted-printable encoding.
            card.NoteText = "first line\r\nsecond = line";
            card.BirthDate = new DateTime(1982, 4, 16);
            card.Category = "Friends";
            card.PhoneNumbers.Add(PhoneNumberType_enum.Cellular, "13912345678");
            card.PhoneNumbers.Add(PhoneNumberType_enum.Fax | PhoneNumberType_enum.Work, "021-55501235");
            card.PhoneNumbers.Add(PhoneNumberType_enum.NotSpecified, "96106");
            card.Addresses.Add(DeliveryAddressType_enum.Home, string.Empty, string.Empty, "12 Garden Road", "北京", "BJ", "100080", "China");
            card.Addresses.Add(DeliveryAddressType_enum.NotSpecified, string.Empty, string.Empty, "1 Other St", "Shanghai", string.Empty, "200000", "China");
            card.Addresses.Add(DeliveryAddressType_enum.Work, string.Empty, string.Empty, "5 Work Ave", "Shanghai", string.Empty, "200001", "China");
            card.EmailAddresses.Add(EmailAddressType_enum.Preferred, "li@example.com");
            card.EmailAddresses.Add(EmailAddressType_enum.Internet, "wang@example.com");
            using (Bitmap photo = new Bitmap(120, 80))
            {
                card.Photo = photo;
            }
            string file = Path.Combine(tmp, "card.vcf");
            card.ToFile(file);

            string text = File.ReadAllText(file);
            // The card is written as vCard 2.1 with CRLF line ends.
            Assert.StartsWith("BEGIN:VCARD\r\nVERSION:2.1\r\n", text);
            // The non-ASCII formatted name is written as quoted-printable UTF-8 bytes.
            Assert.Contains("FN;ENCODING=QUOTED-PRINTABLE;CHARSET=UTF-8:=E7=8E=8B=E4=B8=BD\r\n", text);
            // A Fax|Work number is written as TEL;WORK;FAX.
            Assert.Contains("TEL;WORK;FAX:021-55501235\r\n", text);
            // The Base64 photo starts on a folded line, a CRLF followed by a space.
            Assert.Contains("PHOTO;ENCODING=BASE64;TYPE=JPEG:\r\n ", text);

            vCardTool back = new vCardTool();
            back.Parse(file);
            Assert.Equal("王", back.Name.LastName);
            Assert.Equal("丽", back.Name.FirstName);
            Assert.Equal("王丽", back.FormattedName);
            Assert.Equal("Fabrikam;R&D;Room 5", back.Organization);
            Assert.Equal("Engineer", back.Title);
            Assert.Equal("http://fabrikam.example", back.WorkURL);
            Assert.Equal("first line\r\nsecond = line", back.NoteText);
            Assert.Equal(new DateTime(1982, 4, 16), back.BirthDate);
            Assert.Equal("Friends", back.Category);
            // The three numbers come back in the order they were added.
            Assert.Equal(3, back.PhoneNumbers.Count);
            Assert.Equal(PhoneNumberType_enum.Cellular, back.PhoneNumbers[0].NumberType);
            Assert.Equal(PhoneNumberType_enum.Fax | PhoneNumberType_enum.Work, back.PhoneNumbers[1].NumberType);
            Assert.Equal(PhoneNumberType_enum.NotSpecified, back.PhoneNumbers[2].NumberType);
            Assert.Equal("96106", back.PhoneNumbers[2].Number);
            Assert.Equal(DeliveryAddressType_enum.Home, back.Addresses[0].AddressType);
            Assert.Equal("北京", back.Addresses[0].Locality);
            Assert.Equal("100080", back.Addresses[0].PostalCode);
            Assert.Equal(DeliveryAddressType_enum.NotSpecified, back.Addresses[1].AddressType);
            Assert.Equal("1 Other St", back.Addresses[1].Street);
            Assert.Equal(2, back.EmailAddresses.Count);
            Assert.Equal(EmailAddressType_enum.Preferred, back.EmailAddresses[0].EmailType);
            Assert.Equal("wang@example.com", back.EmailAddresses[1].Email);
            Assert.Equal(new Size(120, 80), back.Photo.Size);

            // The home and work addresses go to their own street fields.
            ContactItem parsed = vCard21Tool.ParseToContactPerson(file);
            Assert.Equal(new[] { "12 Garden Road", "5 Work Ave" }, new[] { parsed.HomeAddressStreet, parsed.BusinessAddressStreet });
        }

        [Fact]
        public void VCardReadsVersion30TypesAndFoldedQuotedPrintable()
        {
            vCardTool card = new vCardTool();
            // A 3.0 card with a group prefix, comma-separated TYPE lists and a soft line break
            // that joins "a=0D=0A" with "b" into "a\r\nb", followed by a second card.
            card.ParseString("BEGIN:VCARD\r\nVERSION:3.0\r\nitem1.TEL;TYPE=CELL,VOICE:139\r\n" +
                "NOTE;ENCODING=QUOTED-PRINTABLE;CHARSET=UTF-8:a=0D=0A=\r\nb\r\nEMAIL;TYPE=INTERNET,PREF:x@example.com\r\nEND:VCARD\r\nBEGIN:VCARD\r\nFN:Second\r\nEND:VCARD\r\n");
            Assert.Equal(PhoneNumberType_enum.Cellular | PhoneNumberType_enum.Voice, card.PhoneNumbers[0].NumberType);
            Assert.Equal("a\r\nb", card.NoteText);
            Assert.Equal(EmailAddressType_enum.Preferred | EmailAddressType_enum.Internet, card.EmailAddresses[0].EmailType);
            // The second card's FN does not reach this object.
            Assert.Null(card.FormattedName);
            // A card with no birthday gives DateTime.MinValue.
            Assert.Equal(DateTime.MinValue, card.BirthDate);
        }

        [Fact]
        public void BooksAndTheirReadingHistoryGoBackToThePhone()
        {
            string book = Path.Combine(phone, "files", "My Documents", "91Mobile", "Book", "Harbour Town.txt");
            string text = File.ReadAllText(book);
            BookSync sync = new BookSync(Device.Instance, tmp);
            Assert.True(sync.Export());
            Assert.Equal(text, File.ReadAllText(Path.Combine(tmp, "Books", "Harbour Town.txt")));
            // The RssNews folder is not exported.
            Assert.False(Directory.Exists(Path.Combine(tmp, "Books", "RssNews")));

            File.Delete(book);
            // Emptying reader.txt clears the history, so Import has to restore it.
            File.WriteAllText(Path.Combine(phone, "reader.txt"), string.Empty);
            Assert.True(sync.Import());
            Assert.Equal(text, File.ReadAllText(book));
            List<ReaderHistoryItem> history = PandaReader.GetHistory();
            Assert.Single(history);
            Assert.Equal("It was a quiet morning", history[0].Comment);
            Assert.Equal(12, history[0].Offset);
            Assert.Equal(new DateTime(2010, 3, 2, 22, 10, 0), history[0].DateTime);
            // The path is compared without regard to case, with its separators made backslashes.
            Assert.Equal(@"\my documents\91mobile\book\harbour town.txt", history[0].FileFullPath.Replace('/', '\\').ToLower());
        }

        [Fact]
        public void SyncManagerStopsWhenTheMainProgressIsCancelled()
        {
            SyncManager manager = new SyncManager(tmp);
            // Each sync gets its own subfolder under the manager's folder.
            manager.SyncList.Add(new ContactSync(Device.Instance, Path.Combine(tmp, "ItemContact")));
            manager.SyncList.Add(new BookSync(Device.Instance, Path.Combine(tmp, "ItemBook")));
            int sub = 0;
            bool? cancelled = null;
            manager.SyncSubProgress += (s, e) => sub++;
            // Every main progress event is cancelled.
            manager.SyncMainProgress += (s, e) => e.Cancel = true;
            manager.SyncMainCompleted += (s, e) => cancelled = e.IsCancel;

            // A cancelled export returns false and reports IsCancel.
            Assert.False(manager.Export());
            Assert.True(cancelled);
            // The contact sync ran to its end, with one sub-progress event per contact, and the
            // cancel then stopped the book sync, whose folder stays empty.
            Assert.Equal(Contact.GetContact().Count, sub);
            Assert.True(Directory.Exists(Path.Combine(tmp, "ItemContact", "Contact")));
            Assert.Empty(Directory.GetFiles(Path.Combine(tmp, "ItemBook", "Books")));
        }

        [Fact]
        public void LanguageManagerReadsAPackAndFallsBackToTheDefault()
        {
            string file = Path.Combine(tmp, "test.lang");
            // Lines starting with ';' are comments and the rest are key=value; a "\n" in a value
            // becomes Environment.NewLine.
            File.WriteAllText(file, "; comment\r\nMobileSyncGuide.Text.Send=Sent box\r\nTwo=a\\nb\r\n");
            LanguageManager language = new LanguageManager(file);
            Assert.Equal("Sent box", language.GetString("MobileSyncGuide.Text.Send", "x"));
            Assert.Equal("a" + Environment.NewLine + "b", language.GetString("Two", "x"));
            Assert.Equal("x", language.GetString("Missing", "x"));
            // A missing pack file makes every key fall back to its default.
            Assert.Equal("y", new LanguageManager(Path.Combine(tmp, "none.lang")).GetString("Two", "y"));
        }
    }
}
