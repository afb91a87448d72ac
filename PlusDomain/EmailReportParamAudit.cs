/*
 * Declares an audit row for email report parameters. It holds the old and new parameter id, value
 * and enabled flag side by side, with an audit type string and time. The entity class adds no
 * members.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class EmailReportParamAuditDO
    {
        public int EmailReportParamAuditId { get; set; }

        public int? EmailReportParamId { get; set; }

        public int? EmailReportId { get; set; }

        public int? OldReportParamId { get; set; }

        public int? NewReportParamId { get; set; }

        public string OldParamValue { get; set; }

        public string NewReportParamValue { get; set; }

        public bool? OldEnabled { get; set; }

        public bool? NewEnabled { get; set; }

        public string AuditType { get; set; }

        public DateTime AuditDt { get; set; }

    }

    public class EmailReportParamAudit : EmailReportParamAuditDO
    {
    }
}
