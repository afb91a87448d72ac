/*
 * Holds the plain data records for appointments and leads, plus an Appointment entity that adds
 * related objects to the appointment record. AppointmentDO and LeadDO carry only column-style
 * values. Appointment inherits those values and adds single references and child collections, and
 * its constructor starts the collections as empty lists. LeadDO takes its validation rules and
 * display names from the nested LeadMetaData class, matched to its own properties by name; its
 * Validate method adds no rules of its own. No state is shared between the types, and no call
 * order is needed.
 */
using PlusCommon;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace PlusDomain
{
    /// <summary>
    /// Only stores values: no member checks a value or how values relate, so any mix of IDs and
    /// dates can be set.
    /// </summary>
    [Serializable]
    public class AppointmentDO
    {
        #region Public Properties
        public int AppointmentID { get; set; }
        public long? VehicleID { get; set; }
        public int BayID { get; set; }
        public int ServiceID { get; set; }
        /// <summary>
        /// A Byte holds 0 to 255, so every status code stored here must fit that range.
        /// </summary>
        public Byte AppointmentStatusID { get; set; }
        public DateTime BeginDT { get; set; }
        /// <summary>
        /// Unlike BeginDT this is nullable, so an appointment can exist with no end time.
        /// </summary>
        public DateTime? EndDT { get; set; }
        public string Note { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        /// <summary>
        /// VehicleID and NewVehicleID are both nullable longs, so either or both may be absent.
        /// </summary>
        public long? NewVehicleID { get; set; }
        public int? ReplacementCodeID { get; set; }
        public int? OldAppointmentID { get; set; }
        public long? ClientID { get; set; }
        #endregion
    }
    /// <summary>
    /// The MetadataType attribute points at LeadMetaData, whose attributes supply the rules and
    /// labels for the LeadDO properties of the same name.
    /// </summary>
    [Serializable]
    [MetadataType(typeof(LeadDO.LeadMetaData))]
    public class LeadDO : IValidatableObject
    {
        #region Public Properties

        public int LeadID { get; set; }
        public int LocationID { get; set; }
        public string FirstName { get; set; }
        public string MidName { get; set; }
        public string LastName { get; set; }
        public string HomeAddr1 { get; set; }
        public string HomeAddr2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string HomePhone { get; set; }
        public string Email { get; set; }
        public int? ProgramTypeID { get; set; }
        public int? StateRegionID { get; set; }
        public int? ConvictionRegionID { get; set; }
        public string CourtName { get; set; }
        public string CaseNum { get; set; }
        public int? HearAboutID { get; set; }
        public int? ReferralID { get; set; }
        public int? PromoID { get; set; }
        public DateTime? CallBack { get; set; }
        public string Comments { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        public int? CallBackModBy { get; set; }
        public DateTime? CallBackModDT { get; set; }
        public int? ConvertBy { get; set; }
        public DateTime? ConvertDT { get; set; }
        public long? ClientID { get; set; }
        #endregion
    //metadata
     private class LeadMetaData
    {
        /// <summary>
        /// Attributes here match LeadDO properties by name; ModBy and ModDT have no twin here, so
        /// they get no rules or labels. Required on a string rejects null, empty and, by default,
        /// whitespace-only text. StringLength(20) caps FirstName at 20 characters, so a
        /// 21-character name fails, while null passes that length check.
        /// </summary>
        [StringLength(20)]
        [Display(Name="First Name")]
        [Required]
        public string FirstName { get; set; }
        [Display(Name="Middle Name")]
        [StringLength(20)]
        public string MidName { get; set; }
        [Display(Name="Last Name")]
        [Required]
        [StringLength(30)]
        public string LastName { get; set; }
        /// <summary>
        /// Required on a non-nullable int always sees a value, so a LocationID of 0 still passes.
        /// The same holds for LeadID, for AddBy and for the DateTime AddDT.
        /// </summary>
        [Display(Name="Location")]
        [Required]
        public int LocationID { get; set; }
        [Display(Name="Lead")]
        [Required]
        public int LeadID { get; set; }
        [StringLength(50)]
        [Display(Name="Home Address")]
        public string HomeAddr1 { get; set; }
        [Display(Name="Home Addr2")]
        [StringLength(50)]
        public string HomeAddr2 { get; set; }
        [Display(Name="City")]
        [StringLength(50)]
        public string City { get; set; }
        [Display(Name="State")]
        [StringLength(3)]
        public string State { get; set; }
        [Display(Name="Zip")]
        [StringLength(10)]
        public string Zip { get; set; }
        /// <summary>
        /// HomePhone and Email are both required. The 14-character cap counts every character,
        /// punctuation included.
        /// </summary>
        [Required]
        [Display(Name="Home Phone")]
        [StringLength(14)]
        public string HomePhone { get; set; }
        [Required]
        [Display(Name="Email")]
        [StringLength(100)]
        public string Email { get; set; }
        [Display(Name="Program Type")]
        public int? ProgramTypeID { get; set; }
        /// <summary>
        /// StateRegionID has no attributes, unlike the properties around it.
        /// </summary>
        public int? StateRegionID { get; set; }
        [Display(Name="Conviction Region")]
        public int? ConvictionRegionID { get; set; }
        [StringLength(100)]
        [Display(Name="Court Name")]
        public string CourtName { get; set; }
        [Display(Name="Case Num")]
        [StringLength(50)]
        public string CaseNum { get; set; }
        [Display(Name="Hear About")]
        public int? HearAboutID { get; set; }
        [Display(Name="Referral")]
        public int? ReferralID { get; set; }
        [Display(Name="Promo")]
        public int? PromoID { get; set; }
        [Display(Name="Call Back")]
        public DateTime? CallBack { get; set; }
        [StringLength(2000)]
        [Display(Name="Comments")]
        public string Comments { get; set; }
        [Display(Name="Add By")]
        [Required]
        public int AddBy { get; set; }
        [Display(Name="Add D T")]
        [Required]
        public DateTime AddDT { get; set; }
        [Display(Name="Call Back Mod By")]
        public int? CallBackModBy { get; set; }
        [Display(Name="Call Back Mod D T")]
        public DateTime? CallBackModDT { get; set; }
        [Display(Name="Convert By")]
        public int? ConvertBy { get; set; }
        [Display(Name="Convert D T")]
        public DateTime? ConvertDT { get; set; }
        [Display(Name="Client")]
        public long? ClientID { get; set; }
    }
    /// <summary>
    /// Turns the stored integer into the LocationID type with an explicit cast. In the cast the
    /// name denotes the type, and the operand is this property.
    /// </summary>
    public LocationID GetLocationID()
    {
        return (LocationID)LocationID;
    }
    #region IValidatableObject Members

    /// <summary>
    /// Returns a new empty list on every call, so a LeadDO gets no errors beyond those from its
    /// attributes. Because the method is virtual, a derived class can override it to add
    /// cross-property rules.
    /// </summary>
    public virtual IEnumerable<ValidationResult> Validate(ValidationContext validationContext)
    {
        List<ValidationResult> validationResults = new List<ValidationResult>();
        return validationResults;
    }
    #endregion
    }
    public partial class Appointment : AppointmentDO
    {
        public virtual Bay Bay { get; set; }
        public virtual Service Service { get; set; }
        public virtual AppointmentStatu AppointmentStatus { get; set; }
        public virtual ReplacementCode ReplacementCode { get; set; }
        /// <summary>
        /// Starts every child collection as an empty List, so code can add to or enumerate the
        /// collections right after construction without null checks. Single references such as Bay,
        /// Client and Vehicle stay null.
        /// </summary>
        public Appointment() : base()
        {
            this.AKReports = new List<AKReport>();
            this.AppointmentAudits = new List<AppointmentAudit>();
            this.CTMissedAppointmentViolations = new List<CTMissedAppointmentViolation>();
            this.EmailedAppointments = new List<EmailedAppointment>();
            this.EmailedMissedAppointments = new List<EmailedMissedAppointment>();
            this.EventLogs = new List<EventLog>();
            this.FLNotifies = new List<FLNotify>();
            this.Invoices = new List<Invoice>();
            this.MailInstalls = new List<MailInstall>();
            this.MIMissedAptViolations = new List<MIMissedAptViolation>();
        }
        public virtual ICollection<AKReport> AKReports { get; set; }
        public virtual Client Client { get; set; }
        public virtual Vehicle Vehicle { get; set; }
        /// <summary>
        /// There are two separate Vehicle references, and nothing in this class ties either one to
        /// VehicleID or to NewVehicleID.
        /// </summary>
        public virtual Vehicle Vehicle1 { get; set; }
        public virtual ICollection<AppointmentAudit> AppointmentAudits { get; set; }
        public virtual ICollection<CTMissedAppointmentViolation> CTMissedAppointmentViolations { get; set; }
        public virtual ICollection<EmailedAppointment> EmailedAppointments { get; set; }
        public virtual ICollection<EmailedMissedAppointment> EmailedMissedAppointments { get; set; }
        public virtual ICollection<EventLog> EventLogs { get; set; }
        public virtual ICollection<FLNotify> FLNotifies { get; set; }
        public virtual ICollection<Invoice> Invoices { get; set; }
        public virtual ICollection<MailInstall> MailInstalls { get; set; }
        public virtual ICollection<MIMissedAptViolation> MIMissedAptViolations { get; set; }
    }
}
