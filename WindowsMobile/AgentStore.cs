/*
 * Builds store requests for the phone agent and parses its replies, where each record is a set of
 * string fields. List, Add and Update write the store name and request data with ByteWriter, send
 * it through Device.Instance.Command.Invoke, and read the answer with ByteReader. A null or empty
 * answer gives an empty result. Records are written as a field count followed by key and value
 * pairs, and read back into dictionaries that ignore key case. The Get helpers turn missing or
 * unparsable fields into empty strings, defaults or null, and dates travel as invariant-culture
 * text.
 */
using System;
using System.Collections.Generic;
using System.Globalization;

namespace WindowsMobile
{
    /// <summary>
    /// The agent's stores of records (name/value texts): contacts, tasks, appointments, apps,
    /// reader history, processes, windows, SMS folders and messages, and the device's own information.
    /// </summary>
    internal static class AgentStore
    {
        /// <summary>
        /// GetDate and Date both use this exact pattern, so dates written by one are read back by
        /// the other.
        /// </summary>
        internal const string DateFormat = "yyyy-MM-dd HH:mm:ss";

        /// <summary>The records of a store; with a key, only those whose field equals value.</summary>
        internal static List<Dictionary<string, string>> List(string store, string key, string value)
        {
            ByteWriter w = new ByteWriter();
            w.Write(store);
            // Empty key and value are sent when no filter is wanted; the three strings always go
            // in this order.
            w.Write(key ?? string.Empty);
            w.Write(value ?? string.Empty);
            List<Dictionary<string, string>> list = new List<Dictionary<string, string>>();
            byte[] answer = Device.Instance.Command.Invoke(Function.LIST, w.Buffer);
            if (answer == null || answer.Length == 0)
                return list;
            ByteReader r = new ByteReader(ref answer);
            // The answer starts with a record count, followed by that many records in the layout
            // Read expects.
            int count = r.ReadInt32();
            for (int i = 0; i < count; i++)
                list.Add(Read(r));
            return list;
        }

        /// <summary>Adds records; the ids they got, or an empty list when the phone is not there.</summary>
        internal static List<int> Add(string store, List<Dictionary<string, string>> records)
        {
            ByteWriter w = new ByteWriter();
            w.Write(store);
            w.Write(records.Count);
            foreach (Dictionary<string, string> record in records)
                Write(w, record);
            List<int> ids = new List<int>();
            byte[] answer = Device.Instance.Command.Invoke(Function.ADD, w.Buffer);
            if (answer == null || answer.Length == 0)
                return ids;
            ByteReader r = new ByteReader(ref answer);
            // The answer is a count followed by that many integer ids.
            int count = r.ReadInt32();
            for (int i = 0; i < count; i++)
                ids.Add(r.ReadInt32());
            return ids;
        }

        internal static bool Update(string store, Dictionary<string, string> record)
        {
            ByteWriter w = new ByteWriter();
            w.Write(store);
            Write(w, record);
            byte[] answer = Device.Instance.Command.Invoke(Function.UPDATE, w.Buffer);
            // At least four bytes are needed before the result flag is read; a shorter answer
            // counts as failure.
            return answer != null && answer.Length >= 4 && new ByteReader(ref answer).ReadBoolean();
        }

        internal static void Write(ByteWriter w, Dictionary<string, string> record)
        {
            w.Write(record.Count);
            foreach (KeyValuePair<string, string> field in record)
            {
                w.Write(field.Key);
                w.Write(field.Value);
            }
        }

        internal static Dictionary<string, string> Read(ByteReader r)
        {
            // Field names are matched without case, so "appname" finds "AppName". A repeated name
            // keeps the last value read.
            Dictionary<string, string> record = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            int count = r.ReadInt32();
            for (int i = 0; i < count; i++)
                record[r.ReadString()] = r.ReadString();
            return record;
        }

        internal static string Get(Dictionary<string, string> record, string key)
        {
            string value;
            // A null record, a missing key or a null value all give an empty string.
            return record != null && record.TryGetValue(key, out value) && value != null ? value : string.Empty;
        }

        internal static int GetInt(Dictionary<string, string> record, string key, int missing)
        {
            int n;
            // Parsing uses the invariant culture, and an empty or non-numeric field gives missing.
            return int.TryParse(Get(record, key), NumberStyles.Integer, CultureInfo.InvariantCulture, out n) ? n : missing;
        }

        internal static DateTime? GetDate(Dictionary<string, string> record, string key)
        {
            DateTime t;
            // Anything not exactly in DateFormat gives null.
            if (DateTime.TryParseExact(Get(record, key), DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, out t))
                return t;
            return null;
        }

        internal static string Date(DateTime? value)
        {
            return value.HasValue ? value.Value.ToString(DateFormat, CultureInfo.InvariantCulture) : string.Empty;
        }

        /// <summary>A 4-byte id of a message or folder.</summary>
        internal static byte[] Id(string id)
        {
            int n;
            // An id that does not parse leaves n at 0, so zero is sent. BitConverter writes the
            // bytes in the machine's byte order.
            int.TryParse(id, out n);
            return BitConverter.GetBytes(n);
        }
    }
}
