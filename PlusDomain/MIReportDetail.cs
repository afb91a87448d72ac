/*
 * Adds six virtual references named after the ids in MIReportDetailDO. A reference and its id are
 * separate properties, so setting one does not change the other.
 */
namespace PlusDomain
{
    public partial class MIReportDetail : MIReportDetailDO
    {
        public virtual EventLogDetail EventLogDetail { get; set; }
        public virtual Lockout Lockout { get; set; }
        public virtual MIEventType MIEventType { get; set; }
        public virtual MIMissedAptViolation MIMissedAptViolation { get; set; }
        public virtual MIReport MIReport { get; set; }
        public virtual MIThirdMissedAptViolation MIThirdMissedAptViolation { get; set; }
    }
}
