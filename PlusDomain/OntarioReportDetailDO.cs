/*
 * Flat row tying one report to an event type and a status, with an optional EventLogDetailID that
 * may be null.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class OntarioReportDetailDO
	{
        public int OntarioReportDetailID { get; set; }
        public int OntarioReportID { get; set; }
        public int OntarioEventTypeID { get; set; }
        public int? EventLogDetailID { get; set; }
        public int OntarioReportStatusID { get; set; }
	}
}
