/*
 * Records when a real-time MMU event was reported, keeping both IDs as longs and the report time.
 * The entity adds the related MMURealTimeEvent object.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain
{
    [Serializable]
    public class MMUEventReportedDO
    {
        #region Public Properties
        public long MMUEventReportedID { get; set; }
        public long MMURealTimeEventID { get; set; }
        public DateTime ReportedDate { get; set; }
        #endregion
    }
    public partial class MMUEventReported : MMUEventReportedDO
    {
        public virtual MMURealTimeEvent MMURealTimeEvent { get; set; }
    }
}
