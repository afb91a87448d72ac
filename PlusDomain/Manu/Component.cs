/*
 * Extends ComponentDO with a RepairCodes collection that the constructor starts as an empty list.
 */
using System.Collections.Generic;

namespace PlusDomain.Manu
{
    public partial class Component : ComponentDO
    {
        public Component()
        {
            this.RepairCodes = new List<RepairCode>();
        }
    
        public virtual ICollection<RepairCode> RepairCodes { get; set; }
    }
}
