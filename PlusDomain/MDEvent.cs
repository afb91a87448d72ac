/*
 * Serializable event record for one file row, with an optional code, time and BAC reading that can
 * be linked to an event log and a detail row.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class MDEventDO
    {
        public int MDEventRecordID { get; set; }
        public int? MDFileID { get; set; }
        public int? RecordID { get; set; }
        public int? EventlogID { get; set; }
        public long? EventlogDetailID { get; set; }
        public long? ClientID { get; set; }
        public string MDEventCode { get; set; }
        public DateTime? EventDT { get; set; }
        /// <summary>
        /// A null BAC means no reading is stored, which is not the same as a reading of 0.
        /// </summary>
        public decimal? BAC { get; set; }
        public string Comment { get; set; }
        public int? NewMDEventRecordID { get; set; }
        public int? ReportedBrACID { get; set; }
    }

    public class MDEvent : MDEventDO
    {
    }
}
