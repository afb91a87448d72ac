/*
 * Serializable appointment record with its bay, status, service, begin and end times, note,
 * replacement code and the client's full name.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cAppointmentDR
    {
        public int AppointmentID { get; set; }
        public int AppointmentStatusID { get; set; }
        public int BayID { get; set; }
        /// <summary>
        /// ClientID, VehicleID and NewVehicleID are nullable, so an appointment can hold none of
        /// them.
        /// </summary>
        public long? ClientID { get; set; }
        public long? VehicleID { get; set; }
        public long? NewVehicleID { get; set; }
        public int ServiceID { get; set; }
        public DateTime BeginDT { get; set; }
        public DateTime EndDT { get; set; }
        public string Note { get; set; }
        public int ReplacementCodeID { get; set; }
        public string ClientFullName { get; set; }
    }
}
