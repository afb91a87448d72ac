/*
 * Flat promo record that implements IValidatableObject; MetadataType points at a private class
 * whose attributes supply display names, a length limit and required rules.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace PlusDomain
{
    [MetadataType(typeof(PromoDO.PromoMetaData))]
    [Serializable]
    public partial class PromoDO : IValidatableObject
    {

        #region default

        public int PromoID { get; set; }
        public int JurisdictionID { get; set; }
        public int LocationID { get; set; }
        public string Description { get; set; }
        public int LanguageID { get; set; }
        public bool Active { get; set; }

        #endregion

        /// <summary>
        /// Adds no rules beyond the attributes: it always returns an empty list, so object-level
        /// validation never fails here.
        /// </summary>
        public virtual IEnumerable<ValidationResult> Validate(ValidationContext validationContext)
        {
            List<ValidationResult> validationResults = new List<ValidationResult>();
            return validationResults;
        }

        /// <summary>
        /// The attributes are applied by matching property names. The nullable types here do not
        /// change the entity's own int and bool fields.
        /// </summary>
        private class PromoMetaData
        {
            [Required]
            [Display(Name = "Promo")]
            public int PromoID { get; set; }
            [Display(Name = "Jurisdiction")]
            public Nullable<int> JurisdictionID { get; set; }
            [Display(Name = "Location")]
            public Nullable<int> LocationID { get; set; }
            /// <summary>
            /// Description must be present and at most 50 characters long.
            /// </summary>
            [Display(Name = "Description")]
            [StringLength(50)]
            [Required]
            public string Description { get; set; }
            [Display(Name = "Language")]
            public Nullable<int> LanguageID { get; set; }
            [Display(Name = "Active")]
            public Nullable<bool> Active { get; set; }
        }
    }
}
