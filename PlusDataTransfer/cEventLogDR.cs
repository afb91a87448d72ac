/*
 * Header values of one event log file: unit, relay and camera serials, vehicle, location and
 * appointment, service and next service dates, mileage and event count, technician details, client
 * name, comments and flags such as tampering.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cEventLogDR
    {
        public string FileName { get; set; }
        public string SerialNumber { get; set; }
        public string RelayNum { get; set; }
        public string CameraSerial { get; set; }
        public long VehicleID { get; set; }
        public int LocationID { get; set; }
        public int AppointmentID { get; set; }
        public int EventlogServiceID { get; set; }
        /// <summary>
        /// ServiceDate and NextServiceDate are non-nullable, so an unset one reads as
        /// DateTime.MinValue.
        /// </summary>
        public DateTime ServiceDate { get; set; }
        public DateTime NextServiceDate { get; set; }
        public int Mileage { get; set; }
        public int EventCount { get; set; }
        public string TransactionType { get; set; }
        public string ReportType { get; set; }
        public string Technician { get; set; }
        public int TechNum { get; set; }
        public string SPCode { get; set; }
        public string Client_FName { get; set; }
        public string Client_LName { get; set; }
        public string Comments { get; set; }
        /// <summary>
        /// Ccomments is its own field, separate from Comments above.
        /// </summary>
        public string Ccomments { get; set; }
        public bool DifferentClient { get; set; }
        public bool IncludeSwapOut { get; set; }
        public bool NoComm { get; set; }
        public bool Tampering { get; set; }
        public string TamperingComments { get; set; }
    }
}
