/*
 * Serializable fields of TaskRunDetail.
 */
namespace PlusDomain.Sched
{
    using System;
    
    [Serializable]
    public partial class TaskRunDetailDO
    {
        public int TaskRunDetailID { get; set; }
        /// <summary>
        /// The create and send log ids are both nullable, so a row may have either, both or
        /// neither.
        /// </summary>
        public Nullable<int> TaskRunLogCreateID { get; set; }
        public Nullable<int> TaskRunLogSendID { get; set; }
        /// <summary>
        /// Non-nullable, unlike the other ids after TaskRunDetailID. It reads 0 until set.
        /// </summary>
        public int TaskRunDetailStatusID { get; set; }
        public Nullable<int> TaskRunRecordTypeID { get; set; }
        public Nullable<System.DateTime> SentDate { get; set; }
        public Nullable<System.DateTime> DetailDate { get; set; }
        public Nullable<int> JurisdictionID { get; set; }
        public Nullable<int> CompanyID { get; set; }
        public Nullable<int> RegionID { get; set; }
        public Nullable<long> ClientID { get; set; }
        public string EntityType { get; set; }
        /// <summary>
        /// A string rather than a number, so it is compared as text.
        /// </summary>
        public string EntityTypeID { get; set; }
        public string ReportText { get; set; }
        public Nullable<int> ReturnErrorID { get; set; }
        public string Notes { get; set; }
        public Nullable<System.DateTime> ModDate { get; set; }
        public Nullable<int> ModUserid { get; set; }
    
        /// <summary>
        /// Kept as a string, so any id format fits.
        /// </summary>
        public string ExternalRecordID { get; set; }
    }
}
