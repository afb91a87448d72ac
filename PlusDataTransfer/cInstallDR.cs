/*
 * A serial installed on a vehicle, with install type and unit IDs, the install date and a nullable
 * RemDate.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cInstallDR
    {
        public long VehicleID { get; set; }
        public string Serial { get; set; }
        public int InstallTypeID { get; set; }
        public int UnitID { get; set; }
        public DateTime? RemDate { get; set; }
        public DateTime InstDate { get; set; }
    }
}
