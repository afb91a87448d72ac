using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace PlusDomain
{
    [MetadataType(typeof(MOLocationDO.MOLocationMetaData))]
    [Serializable]
    public partial class MOLocationDO : IValidatableObject
    {

        /// <summary>
        /// The database column sizes for these fields are set in the metadata class below.
        /// </summary>
        public string TechContactName { get; set; }
        public string TechContactPhone { get; set; }
        public string TechContactExt { get; set; }
        public string ServicePhone { get; set; }
        public string ServiceExt { get; set; }
        public string Company { get; set; }
        public string Street { get; set; }
        public string Street2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string Contact { get; set; }
        public string Phone { get; set; }
        public string Ext { get; set; }
        public bool? FixedSite { get; set; }
        public bool? MobileSite { get; set; }
        public bool? InstallService { get; set; }
        public bool? MonitorService { get; set; }
        public bool? GeneralService { get; set; }
        public int MOLocationID { get; set; }

        /// <summary>
        /// Adds no checks beyond the attributes in the metadata class; returns an empty list, which
        /// means the object is valid.
        /// </summary>
        public virtual IEnumerable<ValidationResult> Validate(ValidationContext validationContext)
        {
            List<ValidationResult> validationResults = new List<ValidationResult>();
            return validationResults;
        }

        // Test class for the LocationContact page
        private class MOLocationMetaData
        {
            // Attributes for testing data entry validation only.  Make sure nullable fields are not marked "required" unless stored procedures only
            // reference the db to get field data.  An attribute for Contact Name was initially added to this class, however I removed it so as not
            // to impair the fields on the MOLocation entity class which I wanted to remain "unspecified" by editing attributes.
            [Display(Name = "Tech Contact Name")]
            [StringLength(50)]  // From database field sizes
            public string TechContactName { get; set; }
            /// <summary>
            /// Phone numbers hold 10 digits with no formatting, and extensions hold 4.
            /// </summary>
            [Display(Name = "Tech Contact Phone")]
            [StringLength(10)]  // From database field sizes
            public string TechContactPhone { get; set; }
            [Display(Name = "Tech Contact Ext")]
            [StringLength(4)]   // From database field sizes
            public string TechContactExt { get; set; }
            [StringLength(10)]  // From database field sizes
            [Display(Name = "Service Phone")]
            public string ServicePhone { get; set; }
            [StringLength(4)]   // From database field sizes
            [Display(Name = "Service Ext")]
            public string ServiceExt { get; set; }
            [Display(Name = "Company")]
            [StringLength(50)]  // From database field sizes
            public string Company { get; set; }
            [StringLength(25)]  // From database field sizes
            [Display(Name = "Street")]
            public string Street { get; set; }
            [Display(Name = "Street2")]
            [StringLength(25)]  // From database field sizes
            public string Street2 { get; set; }
            [Display(Name = "City")]
            [StringLength(25)]  // From database field sizes
            public string City { get; set; }
            /// <summary>
            /// A 2-letter state code.
            /// </summary>
            [StringLength(2)]   // From database field sizes
            [Display(Name = "State")]
            public string State { get; set; }
            /// <summary>
            /// 9 characters fits a ZIP+4 written without its dash.
            /// </summary>
            [StringLength(9)]   // From database field sizes
            [Display(Name = "Zip")]
            public string Zip { get; set; }
            [Display(Name = "Contact")]
            [StringLength(50)]  // From database field sizes
            public string Contact { get; set; }
            [StringLength(10)]  // From database field sizes
            [Display(Name = "Phone")]
            public string Phone { get; set; }
            [StringLength(4)]   // From database field sizes
            [Display(Name = "Ext")]
            public string Ext { get; set; }
            /// <summary>
            /// These flags are nullable, so leaving one out is not a validation error.
            /// </summary>
            [Display(Name = "Fixed Site")]
            public bool? FixedSite { get; set; }
            [Display(Name = "Mobile Site")]
            public bool? MobileSite { get; set; }
            [Display(Name = "Install Service")]
            public bool? InstallService { get; set; }
            [Display(Name = "Monitor Service")]
            public bool? MonitorService { get; set; }
            [Display(Name = "General Service")]
            public bool? GeneralService { get; set; }
            // Required
            [Display(Name = "M O Location")]
            [Required]
            public int MOLocationID { get; set; }
        }
    }
}
