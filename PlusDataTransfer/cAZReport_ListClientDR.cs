/*
 * Serializable row for one AZ report of a client: its ids, its send date and its status text.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cAZReport_ListClientDR
    {
        public int AZReportID { get; set; }
        public int EventLogID { get; set; }
        public DateTime SendDt { get; set; }
        public string ReportStatus { get; set; }
    }
}
