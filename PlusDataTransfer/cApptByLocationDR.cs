/*
 * Serializable booked appointment at a location, with its bay, status, service description and
 * begin and end times; cAppointmentCreationInfo lists these.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cApptByLocationDR
    {
        public int AppointmentID { get; set; }
        public DateTime BeginDT { get; set; }
        public DateTime EndDT { get; set; }
        public string ServiceDesc { get; set; }
        public int BayID { get; set; }
        public int AppointmentStatusID { get; set; }
    }
}
