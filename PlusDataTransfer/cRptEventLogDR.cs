/*
 * Serializable header row for an event-log report: device serials, client name and photo file,
 * firmware text, service and log dates, mileage and event counts.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cRptEventLogDR
    {
        public string serialnumber { get; set; }
        public string relayserial { get; set; }
        public string FirstName { get; set; }
        public string MidName { get; set; }
        public string LastName { get; set; }
        public string ClientPhotoFile { get; set; }
        public string FirmwareDisplayDescription { get; set; }
        /// <summary>
        /// ServiceDate, LogBeginDt and LogEndDt are strings, so the row holds them as given, with
        /// no parsing.
        /// </summary>
        public string ServiceDate { get; set; }
        public string LogBeginDt { get; set; }
        public string LogEndDt { get; set; }
        public int Mileage { get; set; }
        public int MilesSinceLastMonitor { get; set; }
        public string OverDaysBetweenStarts { get; set; }
        public int EngineStarts { get; set; }
        public int TotalEvents { get; set; }
        public int TotalTests { get; set; }
        public int TotalWarns { get; set; }
        public int TotalFails { get; set; }
        public int TotalViolations { get; set; }
    }
}
