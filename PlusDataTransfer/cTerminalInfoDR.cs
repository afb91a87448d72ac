/*
 * Pairs a PCID with a ForceFullSync flag; unset, they read 0 and false.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cTerminalInfoDR
    {
        public int PCID { get; set; }
        public bool ForceFullSync { get; set; }
    }
}
