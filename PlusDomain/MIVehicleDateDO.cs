/*
 * Declares a vehicle date row with optional client and vehicle ids and an install flag. It holds
 * its date as text in DateString, not as DateTime, and links to Client and Vehicle.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class MIVehicleDateDO
    {
        public int MIVehicleDateID { get; set; }

        public long? ClientID { get; set; }

        public long? VehicleID { get; set; }

        public bool? InstallFlag { get; set; }

        public string DateString { get; set; }

        public DateTime? AddDT { get; set; }
    }

    public class MIVehicleDate : MIVehicleDateDO
    {
        // Referenced Tables
        public virtual Client Client { get; set; }

        public virtual Vehicle Vehicle { get; set; }
    }
}
