/*
 * Serializable appointment list row. Unlike cAppointmentDR, its NewVehicleID is not nullable, and
 * it carries the current device serial.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cAppointmentListDR
    {
        public int AppointmentID { get; set; }
        public int BayID { get; set; }
        public long NewVehicleID { get; set; }
        public int ServiceID { get; set; }
        public DateTime BeginDT { get; set; }
        public string Note { get; set; }
        public string DeviceSerialCur { get; set; }
    }
}
