using UnifiedRepository;
using System.Data.SqlClient;
using System;
using UnifiedDomain;
using PlusDomain;

using Scheduler = UnifiedDomain.Scheduler;
using Version = UnifiedDomain.Version;
using System.Data.Entity;

namespace UnifiedBusiness
{
    /// <summary>
    /// This is the data shape for a jurisdiction's offline settings. It is plain fields with no
    /// behaviour.
    /// </summary>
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
    }
}
