/*
 * Links a web user to an optional client and an optional region. Validate adds no rules, so the
 * only declared checks are in the nested metadata class. That class requires the two int ids and
 * leaves ClientID and RegionID optional.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace PlusDomain
{
    /// <summary>
    /// MonitorXREF Data Object, used for data update.
    /// </summary>
    [Serializable()]
    [MetadataType(typeof(MonitorXREFDO.MonitorXREFMetaData))]
    public class MonitorXREFDO : IValidatableObject
    {
        /// <summary>
        /// Returns a new empty list on every call. Because the method is virtual, a subclass can
        /// override it to add object-level rules.
        /// </summary>
        public virtual IEnumerable<ValidationResult> Validate(ValidationContext validationContext)
        {
            List<ValidationResult> list = new List<ValidationResult>();
            return list;
        }

        public int MonitorXREFID { get; set; }
        public int WebUserID { get; set; }
        public Nullable<long> ClientID { get; set; }
        public Nullable<int> RegionID { get; set; }
        private class MonitorXREFMetaData
        {
            [Display(Name = "Monitor XREF")]
            [Required]
            public int MonitorXREFID { get; set; }

            [Display(Name = "Web User")]
            [Required]
            public int WebUserID { get; set; }

            [Display(Name = "Client")]
            public Nullable<long> ClientID { get; set; }

            [Display(Name = "Region")]
            public Nullable<int> RegionID { get; set; }

        }
    }
}
