/*
 * Holds a unit type ID with its description and a stored IsCamera flag.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cUnit_RegionUnitTypeBrandServiceXrefDR
    {
        public int UnitTypeID { get; set; }
        public string Description { get; set; }
        public bool IsCamera { get; set; }
    }
}
