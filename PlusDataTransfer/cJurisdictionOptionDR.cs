/*
 * Pairs a jurisdiction ID with a client type ID.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cJurisdictionOptionDR
    {
        public int JurisdictionID { get; set; }
        public int ClientTypeId { get; set; }
    }
}
