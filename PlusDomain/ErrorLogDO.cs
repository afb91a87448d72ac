/*
 * Holds one error log entry and fills in its derived fields before it is stored. UpdateErrorLog
 * sets the file name, clears a non-positive user id and truncates long messages. It also
 * overwrites AddBy, ModBy, AddDT and ModDT, so any values set on them earlier are replaced.
 */
using System;
using PlusCommon;

namespace PlusDomain
{
    /// <summary>
    /// ErrorLog Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class ErrorLogDO
    {
        public const int k_ErrorMessageLenMax = 1000;
        public const int k_ErrorStringLenMax = 2000;

        public int ErrorLogID { get; set; }
        public int SourceID { get; set; }
        public int? WebUserID { get; set; }
        public int? LocationID { get; set; }
        public int? PCID { get; set; }
        public System.DateTime ErrorDT { get; set; }
        public string ErrorMessage { get; set; }
        public string ErrorString { get; set; }
        public string FileName { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public System.DateTime ModDT { get; set; }

        /// <summary>
        /// SET UP ALL THE NEEDED DEFAULT FIELDS FOR THE ERROR LOG TABLE
        /// </summary>
        public void UpdateErrorLog(string sFileName)
        {
            this.FileName = sFileName;
            // A null id fails the lifted comparison, so the HasValue test covers that case. Zero
            // or negative ids, such as 0, also become null.
            if (this.WebUserID <= 0 || !this.WebUserID.HasValue)
            {
                this.WebUserID = null;
            }
            // ErrorMessage must not be null here, since Length is read directly. A 1,500-character
            // message is cut to k_ErrorMessageLenMax, which is 1,000.
            if (this.ErrorMessage.Length > k_ErrorMessageLenMax)
            {
                this.ErrorMessage = this.ErrorMessage.Truncate(k_ErrorMessageLenMax);
            }
            // With no user, the entry is attributed to id 1. The same user and timestamp go to the
            // modify columns, so both pairs match when the entry is created.
            this.AddBy = this.WebUserID.HasValue ? this.WebUserID.Value : 1;
            this.ModBy = this.AddBy;
            this.AddDT = DateTime.Now;
            this.ModDT = this.AddDT;
        }

    }

    /// <summary>
    /// ErrorLog Domain Object, used for data entry.
    /// </summary>
    public class ErrorLog : ErrorLogDO
    {
        public virtual WebUser WebUser { get; set; }
        public virtual Location Location { get; set; }
        public virtual WebUser WebUser1 { get; set; }
        public virtual WebUser WebUser2 { get; set; }
    }
}
