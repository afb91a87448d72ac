/*
 * Record of a unit installed in a vehicle, where a null InstDate or RemDate means that date is not
 * stored. The entity half adds the Unit and Vehicle navigations.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class InstallDO
    {
        public int InstallID { get; set; }
        public long? VehicleID { get; set; }
        public int UnitID { get; set; }
        public DateTime? InstDate { get; set; }
        public DateTime? RemDate { get; set; }
    }

    public class Install : InstallDO
    {
        public virtual Unit Unit { get; set; }
        public virtual Vehicle Vehicle { get; set; }
    }
}
