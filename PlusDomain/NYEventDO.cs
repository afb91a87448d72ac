/*
 * Holds a serializable pair of a numeric ID and its description text. The partial NYEvent subclass
 * inherits both properties unchanged and adds nothing else.
 */
using PlusCommon;
using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain
{
    /// <summary>
    /// Lookup of New York event descriptions.
    /// </summary>
    [Serializable]
    public class NYEventDO
    {
        #region Public Properties
        public int NYEventID { get; set; }
        public string Description { get; set; }
        #endregion
    }
    public partial class NYEvent : NYEventDO
    {
    }
}
