using System;

namespace PlusDomain
{
    /// <summary>
    /// AZReportType Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class AZReportTypeDO
    {
        /// <summary>
        /// The key is EventlogServiceID, so each report type is tied to one event-log service.
        /// </summary>
        public int EventlogServiceID { get; set; }
        public string Description { get; set; }
        public string Code { get; set; }
    }

    /// <summary>
    /// AZReportType Domain Object, used for data entry.
    /// </summary>
    public class AZReportType : AZReportTypeDO
    {
        public virtual EventLogService EventLogService { get; set; }
    }
}
