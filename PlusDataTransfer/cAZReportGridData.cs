/*
 * Serializable row of an AZ report grid: the report and its event log entry, the client's id and
 * name, the report type, and the send, service and add dates.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cAZReportGridData
    {
        public int AZReportID { get; set; }
        public int EventLogID { get; set; }
        public long ClientID { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string ReportType { get; set; }
        public DateTime SendDt { get; set; }
        public DateTime ServiceDt { get; set; }
        public DateTime AddDt { get; set; }
    }
}
