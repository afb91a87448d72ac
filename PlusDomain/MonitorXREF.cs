/*
 * Extends MonitorXREFDO with references to a related Region and a related WebUser.
 */
using PlusCommon;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain
{
    public partial class MonitorXREF : MonitorXREFDO
    {
        public virtual Region Region { get; set; }
        public virtual WebUser WebUser { get; set; }
    }
}
