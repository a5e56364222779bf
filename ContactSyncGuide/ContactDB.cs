namespace ContactSyncGuide
{
    using Mono.Data.Sqlite;
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Globalization;
    using System.IO;

    /// <summary>
    /// The iPhone's address book, read from copies of its AddressBook.sqlitedb (people, their
    /// phones, e-mails, addresses and home pages) and AddressBookImages.sqlitedb (photos).
    /// </summary>
    public class ContactDB
    {
        private string addressBookDb;
        private string imagesDb;

        /// <summary>
        /// imagesDb may be empty or missing; the contacts then have no photos.
        /// </summary>
        public ContactDB(string addressBookDb, string imagesDb)
        {
            this.addressBookDb = addressBookDb;
            this.imagesDb = imagesDb;
        }

        /// <summary>
        /// Every person in ROWID order, with properties and photos. callback (may be null) gets
        /// each person as it is completed.
        /// </summary>
        public List<ContactPerson> GetPersonDTOList(LoadContactProgressCallback callback)
        {
            List<ContactPerson> personList = new List<ContactPerson>();
            Dictionary<long, ContactPerson> persons = new Dictionary<long, ContactPerson>();
            using (SqliteConnection conn = Open(this.addressBookDb))
            {
                using (SqliteCommand cmd = new SqliteCommand("SELECT ROWID, First, Last, Prefix, Suffix, Nickname, Organization, JobTitle, Note, Birthday FROM ABPerson ORDER BY ROWID", conn))
                using (SqliteDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        ContactPerson person = new ContactPerson();
                        person.FirstName = GetString(reader, 1);
                        person.LastName = GetString(reader, 2);
                        person.Prefix = GetString(reader, 3);
                        person.Suffix = GetString(reader, 4);
                        person.NickName = GetString(reader, 5);
                        person.Organization = GetString(reader, 6);
                        person.JobTitle = GetString(reader, 7);
                        person.Note = GetString(reader, 8);
                        person.Birthday = ToDate(GetString(reader, 9));
                        persons[Convert.ToInt64(reader.GetValue(0))] = person;
                        personList.Add(person);
                    }
                }
                // The parts of each address, by the multi-value that holds it.
                Dictionary<long, AddressDTO> addresses = new Dictionary<long, AddressDTO>();
                using (SqliteCommand cmd = new SqliteCommand("SELECT e.parent_id, k.value, e.value FROM ABMultiValueEntry e JOIN ABMultiValueEntryKey k ON k.ROWID = e.key", conn))
                using (SqliteDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        long parent = Convert.ToInt64(reader.GetValue(0));
                        AddressDTO address;
                        if (!addresses.TryGetValue(parent, out address))
                        {
                            address = new AddressDTO();
                            addresses.Add(parent, address);
                        }
                        address.SetPart(GetString(reader, 1), GetString(reader, 2));
                    }
                }
                using (SqliteCommand cmd = new SqliteCommand("SELECT m.UID, m.record_id, m.property, l.value, m.value FROM ABMultiValue m LEFT JOIN ABMultiValueLabel l ON l.ROWID = m.label ORDER BY m.record_id, m.identifier, m.UID", conn))
                using (SqliteDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        ContactPerson person;
                        if (!persons.TryGetValue(Convert.ToInt64(reader.GetValue(1)), out person))
                        {
                            continue;
                        }
                        PropertyDTO property = new PropertyDTO();
                        property.Property = (PropertyTypes)Convert.ToInt32(reader.GetValue(2));
                        property.LabelKey = GetString(reader, 3);
                        if (property.Property == PropertyTypes.Address)
                        {
                            AddressDTO address;
                            addresses.TryGetValue(Convert.ToInt64(reader.GetValue(0)), out address);
                            property.Value = address;
                        }
                        else
                        {
                            property.Value = GetString(reader, 4);
                        }
                        person.PropertyList.Add(property);
                    }
                }
            }
            if (!string.IsNullOrEmpty(this.imagesDb) && File.Exists(this.imagesDb))
            {
                this.ReadPhotos(persons);
            }
            for (int i = 0; i < personList.Count; i++)
            {
                if (callback != null)
                {
                    callback(i + 1, personList.Count, personList[i].ToString());
                }
            }
            return personList;
        }

        /// <summary>
        /// ABImage rows: format is a PhotoFormats value, data the encoded image. Rows that do not
        /// decode are skipped.
        /// </summary>
        private void ReadPhotos(Dictionary<long, ContactPerson> persons)
        {
            using (SqliteConnection conn = Open(this.imagesDb))
            using (SqliteCommand cmd = new SqliteCommand("SELECT record_id, format, data FROM ABImage", conn))
            using (SqliteDataReader reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    ContactPerson person;
                    byte[] data = reader.GetValue(2) as byte[];
                    if (!persons.TryGetValue(Convert.ToInt64(reader.GetValue(0)), out person) || data == null)
                    {
                        continue;
                    }
                    PhotoDTO photo = PhotoDTO.FromBytes(data);
                    if (photo == null)
                    {
                        continue;
                    }
                    switch ((PhotoFormats)Convert.ToInt32(reader.GetValue(1)))
                    {
                        case PhotoFormats.THUMBNAIL:
                            person.Photo_Thumbnail = photo;
                            break;

                        case PhotoFormats.MEDIUM:
                            person.Photo = photo;
                            break;

                        case PhotoFormats.ORIGINAL:
                            person.Phote_Src = photo;
                            break;
                    }
                }
            }
        }

        private static SqliteConnection Open(string file)
        {
            if (string.IsNullOrEmpty(file) || !File.Exists(file))
            {
                throw new FileNotFoundException("The address book was not found.", file);
            }
            SqliteConnection conn = new SqliteConnection("Data Source=" + file + ";Version=3");
            conn.Open();
            return conn;
        }

        private static string GetString(SqliteDataReader reader, int index)
        {
            return reader.IsDBNull(index) ? null : Convert.ToString(reader.GetValue(index), CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// A date stored as seconds since 2001-01-01 00:00 UTC, or null.
        /// </summary>
        private static DateTime? ToDate(string seconds)
        {
            double value;
            if (string.IsNullOrEmpty(seconds) || !double.TryParse(seconds, NumberStyles.Float, CultureInfo.InvariantCulture, out value))
            {
                return null;
            }
            return new DateTime(2001, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(value);
        }
    }

    /// <summary>
    /// A person of the address book. ToString gives the name shown and used for the file name.
    /// </summary>
    public class ContactPerson
    {
        private List<PropertyDTO> propertyList = new List<PropertyDTO>();

        public string FirstName { get; set; }

        public string LastName { get; set; }

        public string Prefix { get; set; }

        public string Suffix { get; set; }

        public string NickName { get; set; }

        public string Organization { get; set; }

        public string JobTitle { get; set; }

        public string Note { get; set; }

        public DateTime? Birthday { get; set; }

        /// <summary>
        /// Phones, e-mails, addresses, home pages and dates, in the address book's order.
        /// </summary>
        public List<PropertyDTO> PropertyList
        {
            get { return this.propertyList; }
        }

        /// <summary>
        /// The medium-size photo (PhotoFormats.MEDIUM).
        /// </summary>
        public PhotoDTO Photo { get; set; }

        /// <summary>
        /// The original photo (PhotoFormats.ORIGINAL).
        /// </summary>
        public PhotoDTO Phote_Src { get; set; }

        public PhotoDTO Photo_Thumbnail { get; set; }

        /// <summary>
        /// The properties of one type under one label, e.g. the phones labelled "_$!&lt;Mobile&gt;!$_".
        /// </summary>
        public List<PropertyDTO> GetPropertyByType(PropertyTypes type, string label)
        {
            return this.propertyList.FindAll(p => p.Property == type && p.LabelKey == label);
        }

        /// <summary>
        /// Last and first name; the organization when both are empty.
        /// </summary>
        public override string ToString()
        {
            string name = ((this.LastName ?? string.Empty) + " " + (this.FirstName ?? string.Empty)).Trim();
            return name.Length > 0 ? name : (this.Organization ?? string.Empty);
        }
    }

    /// <summary>
    /// One multi-value of a person: its type, its label (a system label such as
    /// "_$!&lt;Home&gt;!$_" or the user's own) and its value, an AddressDTO for addresses and text
    /// otherwise.
    /// </summary>
    public class PropertyDTO
    {
        public PropertyTypes Property { get; set; }

        public string LabelKey { get; set; }

        public object Value { get; set; }

        public override string ToString()
        {
            return this.Value == null ? string.Empty : this.Value.ToString();
        }
    }

    /// <summary>
    /// The parts of an address (ABMultiValueEntry keys Street, City, State, ZIP, Country,
    /// CountryCode).
    /// </summary>
    public class AddressDTO
    {
        public string Street { get; set; }

        public string City { get; set; }

        public string State { get; set; }

        public string Zip { get; set; }

        public string Country { get; set; }

        public string CountryCode { get; set; }

        internal void SetPart(string key, string value)
        {
            switch ((key ?? string.Empty).ToLowerInvariant())
            {
                case "street":
                    this.Street = value;
                    break;

                case "city":
                    this.City = value;
                    break;

                case "state":
                    this.State = value;
                    break;

                case "zip":
                    this.Zip = value;
                    break;

                case "country":
                    this.Country = value;
                    break;

                case "countrycode":
                    this.CountryCode = value;
                    break;
            }
        }
    }

    /// <summary>
    /// A photo of a person.
    /// </summary>
    public class PhotoDTO
    {
        public Image Data { get; set; }

        /// <summary>
        /// The photo encoded in data, or null when it does not decode.
        /// </summary>
        internal static PhotoDTO FromBytes(byte[] data)
        {
            try
            {
                using (MemoryStream stream = new MemoryStream(data))
                using (Image image = Image.FromStream(stream))
                {
                    PhotoDTO photo = new PhotoDTO();
                    photo.Data = new Bitmap(image);
                    return photo;
                }
            }
            catch (ArgumentException)
            {
                return null;
            }
        }
    }
}
