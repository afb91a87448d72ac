/*
 * Lists the jurisdictions of the Provision company from the unified database as
 * OfflineJurisdictionDR rows, using a context that is disposed when the method returns.
 */
using System.Data.SqlClient;
using System;
using System.Collections.Generic;
using System.Linq;
using UnifiedDomain;
using PlusDomain;

using Scheduler = UnifiedDomain.Scheduler;
using Version = UnifiedDomain.Version;
using Microsoft.EntityFrameworkCore;

namespace UnifiedBusiness
{
    public class OfflineJurisdiction
    {
        public class OfflineJurisdictionDR
        {
            public int JurisdictionID;
            public string JurisdictionName;
            public bool OnlineRequired;
            public int StateRegionID;
            public bool CameraRequired;
        }     

        /// <summary>
        /// The offline settings of this company's jurisdictions (CompanyId 2, as GetLocationLocalRepository reads
        /// locations), keyed by the Plus jurisdiction id.
        /// </summary>
        public List<OfflineJurisdictionDR> GetJurisdictionds()
        {
            using (UnifiedContext uctx = new UnifiedContext("UnifiedContext"))
            {
                // The company filter runs in the database. The ToList before Select loads the
                // matching rows, so the int.Parse of OrgDatabaseId runs in memory. A jurisdiction
                // whose OrgDatabaseId is not numeric makes int.Parse throw, and the whole call
                // fails.
                return uctx.Jurisdictions.Where(j => j.CompanyId == (int)Enums.Company.Provision).ToList()
                    .Select(j => new OfflineJurisdictionDR()
                    {
                        JurisdictionID = int.Parse(j.JurisdictionExtended.OrgDatabaseId),
                        JurisdictionName = j.Name,
                        OnlineRequired = j.OnlineRequired,
                        StateRegionID = j.StateRegionId,
                        CameraRequired = j.CameraRequired
                    }).ToList();
            }
        }
    }
}
