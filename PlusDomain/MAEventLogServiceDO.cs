/*
 * Defines a serializable lookup row holding a numeric ID and its description text. The partial
 * MAEventLogService subclass inherits both properties and adds no members.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain
{
    /// <summary>
    /// Lookup of event log services for MA.
    /// </summary>
    [Serializable]
    public class MAEventLogServiceDO
    {
        #region Public Properties
        public int EventLogServiceID { get; set; }
        public string Description { get; set; }
        #endregion
    }
    public partial class MAEventLogService : MAEventLogServiceDO
    {
    }
}
