/*
 * Values for inserting one DHSMV report: the event log, client and vehicle it concerns, its report
 * type and text, a VIN, and approved and update flags.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cDHSMVData_InsertDR
    {
        public int EventLogID { get; set; }
        public long ClientID { get; set; }
        public long VehicleID { get; set; }
        public int DHSMVReportTypeID { get; set; }
        public string RptText { get; set; }
        public bool Approved { get; set; }
        public bool IsUpdate { get; set; }
        public string VIN { get; set; }
    }
}
