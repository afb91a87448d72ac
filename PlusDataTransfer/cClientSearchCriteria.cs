/*
 * Search criteria for clients; a jurisdiction ID is the only value carried.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cClientSearchCriteria
    {
        public int JurisdictionID { get; set; }
    }
}
