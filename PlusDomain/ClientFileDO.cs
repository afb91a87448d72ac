/*
 * Represents a stored file record for a client and checks it before saving. Validate requires a
 * description and a PDF file name. The nested metadata class, attached through MetadataType,
 * supplies display names, required flags and length limits of 100 and 255 for the same properties.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.IO;

namespace PlusDomain
{
    /// <summary>
    /// ClientFile Data Object, used for data update.
    /// </summary>
    [Serializable()]
    [MetadataType(typeof(ClientFileDO.ClientFileMetaData))]
    public class ClientFileDO : IValidatableObject
    {
        /// <summary>
        /// Whitespace-only values count as missing because they are trimmed before the length test.
        /// Both the description error and the file name errors are reported against the Filename
        /// member.
        /// </summary>
        public virtual IEnumerable<ValidationResult> Validate(ValidationContext validationContext)
        {
            List<ValidationResult> list = new List<ValidationResult>();
            if (this.Description == null || this.Description.Trim().Length == 0)
            {
                ValidationResult validationResult = new ValidationResult("Description is a required field.", new[] { "Filename" });
                list.Add(validationResult);
            }
            if (this.Filename == null || this.Filename.Trim().Length == 0)
            {
                ValidationResult validationResult = new ValidationResult("File Name is a required field.", new[] { "Filename" });
                list.Add(validationResult);
            }
            else if (Path.GetExtension(this.Filename).ToUpper() != ".PDF")
            {
                // The extension is compared after ToUpper, so "scan.pdf" and "scan.PDF" pass,
                // while "scan.docx" or a name with no extension fails. This check runs only when a
                // file name is present, so at most one file-name error is added.
                ValidationResult validationResult = new ValidationResult("Only PDF files are allowed at this time.", new[] { "Filename" });
                list.Add(validationResult);
            }
            return list;
        }

        public int ClientFileID { get; set; }
        public long ClientID { get; set; }
        public string Description { get; set; }
        public string Filename { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDT { get; set; }

        private class ClientFileMetaData
        {
            [Display(Name = "Client File")]
            [Required]
            public int ClientFileID { get; set; }
            [Display(Name = "Client")]
            [Required]
            public long ClientID { get; set; }
            [Display(Name = "Description")]
            [Required]
            [StringLength(100)]
            public string Description { get; set; }
            [Display(Name = "File Name")]
            [Required]
            [StringLength(255)]
            public string Filename { get; set; }
            [Display(Name = "Added By")]
            [Required]
            public int AddBy { get; set; }
            [Display(Name = "Date Added")]
            [Required]
            public System.DateTime AddDT { get; set; }
        }
    }
}
