/*
 * Defines an email report as stored columns plus an entity. EmailReportDO holds the columns, takes
 * its data-annotation rules from a nested metadata class, and has a Validate hook. EmailReport
 * adds navigation properties and builds the list of addresses the report goes to. The constructor
 * creates every collection empty, so a new instance can be enumerated or filled without null
 * checks.
 */
namespace PlusDomain
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations;
    using System.Linq;

    [Serializable]
    [MetadataType(typeof(EmailReportDO.EmailReportMetaData))]
    public class EmailReportDO : IValidatableObject
    {
        /// <summary>
        /// Holds the annotation rules for EmailReportDO. MetadataType matches these properties to
        /// the outer ones by name, so a rename on one side alone stops the rule from applying.
        /// </summary>
        private class EmailReportMetaData
        {
            [Required]
            [Display(Name = "Email Report")]
            public int EmailReportID { get; set; }

            /// <summary>
            /// Limits Description to 40 characters. Its display name reuses the p_Description
            /// constant, so the label reads Description.
            /// </summary>
            [StringLength(40)]
            [Display(Name = p_Description)]
            public string Description { get; set; }

            [Required]
            [Display(Name = "Report")]
            public int ReportID { get; set; }

            [Required]
            [Display(Name = "Email Report Type")]
            public int EmailReportTypeID { get; set; }

            [Required]
            [Display(Name = "Jurisdiction")]
            public int JurisdictionID { get; set; }

            [Required]
            [Display(Name = "Add By")]
            public int AddBy { get; set; }

            [Required]
            [Display(Name = "Add D T")]
            public DateTime AddDT { get; set; }

            [Required]
            [Display(Name = "Mod By")]
            public int ModBy { get; set; }

            [Required]
            [Display(Name = "Mod D T")]
            public DateTime ModDT { get; set; }

            /// <summary>
            /// The subject and body templates allow at most 200 and 500 characters.
            /// </summary>
            [StringLength(200)]
            [Display(Name = "Subject Template")]
            public string SubjectTemplate { get; set; }

            [Display(Name = "Exceptions Only")]
            public bool? ExceptionsOnly { get; set; }

            [StringLength(500)]
            [Display(Name = "Body Template")]
            public string BodyTemplate { get; set; }

            [Display(Name = "Monitor Portal")]
            public bool? MonitorPortal { get; set; }
        }

        /// <summary>
        /// These constants hold the literal names of three properties; p_Description also serves as
        /// a display name above.
        /// </summary>
        public const string p_EmailReportID = "EmailReportID";

        public const string p_Description = "Description";

        public const string p_ReportID = "ReportID";

        public int EmailReportID { get; set; }

        public string Description { get; set; }

        public int ReportID { get; set; }

        public int EmailReportTypeID { get; set; }

        public int JurisdictionID { get; set; }

        public int AddBy { get; set; }

        public DateTime AddDT { get; set; }

        public int ModBy { get; set; }

        public DateTime ModDT { get; set; }

        public string SubjectTemplate { get; set; }

        public bool? ExceptionsOnly { get; set; }

        public string BodyTemplate { get; set; }

        public bool? MonitorPortal { get; set; }
    
        /// <summary>
        /// This is the object-level check of IValidatableObject. It returns an empty list, so
        /// nothing beyond the annotations fails here. It is virtual, so a subclass can add checks.
        /// </summary>
        public virtual IEnumerable<ValidationResult> Validate(ValidationContext validationContext)
        {
            var result = new List<ValidationResult>();
            return result;
        }
    }

    public class EmailReport : EmailReportDO
    {
        public EmailReport()
        {
            this.EmailedReportEventlogs = new List<EmailedReportEventlog>();
            this.EmailedReportEventlogDetails = new List<EmailedReportEventlogDetail>();
            this.EmailLogs = new List<EmailLog>();
            this.EmailRecipients = new List<EmailRecipient>();
            this.EmailRegions = new List<EmailRegion>();
            this.EmailReportParams = new List<EmailReportParam>();
            this.ReportProgramFilters = new List<ReportProgramFilter>();
        }

        // Referenced Tables
        public virtual WebUser WebUser { get; set; }

        public virtual EmailReportType EmailReportType { get; set; }

        public virtual Jurisdiction Jurisdiction { get; set; }

        /// <summary>
        /// A second WebUser link, kept apart from WebUser so each can follow its own key.
        /// </summary>
        public virtual WebUser WebUser1 { get; set; }

        public virtual Report Report { get; set; }

        // Referenced-By Tables
        public virtual ICollection<EmailedReportEventlog> EmailedReportEventlogs { get; set; }

        public virtual ICollection<EmailedReportEventlogDetail> EmailedReportEventlogDetails { get; set; }

        public virtual ICollection<EmailLog> EmailLogs { get; set; }

        public virtual ICollection<EmailRecipient> EmailRecipients { get; set; }

        public virtual ICollection<EmailRegion> EmailRegions { get; set; }

        public virtual ICollection<EmailReportParam> EmailReportParams { get; set; }

        public virtual ICollection<ReportProgramFilter> ReportProgramFilters { get; set; }

        /// <summary>
        /// Returns the address of each recipient whose WebUserID is set, whose user allows email
        /// and whose address is not blank. AllowEmail null counts as no. An all-space address trims
        /// to empty and is dropped, while kept addresses come back untrimmed. There is no
        /// deduplication, so two recipients tied to one user give that address twice. Once
        /// WebUserID has a value, WebUser is read directly, so it must be loaded. An empty
        /// collection gives an empty list.
        /// </summary>
        public List<string> GetEmailReportRecipients()
        {
            return this.EmailRecipients.Where(
                e => e.WebUserID.HasValue
                     && e.WebUser.AllowEmail.GetValueOrDefault(false)
                     && e.WebUser.EmailAddress != null
                     && e.WebUser.EmailAddress.Trim() != string.Empty)
                .Select(e => e.WebUser.EmailAddress)
                .ToList();
        }
    }
}
