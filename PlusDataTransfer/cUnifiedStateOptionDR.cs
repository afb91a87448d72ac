/*
 * Holds one option choice: its ID, the setting ID it belongs to, its text and a default flag.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cUnifiedStateOptionDR
    {
        public int UnifiedStateOptionID { get; set; }
        public int UnifiedUnitOptionSettingID { get; set; }
        public string Description { get; set; }
        public bool IsDefault { get; set; }
    }
}
