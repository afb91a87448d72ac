using System;

namespace PlusDomain
{
    [Serializable]
    public class DHSMVReportDO
    {
        public int DHSMVReportID { get; set; }
        public int? EventLogID { get; set; }
        public int DHSMVReportTypeID { get; set; }
        public short? DHSMVReturnCodeID { get; set; }
        public string RptFile { get; set; }
        public string RptText { get; set; }
    }

    public class DHSMVReport : DHSMVReportDO
    {
        public virtual DHSMVReturnCode DHSMVReturnCode { get; set; }
        public virtual EventLog EventLog { get; set; }
    }
}
