/*
 * Serializable snapshot of one appointment: status, bay, vehicle, service with its description,
 * start and end times, and a note.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cOfflineAppointmentSnapshotDR
    {
        public int AppointmentID { get; set; }
        public int AppointmentStatusID { get; set; }
        public int BayID { get; set; }
        public long VehicleID { get; set; }
        /// <summary>
        /// Holds a second vehicle ID beside VehicleID; both are long.
        /// </summary>
        public long NewVehicleID { get; set; }
        public int ServiceID { get; set; }
        public string ServiceDesc { get; set; }
        public DateTime BeginDT { get; set; }
        public DateTime EndDT { get; set; }
        public string Note { get; set; }
    }
}
