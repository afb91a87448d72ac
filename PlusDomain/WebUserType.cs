/*
 * Extends WebUserTypeDO with WebUsers and WebUserTypeSecurityGroupAssignXrefs collections. The
 * constructor starts both empty, so callers can Add straight away.
 */
using System.Collections.Generic;

namespace PlusDomain
{
    public partial class WebUserType : WebUserTypeDO
    {
        public WebUserType()
        {
            this.WebUsers = new List<WebUser>();
            this.WebUserTypeSecurityGroupAssignXrefs = new List<WebUserTypeSecurityGroupAssignXref>();
        }
    
        public virtual ICollection<WebUser> WebUsers { get; set; }
        public virtual ICollection<WebUserTypeSecurityGroupAssignXref> WebUserTypeSecurityGroupAssignXrefs { get; set; }
    }
}
