/*
 * Holds a repair reason with its description and language. RepairReason adds the Language
 * reference plus collections of per-language texts and unit ship details.
 */
using System;

namespace PlusDomain
{
    /// <summary>
    /// RepairReason Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class RepairReasonDO
    {
        public int RepairReasonID { get; set; }
        public string Description { get; set; }
        public int LanguageID { get; set; }
    }

    /// <summary>
    /// RepairReason Domain Object, used for data entry.
    /// </summary>
    public class RepairReason : RepairReasonDO
    {
        /// <summary>
        /// Both collections start empty, so a new RepairReason can take related rows without null
        /// checks.
        /// </summary>
        public RepairReason()
        {
            this.RepairReasonLanguages = new System.Collections.Generic.List<RepairReasonLanguage>();
            this.UnitShipDetails = new System.Collections.Generic.List<UnitShipDetail>();
        }

        public virtual Language Language { get; set; }
        public virtual System.Collections.Generic.ICollection<RepairReasonLanguage> RepairReasonLanguages { get; set; }
        public virtual System.Collections.Generic.ICollection<UnitShipDetail> UnitShipDetails { get; set; }
    }
}
