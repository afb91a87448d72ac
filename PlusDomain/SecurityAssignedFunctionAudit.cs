namespace PlusDomain
{
	public partial class SecurityAssignedFunctionAudit: SecurityAssignedFunctionAuditDO
	{
	}
}
