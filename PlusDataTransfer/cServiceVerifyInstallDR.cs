/*
 * Serializable result row with client, serial, int status, installed vehicle ID and available
 * vehicle IDs.
 */
using System;
using System.Collections.Generic;

namespace PlusDataTransfer
{
    [Serializable]
    public class cServiceVerifyInstallDR
    {
        public long ClientID { get; set; }
        public string Serial { get; set; }
        public int Status { get; set; }
        public long InstalledVehicleID { get; set; }
        /// <summary>
        /// Null until a list is assigned.
        /// </summary>
        public List<long> AvailableVehicleIDs { get; set; }
    }
}
