/*
 * Serializable holder for a COReportID, a ModBy id and ModDt time, previous and new string values,
 * and a comment.
 */
namespace PlusDomain
{ 
    using System;
    
    [Serializable]
    public partial class COReportAuditDO
    {
        public int COReportID { get; set; }
        public int ModBy { get; set; }
        public System.DateTime ModDt { get; set; }
        public string PrevValue { get; set; }
        public string NewValue { get; set; }
        public string Comment { get; set; }
    }
}
