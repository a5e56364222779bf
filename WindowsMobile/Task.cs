/*
 * Bridges phone tasks held by AgentStore under "tasks" and typed Task objects. TaskCollection is
 * one shared instance; GetAllTask turns each string-keyed record into a Task through the internal
 * constructor. A Task keeps flags as "1"/"0", enums as their integer text and dates through
 * AgentStore.GetDate and AgentStore.Date. Save rebuilds a whole record from the properties. A
 * positive id sends it to AgentStore.Update; otherwise it goes to AgentStore.Add, and the returned
 * id is kept so the next Save updates instead of adding again.
 */
using System;
using System.Collections.Generic;

namespace WindowsMobile
{
    /// <summary>The phone's tasks.</summary>
    public class TaskCollection
    {
        /// <summary>
        /// Created when the type is initialized; with the private constructor below, no other
        /// instance can exist.
        /// </summary>
        private static readonly TaskCollection instance = new TaskCollection();

        private TaskCollection()
        {
        }

        /// <summary>
        /// Returns the same object on every call.
        /// </summary>
        public static TaskCollection GetInstantiated()
        {
            return instance;
        }

        /// <summary>Every task on the phone.</summary>
        public List<Task> GetAllTask()
        {
            // A new list on every call, so changes to it never reach the store; only Task.Save
            // writes back.
            List<Task> list = new List<Task>();
            foreach (Dictionary<string, string> record in AgentStore.List("tasks", null, null))
                list.Add(new Task(record));
            return list;
        }
    }

    /// <summary>A task; Save writes a new one to the phone, or updates the one it was read as.</summary>
    public class Task
    {
        /// <summary>
        /// 0 marks a task that has not reached the phone yet; Save adds it then and updates it once
        /// the id is positive.
        /// </summary>
        private int id;
        /// <summary>
        /// Never null, because the Subject setter turns null into an empty string, so Save never
        /// writes a null subject.
        /// </summary>
        private string subject = string.Empty;
        private string body = string.Empty;
        /// <summary>
        /// Created once and exposed read-only; only its RecurrenceType is read and saved.
        /// </summary>
        private RecurrencePattern recurrencePattern = new RecurrencePattern();

        /// <summary>
        /// A new task starts with Normal importance, null dates and false flags.
        /// </summary>
        public Task()
        {
            Importance = OlImportance.olImportanceNormal;
        }

        internal Task(Dictionary<string, string> record)
        {
            // A record without a usable id gives 0, so saving such a task adds a new record.
            id = AgentStore.GetInt(record, "id", 0);
            Subject = AgentStore.Get(record, "Subject");
            Body = AgentStore.Get(record, "Body");
            StartDate = AgentStore.GetDate(record, "StartDate");
            DueDate = AgentStore.GetDate(record, "DueDate");
            ReminderTime = AgentStore.GetDate(record, "ReminderTime");
            // Only the exact text "1" reads as true; "0", "true" or a missing key all give false.
            IsRecurring = AgentStore.Get(record, "IsRecurring") == "1";
            // A missing value gives 0, olRecursDaily. An integer with no member, such as 4, still
            // casts and keeps its number.
            recurrencePattern.RecurrenceType = (RecurrenceType)AgentStore.GetInt(record, "RecurrenceType", 0);
            ReminderSet = AgentStore.Get(record, "ReminderSet") == "1";
            Complete = AgentStore.Get(record, "Complete") == "1";
            Sensitivity = (OlSensitivity)AgentStore.GetInt(record, "Sensitivity", 0);
            // When absent, Importance falls back to 1 (Normal), but Sensitivity above falls back
            // to 0 (olNormal).
            Importance = (OlImportance)AgentStore.GetInt(record, "Importance", (int)OlImportance.olImportanceNormal);
        }

        public string Subject
        {
            get { return subject; }
            set { subject = value ?? string.Empty; }
        }

        public string Body
        {
            get { return body; }
            set { body = value ?? string.Empty; }
        }

        public DateTime? StartDate { get; set; }

        public DateTime? DueDate { get; set; }

        public DateTime? ReminderTime { get; set; }

        public bool IsRecurring { get; set; }

        public bool ReminderSet { get; set; }

        public bool Complete { get; set; }

        public RecurrencePattern RecurrencePattern
        {
            get { return recurrencePattern; }
        }

        public OlSensitivity Sensitivity { get; set; }

        public OlImportance Importance { get; set; }

        /// <summary>Writes the task to the phone.</summary>
        public void Save()
        {
            Dictionary<string, string> record = new Dictionary<string, string>();
            // The id key is written only for a task that already exists, which is how Update can
            // tell which record to change.
            if (id > 0)
                record["id"] = id.ToString();
            record["Subject"] = Subject;
            record["Body"] = Body;
            record["StartDate"] = AgentStore.Date(StartDate);
            record["DueDate"] = AgentStore.Date(DueDate);
            record["ReminderTime"] = AgentStore.Date(ReminderTime);
            record["IsRecurring"] = IsRecurring ? "1" : "0";
            // Written as its integer, e.g. olRecursYearly is saved as "5", the form the
            // constructor reads back.
            record["RecurrenceType"] = ((int)recurrencePattern.RecurrenceType).ToString();
            record["ReminderSet"] = ReminderSet ? "1" : "0";
            record["Complete"] = Complete ? "1" : "0";
            record["Sensitivity"] = ((int)Sensitivity).ToString();
            record["Importance"] = ((int)Importance).ToString();
            if (id > 0)
            {
                AgentStore.Update("tasks", record);
            }
            else
            {
                List<int> ids = AgentStore.Add("tasks", new List<Dictionary<string, string>> { record });
                // The id is kept only when exactly one id comes back; otherwise it stays 0 and the
                // next Save adds the task again.
                if (ids.Count == 1)
                    id = ids[0];
            }
        }
    }

    /// <summary>How a recurring task repeats.</summary>
    public class RecurrencePattern
    {
        public RecurrenceType RecurrenceType { get; set; }
    }

    /// <summary>POOM's recurrence types.</summary>
    public enum RecurrenceType
    {
        olRecursDaily = 0,
        olRecursWeekly = 1,
        olRecursMonthly = 2,
        olRecursMonthNth = 3,
        olRecursYearly = 5,
        olRecursYearNth = 6
    }

    /// <summary>POOM's sensitivity values.</summary>
    public enum OlSensitivity
    {
        olNormal = 0,
        olPersonal = 1,
        olPrivate = 2,
        olConfidential = 3
    }

    /// <summary>POOM's importance values.</summary>
    public enum OlImportance
    {
        olImportanceLow = 0,
        olImportanceNormal = 1,
        olImportanceHigh = 2
    }
}
