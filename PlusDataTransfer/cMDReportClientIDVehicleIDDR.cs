/*
 * Serializable pair of a long ClientID and a long VehicleID, with no other data.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cMDReportClientIDVehicleIDDR
    {
        public long ClientID { get; set; }
        public long VehicleID { get; set; }
    }
}
