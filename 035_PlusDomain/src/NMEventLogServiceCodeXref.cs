using PlusCommon;
using System.ComponentModel.DataAnnotations;
using System.Data.Objects;
using System.Xml.Serialization;
using System.Data.Objects.DataClasses;
using System.Xml.Schema;


namespace PlusDomain
{
    public partial class NMEventLogServiceCodeXref
    {
        #region Navigation Properties
        /// <summary>
        /// Navigation from the cross-reference to the event log service it maps.
        /// </summary>
        public virtual EventLogService EventLogService { get; set; }
        #endregion 
    }
}
