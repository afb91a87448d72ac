using System;

namespace PlusDomain
{
    /// <summary>
    /// uvw_EventLogDetail Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class uvw_EventLogDetailDO
    {
        public int EventlogDetailID { get; set; }
        public int EventlogID { get; set; }
        public System.DateTime EvtDT { get; set; }
        /// <summary>
        /// EvtVal is a nullable float, so an event may have no value.
        /// </summary>
        public Nullable<float> EvtVal { get; set; }
        public int EventLogCodeID { get; set; }
    }

    /// <summary>
    /// uvw_EventLogDetail Domain Object, used for data entry.
    /// </summary>
    public class uvw_EventLogDetail : uvw_EventLogDetailDO
    {
        public virtual EventLogDetail EventLogDetail { get; set; }
        public virtual EventLog EventLog { get; set; }
        public virtual EventLogCode EventLogCode { get; set; }
    }
}
