/*
 * Serializable normal hours of one bay on the day given by DayID, with the start and end times
 * held as DateTime values.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cBayNormalHourDR
    {
        public int BayID { get; set; }
        public string Description { get; set; }
        public DateTime StartTime { get; set; }
        public DateTime EndTime { get; set; }
        public int DayID { get; set; }
    }
}
