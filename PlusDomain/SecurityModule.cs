/*
 * Extends SecurityModuleDO with a SecurityFunctions collection that the constructor starts as an
 * empty list.
 */
using System.Collections.Generic;

namespace PlusDomain
{
    public partial class SecurityModule : SecurityModuleDO
    {
        public SecurityModule()
        {
            SecurityFunctions = new List<SecurityFunction>();
        }

        public virtual ICollection<SecurityFunction> SecurityFunctions { get; set; }
    }
}
