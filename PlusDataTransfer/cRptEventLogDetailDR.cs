/*
 * Serializable line of an event-log report: time, description, value, code, alert and photo.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cRptEventLogDetailDR
    {
        public string EvtDT { get; set; }
        public string EvtDesc { get; set; }
        public string EvtVal { get; set; }
        public int EventLogCodeID { get; set; }
        /// <summary>
        /// Starts at -1, not 0, when not set.
        /// </summary>
        public int AlertEventLogCodeID { get; set; } = -1;
        public string Alert { get; set; }
        public string PhotoFile { get; set; }
    }
}
