/*
 * Values for a client's header: web user type, image URL, AlsoInOtherJurs text, total install
 * days, RCCPayInfo text, balance, last login message and ReportingAgencyStatus.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cClientHeaderInfo
    {
        public int WebUserTypeID { get; set; }
        public string ClientImageURL { get; set; }
        public string AlsoInOtherJurs { get; set; }
        public int TotalInstallDays { get; set; }
        public string RCCPayInfo { get; set; }
        /// <summary>
        /// decimal keeps the amount exact, with no binary rounding.
        /// </summary>
        public decimal Balance { get; set; }
        public string LastLoginDateMessage { get; set; }
        public string ReportingAgencyStatus { get; set; }
    }
}
