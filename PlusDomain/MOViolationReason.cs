/*
 * Extends MOViolationReasonDO with an MOClientCases collection, which the constructor starts as an
 * empty list.
 */
using System.Collections.Generic;

namespace PlusDomain
{
    public partial class MOViolationReason : MOViolationReasonDO
    {
        public MOViolationReason()
        {
            this.MOClientCases = new List<MOClientCase>();
        }
    
        public virtual ICollection<MOClientCase> MOClientCases { get; set; }
    }
}
