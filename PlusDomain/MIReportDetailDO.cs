/*
 * Serializable fields of MIReportDetail.
 */
namespace PlusDomain
{
    using System;
    
    [Serializable]
    public partial class MIReportDetailDO
    {
        public int MIReportDetailID { get; set; }
        public int MIReportID { get; set; }
        public int MIEventTypeID { get; set; }
        /// <summary>
        /// The four nullable ids may be absent, while MIReportID and MIEventTypeID always hold a
        /// value, 0 on a new instance.
        /// </summary>
        public Nullable<int> EventlogDetailID { get; set; }
        public Nullable<int> LockoutID { get; set; }
        public bool AnnualOnly { get; set; }
        public Nullable<int> MIMissedAptViolationID { get; set; }
        public Nullable<int> MIThirdMissedAptViolationID { get; set; }
        /// <summary>
        /// Both tamper times stay null until set.
        /// </summary>
        public Nullable<System.DateTime> TamperDT { get; set; }
        public Nullable<System.DateTime> TamperSentDT { get; set; }
    }
}
