/*
 * Extends AZToReportDO with a virtual EventLog reference, which a derived type can override.
 */
namespace PlusDomain
{
    public partial class AZToReport : AZToReportDO
    {
        public virtual EventLog EventLog { get; set; }
    }
}
