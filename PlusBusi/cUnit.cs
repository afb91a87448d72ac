/*
 * Covers the unit record and the installs in a vehicle. cUnit looks up a unit type through
 * cUnitMgr on the jurisdiction connection. cInstall reads a vehicle's install rows from the
 * jurisdiction repository and copies each one into a cInstallDR for callers.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>A unit (handset, relay, camera) and its firmware, as a service records it.</summary>
    [Serializable]
    public class cUnit : cPlusBusiBase
    {
        public cUnit() { }

        public cUnit(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public int UnitID { get; set; }
        public string Serial { get; set; }
        public int FirmwareRevisionID { get; set; }

        public cUnitType GetUnitTypeByUnitTypeID(int iUnitTypeID, int iWebUserID)
        {
            // Passes the lookup to cUnitMgr, using this object's configuration and the
            // jurisdiction's connection string.
            return new PlusDataMgr.cUnitMgr(ConfigInfo(), GetConnectionStringJur()).GetUnitTypeByUnitTypeID(iUnitTypeID);
        }
    }

    /// <summary>The units installed in a vehicle.</summary>
    [Serializable]
    public class cInstall : cPlusBusiBase
    {
        public cInstall() { }

        public cInstall(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        /// <summary>Every install of the vehicle, removed ones too.</summary>
        public List<cInstallDR> GetAllVehicleInstalls(long iVehicleID)
        {
            List<cInstallDR> oList = new List<cInstallDR>();
            // ToList runs the query once before the loop; a vehicle with no installs gives an
            // empty list, not null.
            foreach (Install oInstall in RepoJur().Installs.Where(x => x.VehicleID == iVehicleID).ToList())
            {
                cInstallDR oDR = new cInstallDR();
                // Each entity is copied into a new transfer object, so callers never hold the
                // repository's own instances.
                CopyFields(oInstall, oDR);
                oList.Add(oDR);
            }
            return oList;
        }
    }
}
