/*
 * Adds a virtual COReport reference to the audit fields of COReportAuditDO.
 */
namespace PlusDomain
{
    public partial class COReportAudit : COReportAuditDO
    {
        public virtual COReport COReport { get; set; }
    }
}
