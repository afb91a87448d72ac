/*
 * Serializable row of one appointment's vehicle, balance, paid-to and next-visit dates, and
 * program flags and IDs.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cNewInvoiceDataDR
    {
        public int AppointmentID { get; set; }
        public long VehicleID { get; set; }
        /// <summary>
        /// PrevBal, PaidToDT, ProgEOPEligibleDate, MonitorDiscount, ProtPlan, Indigent and
        /// ProgramTypeID match cOfflineSnapshotDR in name and type, so values copy across directly.
        /// </summary>
        public decimal PrevBal { get; set; }
        public DateTime PaidToDT { get; set; }
        public DateTime NextMonitorDate { get; set; }
        public DateTime NextAppointmentDT { get; set; }
        public string ServiceDescription { get; set; }
        public int NextAppointmentID { get; set; }
        public DateTime ProgEOPEligibleDate { get; set; }
        public int MonitorDiscount { get; set; }
        public bool ProtPlan { get; set; }
        public int HomeLocationID { get; set; }
        public bool Indigent { get; set; }
        public int ProgramTypeID { get; set; }
        public bool Indian { get; set; }
    }
}
