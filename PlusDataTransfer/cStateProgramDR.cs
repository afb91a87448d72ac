/*
 * Serializable program type available for a conviction state, with description and default flag.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cStateProgramDR
    {
        public int ConvictionStateID { get; set; }
        public int ProgramTypeID { get; set; }
        public string Description { get; set; }
        public bool IsDefault { get; set; }
    }
}
