using System;

namespace PlusDomain.Sched
{
    /// <summary>
    /// JurisdictionServerTaskXref Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class JurisdictionServerTaskXrefDO
    {
        /// <summary>
        /// Pairs one jurisdiction with one server task; together the two IDs identify the link.
        /// </summary>
        public int JurisdictionId { get; set; }
        public int ServerTaskId { get; set; }
    }

    /// <summary>
    /// JurisdictionServerTaskXref Domain Object, used for data entry.
    /// </summary>
    public class JurisdictionServerTaskXref : JurisdictionServerTaskXrefDO
    {
        public virtual ServerTask ServerTask { get; set; }
        public virtual Jurisdiction Jurisdiction { get; set; }
    }
}
