/*
 * Serializable grid row for one event sent on DateSent, giving serial, event time, sequence
 * number, code, reading text and an int Exception value.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cNMEventGridData
    {
        public int NMEventID { get; set; }
        public int EventLogID { get; set; }
        public DateTime DateSent { get; set; }
        public string SerialNum { get; set; }
        public DateTime EventTime { get; set; }
        public int EventSequenceNumber { get; set; }
        public int EventCode { get; set; }
        public string EventReading { get; set; }
        public int Exception { get; set; }
    }
}
