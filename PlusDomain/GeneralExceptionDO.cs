using System;

namespace PlusDomain
{
    /// <summary>
    /// GeneralException Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class GeneralExceptionDO
    {
        /// <summary>
        /// Note the date column is AddDate, not AddDT as in other objects.
        /// </summary>
        public int ExceptionId { get; set; }
        public string Description { get; set; }
        /// <summary>
        /// Links each exception to the application that raised it.
        /// </summary>
        public int GARNORENApplicationID { get; set; }
        public string Source { get; set; }
        public string FileName { get; set; }
        public string FunctionName { get; set; }
        public string Notes { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDate { get; set; }
    }

    /// <summary>
    /// GeneralException Domain Object, used for data entry.
    /// </summary>
    public class GeneralException : GeneralExceptionDO
    {
        public virtual WebUser WebUser { get; set; }
        public virtual GARNORENApplication GARNORENApplication { get; set; }
    }
}
