/*
 * Serializable email-region fields whose display names and checks sit in a nested metadata class,
 * which MetadataType links to them.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace PlusDomain
{
    using System;
    using System.Collections.Generic;
    
    [Serializable, MetadataType(typeof(EmailRegionDO.EmailRegionMetaData))]
    public partial class EmailRegionDO : IValidatableObject
    {
        public const string k_Group_Regions = "{regions}";
        /// <summary>
        /// Holds the same text as the EmailRegionID property name, for string-based lookups.
        /// </summary>
        public const string p_EmailRegionID = "EmailRegionID";
        
        #region metadata
        /// <summary>
        /// Its properties must keep the outer property names for their attributes to apply.
        /// </summary>
        class EmailRegionMetaData
        {
            [Required, Display(Name = "Email Region")]
            public int EmailRegionID { get; set; }
            [Required, Display(Name = "Email Report")]
            public int EmailReportID { get; set; }
            [Display(Name = "Region")]
            public Nullable<int> RegionID { get; set; }
            [Display(Name = "Template"),StringLength(50)]
            public string Template { get; set; }
        }

        #endregion

        public int EmailRegionID { get; set; }
        public int EmailReportID { get; set; }
        public Nullable<int> RegionID { get; set; }
        /// <summary>
        /// Has no entry in the metadata class, so it gets no display name or checks.
        /// </summary>
        public bool Excluded { get; set; }
        public string Template { get; set; }

        /// <summary>
        /// Returns a new empty list, so it adds no errors. Because it is virtual, a subclass may
        /// add object-level checks.
        /// </summary>
        public virtual IEnumerable<ValidationResult> Validate(ValidationContext validationContext)
        {
            var result = new List<ValidationResult>();
            return result;
        }
    }
}
