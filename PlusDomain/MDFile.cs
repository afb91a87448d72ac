/*
 * Extends MDFileDO with MDClients and MDEvents collections. The constructor starts both as empty
 * lists, which a setter can still replace.
 */
using System.Collections.Generic;

namespace PlusDomain
{
    public partial class MDFile : MDFileDO
    {
        public MDFile()
        {
            this.MDClients = new List<MDClient>();
            this.MDEvents = new List<MDEvent>();
        }
    
        public virtual ICollection<MDClient> MDClients { get; set; }
        public virtual ICollection<MDEvent> MDEvents { get; set; }
    }
}
