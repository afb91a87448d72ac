/*
 * Event log row, split into a serializable DO holding the logged columns and an entity subclass
 * that adds navigations to its vehicle and to the SC reports raised from it. SCReport's copying
 * constructor reads this entity's IDs, service, date, serial and Vehicle to fill a new report.
 */
using System;
using System.Collections.Generic;

namespace PlusDomain
{
    [Serializable]
    public class EventLogDO
    {
        public int EventlogID { get; set; }
        public long? VehicleID { get; set; }
        public int? EventLogServiceID { get; set; }
        public int LocationID { get; set; }
        public string TransactionType { get; set; }
        public string SerialNumber { get; set; }
        public DateTime? ServiceDate { get; set; }
        public int EventCount { get; set; }
        public string Client_FName { get; set; }
        public string Client_LName { get; set; }
        public string Comments { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
    }

    public class EventLog : EventLogDO
    {
        public EventLog()
        {
            // The list starts empty, so reports can be added to a new log without a null check.
            SCReports = new List<SCReport>();
        }
        public virtual Vehicle Vehicle { get; set; }
        public virtual ICollection<SCReport> SCReports { get; set; }
    }
}
