using System;
using PlusBusiCommon;
using PlusCommon;

namespace PlusBusi
{
    /// <summary>A system message a technician confirmed while offline, kept for sending.</summary>
    [Serializable]
    public class cSystemMessage : cPlusBusiBase
    {
        public cSystemMessage() { }

        public cSystemMessage(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public int SystemMessageID { get; set; }
    }
}
