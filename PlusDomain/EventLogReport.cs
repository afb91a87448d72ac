/*
 * Declares an event log report row with a name, log codes text, a byte type and an optional byte
 * order, plus a Language navigation property.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class EventLogReportDO
    {
        public int EventLogReportID { get; set; }

        public string ReportName { get; set; }

        public string LogCodes { get; set; }

        public byte EventLogReportType { get; set; }

        public byte? OrderID { get; set; }

        public int LanguageID { get; set; }
    }

    public class EventLogReport : EventLogReportDO
    {
        public virtual Language Language { get; set; }
    }
}
