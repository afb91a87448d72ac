/*
 * Holds one unit row: ID, serial, type and status IDs, a recall flag and a separate Serial_Prefix
 * string.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cUnit_ListDR
    {
        public int UnitId { get; set; }
        public string Serial { get; set; }
        public int UnitTypeID { get; set; }
        public int UnitStatusID { get; set; }
        public bool Recall { get; set; }
        public string Serial_Prefix { get; set; }
    }
}
