/*
 * Defines a vehicle record in two layers. VehicleDO holds the scalar columns and some named
 * limits. Display names and length rules come from the nested VehicleMetaData class through
 * MetadataType, and Validate is the object-level hook, returning no errors in this class. Vehicle
 * adds related collections and lookup references. GetDescription builds a one-line label from the
 * year, the make's description, the model and the colour, and reads the VehicleMake reference
 * whenever VehicleMakeID is set.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace PlusDomain
{
    [Serializable]
    [MetadataType(typeof(VehicleMetaData))]
    public class VehicleDO : System.ComponentModel.DataAnnotations.IValidatableObject
    {
        /// <summary>
        /// const values are compiled into every caller that reads them, so changing one means
        /// rebuilding those callers, not just this assembly.
        /// </summary>
        public const long k_VehicleID_New = 0;
        public const long k_VehicleID_Min = 1000000000000;
        public const long k_ClientVehicleMagic = 100;

        /// <summary>
        /// A fresh instance holds 0 here, the same value as k_VehicleID_New.
        /// </summary>
        public long VehicleID { get; set; }
        public Nullable<long> ClientID { get; set; }
        public Nullable<int> Odometer { get; set; }
        public Nullable<int> VehicleMakeID { get; set; }
        public string Model { get; set; }
        public Nullable<int> VehYear { get; set; }
        public string Color { get; set; }
        public string LicensePlate { get; set; }
        public string IssuingState { get; set; }
        public string VIN { get; set; }
        public string Owner { get; set; }
        public string TitleNum { get; set; }
        public string VehLoc { get; set; }
        public Nullable<System.DateTime> PaidToDt { get; set; }
        public Nullable<int> Engine_Run { get; set; }
        public Nullable<bool> UseSpecialSettings { get; set; }
        public Nullable<bool> Hum { get; set; }
        public Nullable<bool> Horn { get; set; }
        public Nullable<bool> Running_Retest { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public System.DateTime ModDT { get; set; }
        public string Identifier { get; set; }
        public Nullable<int> LocationID { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public Nullable<int> CountryID { get; set; }
        public string Phone { get; set; }
        public string InsurCompany { get; set; }
        public string InsurPolicy { get; set; }
        public Nullable<System.DateTime> InsurExpiry { get; set; }
        public string ITProgram { get; set; }
        public Nullable<int> MinTachFreq { get; set; }

        public Nullable<bool> RemoteStart { get; set; }
        public string PaidToDTChangeReason { get; set; }

        public Nullable<decimal> VoltRunRise { get; set; }
        public Nullable<decimal> VoltRunLevel { get; set; }

        public Nullable<System.DateTime> RegistrationExpDT { get; set; }

        public Nullable<bool> PushStart { get; set; }
        public Nullable<DateTime> LastServiceCompletedDT { get; set; }

        /// <summary>
        /// Named limits kept beside the properties they relate to; being const, they are also
        /// compiled into callers.
        /// </summary>
        public const int k_VehYear_Min = 1940;
        public const int k_VIN_Len = 17;
        public const int k_MinTachFreq = 308;

        /// <summary>
        /// virtual so a derived type can override it with object-level rules; this version returns
        /// an empty list, which validation treats as no errors, so only the attribute rules can
        /// reject an instance.
        /// </summary>
        public virtual IEnumerable<System.ComponentModel.DataAnnotations.ValidationResult> Validate(ValidationContext validationContext)
        {
            List<System.ComponentModel.DataAnnotations.ValidationResult> result = new List<ValidationResult>();
            return result;

        }
        /// <summary>
        /// Private nested class that only carries attributes: it is referenced through typeof on
        /// VehicleDO, and its properties need to match the real ones by name.
        /// </summary>
        class VehicleMetaData
        {
            /// <summary>
            /// [Required] on a non-nullable long or int is met by any value, 0 included, because a
            /// value type is never null.
            /// </summary>
            [Display(Name = "Vehicle")]
            [Required]
            public long VehicleID { get; set; }
            [Display(Name = "Client")]
            public Nullable<long> ClientID { get; set; }
            [Display(Name = "Odometer")]
            public Nullable<int> Odometer { get; set; }
            [Display(Name = "Vehicle Make")]
            public Nullable<int> VehicleMakeID { get; set; }
            /// <summary>
            /// StringLength sets a maximum character count: a 50-character Model passes and 51
            /// fails, while null passes because the length check skips null.
            /// </summary>
            [Display(Name = "Model")]
            [StringLength(50)]
            public string Model { get; set; }
            [Display(Name = "Veh Year")]
            public Nullable<int> VehYear { get; set; }
            [Display(Name = "Color")]
            [StringLength(25)]
            public string Color { get; set; }
            [Display(Name = "License Plate")]
            [StringLength(10)]
            public string LicensePlate { get; set; }
            /// <summary>
            /// IssuingState allows 3 characters while State allows 2, so a value like "ABC" fits
            /// the first but fails the second.
            /// </summary>
            [Display(Name = "Issuing State")]
            [StringLength(3)]
            public string IssuingState { get; set; }
            [Display(Name = "VIN")]
            [StringLength(25)]
            public string VIN { get; set; }
            [Display(Name = "Owner")]
            [StringLength(75)]
            public string Owner { get; set; }
            [Display(Name = "Title Num")]
            [StringLength(50)]
            public string TitleNum { get; set; }
            [Display(Name = "Veh Loc")]
            [StringLength(50)]
            public string VehLoc { get; set; }
            [Display(Name = "Paid To Dt")]
            public Nullable<System.DateTime> PaidToDt { get; set; }
            /// <summary>
            /// Display names are used exactly as written, underscore and spacing included.
            /// </summary>
            [Display(Name = "Engine_ Run")]
            public Nullable<int> Engine_Run { get; set; }
            [Display(Name = "Use Special Settings")]
            public Nullable<bool> UseSpecialSettings { get; set; }
            [Display(Name = "Hum")]
            public Nullable<bool> Hum { get; set; }
            [Display(Name = "Horn")]
            public Nullable<bool> Horn { get; set; }
            [Display(Name = "Running_ Retest")]
            public Nullable<bool> Running_Retest { get; set; }
            [Display(Name = "Add By")]
            [Required]
            public int AddBy { get; set; }
            [Display(Name = "Add D T")]
            [Required]
            public System.DateTime AddDT { get; set; }
            [Display(Name = "Mod By")]
            [Required]
            public int ModBy { get; set; }
            [Display(Name = "Mod D T")]
            [Required]
            public System.DateTime ModDT { get; set; }
            [Display(Name = "Identifier")]
            [StringLength(50)]
            public string Identifier { get; set; }
            [Display(Name = "Location")]
            public Nullable<int> LocationID { get; set; }
            [Display(Name = "Address1")]
            [StringLength(50)]
            public string Address1 { get; set; }
            [Display(Name = "Address2")]
            [StringLength(50)]
            public string Address2 { get; set; }
            [Display(Name = "City")]
            [StringLength(30)]
            public string City { get; set; }
            [Display(Name = "State")]
            [StringLength(2)]
            public string State { get; set; }
            [Display(Name = "Zip")]
            [StringLength(10)]
            public string Zip { get; set; }
            [Display(Name = "Country")]
            public Nullable<int> CountryID { get; set; }
            [Display(Name = "Phone")]
            [StringLength(25)]
            public string Phone { get; set; }
            [Display(Name = "Insur Company")]
            [StringLength(30)]
            public string InsurCompany { get; set; }
            [Display(Name = "Insur Policy")]
            [StringLength(15)]
            public string InsurPolicy { get; set; }
            [Display(Name = "Insur Expiry")]
            public Nullable<System.DateTime> InsurExpiry { get; set; }
            [Display(Name = "I T Program")]
            [StringLength(14)]
            public string ITProgram { get; set; }
            [Display(Name = "Min Tach Freq")]
            public Nullable<int> MinTachFreq { get; set; }
            /// <summary>
            /// Properties declared after RemoteStart in VehicleDO have no entry here, so this class
            /// gives them no display name or length rule.
            /// </summary>
            [Display(Name = "Remote Start")]
            public Nullable<bool> RemoteStart { get; set; }

        }
    }

    public class Vehicle : VehicleDO
    {
        /// <summary>
        /// All fifteen collections listed here start empty; Installs and uvw_VehicleOdometerHistory
        /// are not created and stay null, as do the single references, until assigned.
        /// </summary>
        public Vehicle()
        {
            this.Appointments = new List<Appointment>();
            this.Appointments1 = new List<Appointment>();
            this.DHSMVReports = new List<DHSMVReport>();
            this.EventLogs = new List<EventLog>();
            this.FLNotifies = new List<FLNotify>();
            this.Lockouts = new List<Lockout>();
            this.MailInstalls = new List<MailInstall>();
            this.MIReports = new List<MIReport>();
            this.MIVehicleDates = new List<MIVehicleDate>();
            this.MNRetestRefused3In7Violation = new List<MNRetestRefused3In7Violation>();
            this.NEReports = new List<NEReport>();
            this.OntarioReports = new List<OntarioReport>();
            this.SCReports = new List<SCReport>();
            this.TennesseeReports = new List<TennesseeReport>();
            this.VehicleAudits = new List<VehicleAudit>();
        }
    
        /// <summary>
        /// Appointments and Appointments1 hold the same type as separate collections, so code must
        /// pick the one it means.
        /// </summary>
        public virtual ICollection<Appointment> Appointments { get; set; }
        public virtual ICollection<Appointment> Appointments1 { get; set; }
        public virtual Client Client { get; set; }
        public virtual ICollection<DHSMVReport> DHSMVReports { get; set; }
        public virtual ICollection<EventLog> EventLogs { get; set; }
        public virtual ICollection<FLNotify> FLNotifies { get; set; }
        public virtual ICollection<Lockout> Lockouts { get; set; }
        public virtual ICollection<MailInstall> MailInstalls { get; set; }
        public virtual ICollection<MIReport> MIReports { get; set; }
        public virtual ICollection<MIVehicleDate> MIVehicleDates { get; set; }
        public virtual ICollection<MNRetestRefused3In7Violation> MNRetestRefused3In7Violation { get; set; }
        public virtual ICollection<NEReport> NEReports { get; set; }
        public virtual ICollection<OntarioReport> OntarioReports { get; set; }
        public virtual ICollection<SCReport> SCReports { get; set; }
        public virtual ICollection<TennesseeReport> TennesseeReports { get; set; }
        public virtual ICollection<VehicleAudit> VehicleAudits { get; set; }
        public virtual VehicleMake VehicleMake { get; set; }
        public virtual ICollection<Install> Installs { get; set; }
        public virtual Location Location { get; set; }
        public virtual Country Country { get; set; }
        public virtual ICollection<uvw_VehicleOdometerHistory> uvw_VehicleOdometerHistory { get; set; }

        /// <summary>
        /// Builds the label by plain string concatenation; a null Model or Color becomes empty text
        /// and leaves doubled or trailing spaces rather than failing.
        /// </summary>
        public string GetDescription()
        {
            // Example: VehYear 2015, a make whose Description is "Make", Model "Z" and Color "Red"
            // give "2015 Make Z Red"; with no year and no VehicleMakeID the result is "? Z Red".
            // If VehicleMakeID has a value but VehicleMake is null, reading Description throws
            // NullReferenceException.
            return (VehYear.HasValue ? VehYear + " " : "") +
                (VehicleMakeID.HasValue ? VehicleMake.Description : "?") + " " + Model + " " + Color;
        }
    }
}
