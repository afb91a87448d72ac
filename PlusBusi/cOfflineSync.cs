using System;
using System.Collections.Generic;
using System.Linq;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>The snapshots of clients' vehicles a location's offline clients keep.</summary>
    [Serializable]
    public class cOfflineSync : cPlusBusiBase
    {
        public cOfflineSync() { }

        public cOfflineSync(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        /// <summary>
        /// One page (iReturnSize rows after vehicle iLastRecord) of the location's vehicles changed
        /// in the sync window (or only iClientID's when above 0), each with its client's fields.
        /// </summary>
        public virtual List<cOfflineSnapshotDR> GetOfflineSnapshot(DateTime dBeginSyncDT, DateTime dEndSyncDT, LocationID iLocationID, int iLastRecord, int iReturnSize, long iClientID)
        {
            int iLocation = (int)iLocationID;
            List<Vehicle> oVehicles = RepoJur().Vehicles
                .Where(v => v.Client.LocationID == iLocation && v.VehicleID > iLastRecord
                    && (iClientID > 0 ? v.ClientID == iClientID : v.ModDT >= dBeginSyncDT && v.ModDT <= dEndSyncDT))
                .OrderBy(v => v.VehicleID).Take(iReturnSize).ToList();
            List<cOfflineSnapshotDR> oList = new List<cOfflineSnapshotDR>();
            foreach (Vehicle oVehicle in oVehicles)
            {
                cOfflineSnapshotDR oDR = new cOfflineSnapshotDR();
                CopyFields(RepoJur().Clients.FirstOrDefault(c => c.ClientID == oVehicle.ClientID), oDR);
                CopyFields(oVehicle, oDR);
                oList.Add(oDR);
            }
            return oList;
        }
    }
}
