/*
 * Serializable link of a report to a report type and service, with copy count, description and
 * report file.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cReportXREF_OfflineListDR
    {
        public int ReportID { get; set; }
        public int ReportTypeID { get; set; }
        public int ServiceID { get; set; }
        public short Copies { get; set; }
        public string Description { get; set; }
        public string RptFile { get; set; }
    }
}
