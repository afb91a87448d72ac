/*
 * Serializable fields of PhotoTamperLog.
 */
namespace PlusDomain
{
    using System;
    using System.ComponentModel.DataAnnotations;
    
    [Serializable]
    public partial class PhotoTamperLogDO
    {
        public int PhotoTamperLogID { get; set; }
        /// <summary>
        /// ClientID is a long. JurisdictionID, RegionID and AddBy are ints that read 0 until set.
        /// </summary>
        public long ClientID { get; set; }
        public int JurisdictionID { get; set; }
        public int RegionID { get; set; }
        /// <summary>
        /// These five ids are nullable, so each may be absent. Check HasValue before reading
        /// .Value.
        /// </summary>
        public Nullable<int> EventLogDetailID { get; set; }
        public Nullable<int> EventLogRealTimeID { get; set; }
        public Nullable<int> TaskRunDetailID { get; set; }
        public Nullable<int> JurReportID { get; set; }
        public Nullable<int> JurReportDetailID { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDate { get; set; }
    }
}
