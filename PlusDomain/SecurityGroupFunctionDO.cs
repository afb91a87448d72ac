/*
 * Pairs a security group with a function, plus optional add and modify stamps. Validate
 * contributes no rules and always returns an empty list. The only declared rules are in the nested
 * metadata class: GroupID and FunctionID are required, and the four audit fields carry display
 * names only.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace PlusDomain
{
    /// <summary>
    /// SecurityGroupFunction Data Object, used for data update.
    /// </summary>
    [Serializable()]
    [MetadataType(typeof(SecurityGroupFunctionDO.SecurityGroupFunctionMetaData))]
    public class SecurityGroupFunctionDO : IValidatableObject
    {
        public virtual IEnumerable<ValidationResult> Validate(ValidationContext validationContext)
        {
            List<ValidationResult> list = new List<ValidationResult>();
            return list;
        }

        public int GroupID { get; set; }
        public int FunctionID { get; set; }
        public Nullable<int> AddBy { get; set; }
        public Nullable<System.DateTime> AddDt { get; set; }
        public Nullable<int> ModBy { get; set; }
        public Nullable<System.DateTime> ModDt { get; set; }
        /// <summary>
        /// Declared public, so code outside SecurityGroupFunctionDO can reference this metadata
        /// type.
        /// </summary>
        public class SecurityGroupFunctionMetaData
        {
            [Required]
            [Display(Name = "Group")]
            public int GroupID { get; set; }
            [Display(Name = "Function")]
            [Required]
            public int FunctionID { get; set; }
            [Display(Name = "Add By")]
            public Nullable<int> AddBy { get; set; }
            [Display(Name = "Add Dt")]
            public Nullable<System.DateTime> AddDt { get; set; }
            [Display(Name = "Mod By")]
            public Nullable<int> ModBy { get; set; }
            [Display(Name = "Mod Dt")]
            public Nullable<System.DateTime> ModDt { get; set; }
        }
    }
}
