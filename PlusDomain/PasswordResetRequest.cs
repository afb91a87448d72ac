/*
 * Adds a virtual WebUser reference to the PasswordResetRequestDO fields.
 */
namespace PlusDomain
{
    public partial class PasswordResetRequest : PasswordResetRequestDO
    {
        public virtual WebUser WebUser { get; set; }
    }
}
