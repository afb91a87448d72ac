/*
 * One serializable row of per-event data, linking an event code and time to its file, record,
 * event-log entries and client.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cMDEventDR
    {
        public int MDEventRecordID { get; set; }
        public int MDFileID { get; set; }
        public int RecordID { get; set; }
        public int EventlogID { get; set; }
        public int EventlogDetailID { get; set; }
        public long ClientID { get; set; }
        public int MDEventCode { get; set; }
        public DateTime EventDT { get; set; }
        /// <summary>
        /// Decimal keeps the reading's digits exactly, without binary floating-point rounding.
        /// </summary>
        public decimal BAC { get; set; }
        public string Comment { get; set; }
        public int NewMDEventRecordID { get; set; }
        public int ReportedBrACID { get; set; }
    }
}
