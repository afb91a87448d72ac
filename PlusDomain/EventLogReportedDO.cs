/*
 * Flat record tied to one event log entry, with a report date and server task ID that may both be
 * null.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class EventLogReportedDO
	{
        public int EventLogReportedID { get; set; }
        public int EventLogID { get; set; }
        public DateTime? ReportedDate { get; set; }
        public int? ServerTaskID { get; set; }
	}
}
