/*
 * Holds two decimal values, JurSpecD1 and JurSpecD2, and nothing else.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cClientVehicleVerifyDR
    {
        public decimal JurSpecD1 { get; set; }
        public decimal JurSpecD2 { get; set; }
    }
}
