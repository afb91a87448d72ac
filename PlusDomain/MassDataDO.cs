/*
 * Defines one detail line of a Tennessee report: the report, its event type, an optional event log
 * detail and an optional event time. The entity exposes all three related objects.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class TennesseeReportDetailDO
    {
        #region Public Properties
        public int TennesseeReportDetailID { get; set; }
        public int TennesseeReportID { get; set; }
        public int TennesseeEventTypeID { get; set; }
        /// <summary>
        /// EventLogDetailID and EvtDT are nullable, so a detail line may have neither one.
        /// </summary>
        public int? EventLogDetailID { get; set; }
        public DateTime? EvtDT { get; set; }
        #endregion
    }

    public partial class TennesseeReportDetail : TennesseeReportDetailDO
    {
        public virtual EventLogDetail EventLogDetail {get;set;}
        public virtual TennesseeEventType TennesseeEventType {get;set;}
        public virtual TennesseeReport TennesseeReport {get;set;}
    }
}
