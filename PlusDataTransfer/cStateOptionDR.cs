/*
 * Serializable option setting available for a conviction state, with description and default flag.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cStateOptionDR
    {
        public int ConvictionStateID { get; set; }
        public int OptionSettingID { get; set; }
        public string Description { get; set; }
        public bool IsDefault { get; set; }
    }
}
