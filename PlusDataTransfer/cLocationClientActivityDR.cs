/*
 * One client activity at a location from a start time: client name, service and appointment status
 * descriptions, event log and invoice IDs, serial, and violation and monitor counts.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cLocationClientActivityDR
    {
        public int LocationID { get; set; }
        public DateTime BeginDT { get; set; }
        public long ClientID { get; set; }
        public string ClientName { get; set; }
        public string ServiceDescription { get; set; }
        public string AppointmentStatusDescription { get; set; }
        public int EventlogID { get; set; }
        public int InvoiceID { get; set; }
        public string Serial { get; set; }
        public int ViolationCount { get; set; }
        public int MonitorCount { get; set; }
    }
}
