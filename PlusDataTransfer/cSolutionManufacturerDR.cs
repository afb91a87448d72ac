/*
 * Serializable manufacturer row with DryGas and WetBath flags, active flag and audit fields.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cSolutionManufacturerDR
    {
        public int SolutionManufacturerID { get; set; }
        public string ManufacturerName { get; set; }
        /// <summary>
        /// Separate bools, so both flags can be true at once.
        /// </summary>
        public bool DryGas { get; set; }
        public bool WetBath { get; set; }
        public bool Active { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
    }
}
