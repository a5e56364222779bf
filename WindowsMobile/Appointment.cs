/*
 * Reads the phone's calendar: GetAllAppointment asks AgentStore for the records of the
 * "appointments" store and wraps each one in an Appointment. The Appointment constructor copies
 * the record's four values out once.
 */
using System;
using System.Collections.Generic;

namespace WindowsMobile
{
    /// <summary>The phone's calendar.</summary>
    public class AppointmentCollection
    {
        /// <summary>
        /// Created when the class is first used; the private constructor makes this the only
        /// instance, which GetInstantiated returns.
        /// </summary>
        private static readonly AppointmentCollection instance = new AppointmentCollection();

        private AppointmentCollection()
        {
        }

        public static AppointmentCollection GetInstantiated()
        {
            return instance;
        }

        /// <summary>Every appointment on the phone.</summary>
        public List<Appointment> GetAllAppointment()
        {
            // A new list on each call, in the order the store gives its records.
            List<Appointment> list = new List<Appointment>();
            foreach (Dictionary<string, string> record in AgentStore.List("appointments", null, null))
                list.Add(new Appointment(record));
            return list;
        }
    }

    /// <summary>An appointment of the phone's calendar.</summary>
    public class Appointment
    {
        internal Appointment(Dictionary<string, string> record)
        {
            Subject = AgentStore.Get(record, "Subject");
            Location = AgentStore.Get(record, "Location");
            Start = AgentStore.GetDate(record, "Start");
            End = AgentStore.GetDate(record, "End");
        }

        public string Subject { get; private set; }

        public string Location { get; private set; }

        public DateTime? Start { get; private set; }

        public DateTime? End { get; private set; }
    }
}
