/*
 * Carries the shared base data sent to clients: a build timestamp, event descriptions keyed by
 * code id in sorted order, and jurisdiction records. The constructor creates both collections
 * empty.
 */
using System;
using System.Collections.Generic;
using static UnifiedBusiness.OfflineJurisdiction;

namespace UnifiedLocalRepositoryWebService
{
    public class UnifiedBaseLocalRepository
    {
        public UnifiedBaseLocalRepository()
        {
            EventDescriptions = new SortedDictionary<int, string>();
            Jurisdictions = new List<OfflineJurisdictionDR>();
        }

        public DateTime TimeStamp { get; set; }
        public SortedDictionary<int, string> EventDescriptions { get; set; }
        public List<OfflineJurisdictionDR> Jurisdictions { get; set; }
    }
}
