using System;
using PlusBusiCommon;
using PlusCommon;

namespace PlusBusi
{
    /// <summary>Reports sent by e-mail or fax; the jurisdictions add their own.</summary>
    [Serializable]
    public class cEmailReport : cPlusBusiBase
    {
        public cEmailReport() { }

        public cEmailReport(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }
    }

    /// <summary>A row of the instant event-log e-mail report.</summary>
    public class cEmailReport_InstantEventLog_Result
    {
    }
}
