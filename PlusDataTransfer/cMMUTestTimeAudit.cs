/*
 * Serializable audit copy of one test-time row: the row's own fields, plus the system user, PC
 * name and time of the audit entry.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cMMUTestTimeAudit
    {
        public int MMUTestTimeAuditId { get; set; }
        public int MMUTestTimeID { get; set; }
        public long ClientID { get; set; }
        /// <summary>
        /// Held as TimeSpan, not DateTime, so StartTime and EndTime carry no date part.
        /// </summary>
        public TimeSpan StartTime { get; set; }
        public TimeSpan EndTime { get; set; }
        public int Window { get; set; }
        public string Days { get; set; }
        public bool NoPrompt { get; set; }
        public bool Active { get; set; }
        public bool IsRandom { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        public string SystemUser { get; set; }
        public string PCName { get; set; }
        public DateTime AuditDT { get; set; }
    }
}
