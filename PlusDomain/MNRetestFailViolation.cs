/*
 * Describes a retest-fail violation by its key, the id of its event log and when it occurred; the
 * derived class links that event log plus related reports and log details.
 */
using System;
using System.Collections.Generic;
namespace PlusDomain
{
    [Serializable]
    public class MNRetestFailViolationDO
    {
        public int MNRetestFailViolationID { get; set; }
        public int EventLogId { get; set; }
        public DateTime ViolationDateTime { get; set; }
    }
    public class MNRetestFailViolation : MNRetestFailViolationDO
    {
        /// <summary>
        /// Both collections start empty; the EventLog reference stays null until assigned.
        /// </summary>
        public MNRetestFailViolation()
        {
            this.MNReports = new List<MNReport>();
            this.EventLogDetails = new List<PlusDomain.EventLogDetail>();
        }
        public virtual EventLog EventLog { get; set; }
        public virtual ICollection<MNReport> MNReports { get; set; }
        public virtual ICollection<EventLogDetail> EventLogDetails { get; set; }
     }
}
