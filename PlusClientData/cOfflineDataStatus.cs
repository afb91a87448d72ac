using System;
using PlusDomain;

namespace PlusClientData {
    /// <summary>One row of the offline data status list: a location, how much of it is kept offline and when it was last updated.</summary>
    public class cOfflineDataStatus {
        public cOfflineDataStatus(IClientData oClientData, LocationID iLocationID, JurisdictionID iJurisdictionID, string sName) {
            LocationID = iLocationID;
            JurID = iJurisdictionID;
            DisplayName = sName;
            int iCount = oClientData.GetDataLocation(iLocationID, iJurisdictionID).LoadSnapshotsList().Count;
            DateTime dtSync = oClientData.GetSettingsLocation(iLocationID).LastSyncDT;
            Status = iCount + " vehicles";
            LastUpdated = dtSync == DateTime.MinValue ? "" : dtSync.ToString("g");
        }

        public LocationID LocationID { get; }
        public JurisdictionID JurID { get; }
        public string DisplayName { get; }
        public string Status { get; }
        public string LastUpdated { get; }
        /// <summary>Ticked in the list: the location is to be updated.</summary>
        public bool Update { get; set; }
    }
}
