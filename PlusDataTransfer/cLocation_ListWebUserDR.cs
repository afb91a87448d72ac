/*
 * A location ID and name with its jurisdiction ID.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cLocation_ListWebUserDR
    {
        public int LocationID { get; set; }
        public string Name { get; set; }
        public int JurisdictionID { get; set; }
    }
}
