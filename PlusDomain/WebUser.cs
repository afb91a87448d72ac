/*
 * Declares WebUser, which inherits all behaviour from WebUserDO and adds nothing.
 */
namespace PlusDomain
{
    public class WebUser : WebUserDO
    {
    }
}
