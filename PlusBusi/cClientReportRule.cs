using System;
using PlusBusiCommon;
using PlusCommon;

namespace PlusBusi
{
    /// <summary>Which event table a report rule's event comes from.</summary>
    public enum eLogType
    {
        EventLogDetail,
        EventLogRealTime,
    }

    /// <summary>
    /// A client report rule: reports a tamper event (from an event-log detail or a real-time
    /// event) to the jurisdiction. Each kind of unit has its own rule.
    /// </summary>
    [Serializable]
    public abstract class cClientReportRule : cPlusBusiBase
    {
        protected cClientReportRule() { }

        protected cClientReportRule(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public abstract eLogType LogType { get; set; }
        public abstract int? EventLogID { get; set; }
        public abstract long EventLogDetailID { get; set; }
        public abstract long EventLogRealTimeID { get; set; }
        public abstract long JurisdictionID { get; set; }
        public abstract long VehicleID { get; set; }
        public abstract long ClientID { get; set; }
        public abstract int EventJurID { get; set; }

        public abstract bool GenerateELDetailTamperReport(int iWebUserID);
        public abstract bool GenerateELDetailTamperReport(int iWebUserID, out string sErrMsg);
        public abstract bool GenerateELRealTimeTamperReport(int iWebUserID);
        public abstract bool GenerateELRealTimeTamperReport(int iWebUserID, out string sErrMsg);
    }
}
