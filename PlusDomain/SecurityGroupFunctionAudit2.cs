namespace PlusDomain
{
    public partial class SecurityGroupFunctionAudit2 : SecurityGroupFunctionAudit2DO
    {
    }
}
