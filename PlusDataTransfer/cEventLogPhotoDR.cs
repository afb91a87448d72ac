/*
 * One event with its time, description and value, and a file path.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cEventLogPhotoDR
    {
        public DateTime EvtDt { get; set; }
        public string EvtDesc { get; set; }
        public string EvtVal { get; set; }
        public string FilePath { get; set; }
    }
}
