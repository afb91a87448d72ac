/*
 * Declares a violation row naming a vehicle by its long id and a violation date. The entity adds a
 * Vehicle link and two collections, MNReports and EventLogDetails. The constructor creates both
 * empty, so they can be filled or enumerated on a new instance without null checks.
 */
using System;
using System.Collections.Generic;

namespace PlusDomain
{
    [Serializable]
    public class MNRetestRefused3In7ViolationDO
    {
        public int MNRetestRefused3In7ViolationID { get; set; }

        public long VehicleId { get; set; }

        public DateTime ViolationDate { get; set; }
    }

    public class MNRetestRefused3In7Violation : MNRetestRefused3In7ViolationDO
    {
        public MNRetestRefused3In7Violation()
        {
            this.MNReports = new List<MNReport>();
            this.EventLogDetails = new List<EventLogDetail>();
        }

        public virtual ICollection<MNReport> MNReports { get; set; }

        public virtual Vehicle Vehicle { get; set; }

        public virtual ICollection<EventLogDetail> EventLogDetails { get; set; }
    }
}
