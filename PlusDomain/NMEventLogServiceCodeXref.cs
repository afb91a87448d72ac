/*
 * Gives the NMEventLogServiceCodeXref partial class a reference to its related EventLogService;
 * this part declares no base type.
 */
using PlusCommon;
using System.ComponentModel.DataAnnotations;
using System.Xml.Serialization;
using System.Xml.Schema;


namespace PlusDomain
{
    public partial class NMEventLogServiceCodeXref
    {
        #region Navigation Properties
        public virtual EventLogService EventLogService { get; set; }
        #endregion 
    }
}
