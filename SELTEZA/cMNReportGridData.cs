/*
 * Holds one row of MN report search results: report and event log IDs, client name, event time and
 * report type.
 */
using System;

namespace SELTEZA
{
    public class cMNReportGridData
    {
        // * Used for search MN report

        public int     MNReportID            { get; set; }
        public long    ClientID      { get; set; }
        public int     EventlogID { get; set; }
        public string   FirstName     { get; set; }
        public string   LastName      { get; set; }
        /// <summary>
        /// Stored as given, with no time zone conversion.
        /// </summary>
        public DateTime EventDT       { get; set; }
        public string   ReportType    { get; set; }
    }
}
