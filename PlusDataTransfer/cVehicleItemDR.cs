/*
 * Carries a single ConvictionStateID, which reads 0 when unset.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cVehicleItemDR
    {
        public int ConvictionStateID { get; set; }
    }
}
