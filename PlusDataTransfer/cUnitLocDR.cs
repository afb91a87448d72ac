/*
 * Links a unit Serial to a LocationID and a UnitStatusID, nothing more.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cUnitLocDR
    {
        public string Serial { get; set; }
        public int LocationID { get; set; }
        public int UnitStatusID { get; set; }
    }
}
