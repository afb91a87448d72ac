/*
 * Holds the scalar columns of a client record, the numeric bounds used for client IDs, and the
 * validation and display rules attached to those columns. ClientDO itself exposes plain
 * auto-properties. The nested ClientMetaData class carries DataAnnotations attributes that
 * MetadataType links to ClientDO's properties by name, which is how display names, length limits
 * and Required rules reach a framework that reads them. Validate is the IValidatableObject hook
 * for rules spanning several fields and contributes none. Client derives from this class and adds
 * the related objects, so every rule here applies to Client instances as well.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace PlusDomain
{
    /// <summary>
    /// Serializable lets runtime serializers that check for this attribute handle ClientDO.
    /// MetadataType points attribute lookups at ClientMetaData, whose property names must match
    /// ClientDO's exactly for an attribute to apply.
    /// </summary>
    [Serializable]
    [MetadataType(typeof(ClientDO.ClientMetaData))]
    public class ClientDO : IValidatableObject
    {
        /// <summary>
        /// Client IDs are 11-digit values from k_ClientID_Min to k_ClientID_Max. Both exceed
        /// Int32's maximum of 2,147,483,647, which is why these constants and ClientID are Int64.
        /// </summary>
        public const Int64 k_ClientID_Min = 10000000000;
        /// <summary>
        /// k_ClientID_Trash is k_ClientID_Min + 1, so it sits inside the valid range and a range
        /// check alone will not set it apart from an ordinary ID.
        /// </summary>
        public const Int64 k_ClientID_Trash = 10000000001;
        /// <summary>
        /// k_ClientID_Offline splits the Min..Max range into two blocks of 10,000,000,000 values
        /// each: 10000000000 to 19999999999 and 20000000000 to 29999999999.
        /// </summary>
        public const Int64 k_ClientID_Offline = 20000000000;
        public const Int64 k_ClientID_Max = 29999999999;
        /// <summary>
        /// k_ClientID_New is 0, below k_ClientID_Min, so a record still holding it fails a Min..Max
        /// range test and stays distinct from any ID inside that range.
        /// </summary>
        public const Int64 k_ClientID_New = 0;
        // Mobile location IDs follow this pattern 1MMMNNNN
        public const Int64 k_ClientID_Location_Max = 10000;
        /// <summary>
        /// Both location constants are Int64 like the ID bounds, so arithmetic that mixes them with
        /// a ClientID stays in 64-bit math without a cast.
        /// </summary>
        public const Int64 k_ClientID_Location_Magic = 1000000;
        /// <summary>
        /// k_DLNum_Len_Max holds the same 25 as the StringLength on DLNum in ClientMetaData. The
        /// two are separate literals, so a change to one must be copied to the other to keep them
        /// agreeing.
        /// </summary>
        public const Int32 k_DLNum_Len_Max = 25;

        /// <summary>
        /// ClientID defaults to 0, which equals k_ClientID_New, so a freshly constructed object
        /// reads as new until an ID is assigned.
        /// </summary>
        public Int64 ClientID { get; set; }
        /// <summary>
        /// Non-nullable Int32 fields such as ClientStatusID and LocationID default to 0 rather than
        /// null, whereas the Nullable ones can record that no value was given.
        /// </summary>
        public Int32 ClientStatusID { get; set; }
        public Int32 LocationID { get; set; }
        public String FirstName { get; set; }
        public String MidName { get; set; }
        public String LastName { get; set; }
        public Nullable<Int32> NameSuffixID { get; set; }
        public Nullable<DateTime> DOB { get; set; }
        public String Sex { get; set; }
        public String HomeAddr1 { get; set; }
        public String HomeAddr2 { get; set; }
        public String City { get; set; }
        public String State { get; set; }
        public String Zip { get; set; }
        public String BillAddr1 { get; set; }
        public String BillAddr2 { get; set; }
        public String BillCity { get; set; }
        public String BillState { get; set; }
        public String BillZip { get; set; }
        public String County { get; set; }
        public String HomePhone { get; set; }
        public String WorkPhone { get; set; }
        public String WorkExtension { get; set; }
        public String CellPhone { get; set; }
        public String DLNum { get; set; }
        public String DLState { get; set; }
        public Nullable<Boolean> ProtPlan { get; set; }
        public String Program { get; set; }
        public Nullable<DateTime> ProgStartDate { get; set; }
        public Nullable<Int32> ProgLen { get; set; }
        public String ProgLenUnit { get; set; }
        public Nullable<Int32> ProgramTypeID { get; set; }
        public Nullable<Byte> MonIntvl { get; set; }
        public String MonIntvlUnit { get; set; }
        public String SSN { get; set; }
        public String CaseNum { get; set; }
        public Nullable<Int32> FeeGroupID { get; set; }
        public String Cause { get; set; }
        public String Bond { get; set; }
        public String MSL { get; set; }
        public String DISPCode { get; set; }
        public Nullable<DateTime> ArrestDt { get; set; }
        public Nullable<DateTime> InstByDt { get; set; }
        public Nullable<DateTime> DelinqStatDT { get; set; }
        public Nullable<Int32> ReportingAgencyID { get; set; }
        public Nullable<Boolean> Archived { get; set; }
        public Nullable<Int32> OptionSettingID { get; set; }
        public Nullable<Int32> LanguageID { get; set; }
        /// <summary>
        /// AddBy/AddDT and ModBy/ModDT are plain settable values. Nothing in this class fills them
        /// in, so the code that saves a record must set them, and a DateTime left unset reads as
        /// DateTime.MinValue.
        /// </summary>
        public Int32 AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public Int32 ModBy { get; set; }
        public DateTime ModDT { get; set; }
        public Nullable<DateTime> ProgEndDate { get; set; }
        public String Referral { get; set; }
        public String CourtName { get; set; }
        public String Email { get; set; }
        public String Employer { get; set; }
        public Nullable<DateTime> ProgApprovalDate { get; set; }
        public Nullable<DateTime> ProgEOPEligibleDate { get; set; }
        public Nullable<Boolean> Delinquent { get; set; }
        public Nullable<DateTime> DelinquentDT { get; set; }
        public String ReasonToNotify { get; set; }
        public Nullable<Boolean> Notify { get; set; }
        public Nullable<DateTime> NotifyDate { get; set; }
        public String AlertMessage { get; set; }
        public String ITClient { get; set; }
        public Nullable<Int32> MonitorDiscount { get; set; }
        public Nullable<Boolean> LossProtection { get; set; }
        public Nullable<DateTime> ProgSuspendDT { get; set; }
        public Nullable<Boolean> Indigent { get; set; }
        public Nullable<Boolean> InCollection { get; set; }
        public Nullable<Boolean> NSFWarn { get; set; }
        public String Country { get; set; }
        public String BillCountry { get; set; }
        public Nullable<DateTime> ConvictedDT { get; set; }
        public Nullable<Int32> MobileCarrierID { get; set; }
        public Nullable<Boolean> TextReminder { get; set; }
        public Nullable<Int32> HearAboutID { get; set; }
        public Nullable<Int32> PromoID { get; set; }
        public Nullable<Int32> Period { get; set; }
        public Nullable<Decimal> InstallFee { get; set; }
        public Nullable<Decimal> MonitorFee { get; set; }
        public Nullable<Decimal> RemovalFee { get; set; }
        public Nullable<Int32> ClientTypeID { get; set; }
        public Nullable<Int32> ReferralID { get; set; }
        public Nullable<Int32> ConvictionCountyID { get; set; }
        public Nullable<Int32> ConvictionStateID { get; set; }
        public Nullable<Int32> PreferredContactID { get; set; }
        public String IndianNum { get; set; }
        public Nullable<Int32> FeeGroupTypeID { get; set; }
        /// <summary>
        /// UnifiedOptionID is non-nullable, so it holds 0 when unset; PAMUnifiedOptionID below
        /// shares that default.
        /// </summary>
        public Int32 UnifiedOptionID { get; set; }
        public String HearAboutName { get; set; }
        public Boolean NonCompliant { get; set; }
        public Nullable<Int32> BrandId { get; set; }
        public Nullable<DateTime> MMUProgStartDt { get; set; }
        public Nullable<DateTime> MMUProgEndDt { get; set; }
        public Nullable<DateTime> MMUPaidToDate { get; set; }
        public Nullable<Boolean> EmailContact { get; set; }
        public Nullable<Boolean> PhoneContact { get; set; }
        public Nullable<Boolean> TextContact { get; set; }
        public Nullable<Boolean> DeInstallAuthorized { get; set; }
        public Nullable<DateTime> IndigentExpDate { get; set; }
        public Nullable<Int32> DLStatusTypeID { get; set; }
        public Nullable<Int32> ConvictionCourtID { get; set; }
        public Nullable<Decimal> DailyMonitoringRate { get; set; }
        public Nullable<DateTime> DLExpirationDate { get; set; }
        public Nullable<Int32> ConvictionLevelTypeID { get; set; }
        public Nullable<Int32> EnrollmentCodeId { get; set; }
        // when for a MMSP client, this is the UnifiedOptionID that the client USED to use. When a client is a MMSP client, the UnifiedOptionID column will reference the MMSP option.
        public int PAMUnifiedOptionID { get; set; }
        public Nullable<DateTime> ContractEndDate { get; set; }
        /// <summary>
        /// Returns a new, empty list on every call, so this hook adds no errors and an object that
        /// passes its attribute checks counts as valid. Being virtual, a subclass can override it
        /// to yield results of its own.
        /// </summary>
        public virtual IEnumerable<ValidationResult> Validate(ValidationContext validationContext)
        {
            var validationResults = new List<ValidationResult>();

            // An empty sequence, not null, comes back, so callers can enumerate the result without
            // a null check.
            return validationResults;
        }

        /// <summary>
        /// Nothing here creates an instance; the class exists only to carry attributes for
        /// MetadataType. ClientDO properties declared after RemovalFee, such as ClientTypeID
        /// through ContractEndDate, have no counterpart here and so receive no display name or
        /// validation attribute from it.
        /// </summary>
        private class ClientMetaData
        {
            /// <summary>
            /// Required on ClientID cannot fail, since a non-nullable Int64 always has a value; 0,
            /// the k_ClientID_New value, passes it too.
            /// </summary>
            [Required()]
            [Display(Name = "Client")]
            public Int64 ClientID { get; set; }

            /// <summary>
            /// Display(Name) supplies the label that UI helpers and validation messages use in
            /// place of the property name, for example "Client Status" for ClientStatusID.
            /// </summary>
            [Display(Name = "Client Status")]
            public Int32 ClientStatusID { get; set; }

            [Display(Name = "Location")]
            public Nullable<Int32> LocationID { get; set; }

            /// <summary>
            /// StringLength(30) makes validation reject more than 30 characters. A null or empty
            /// name passes, because no Required is declared on it and StringLength accepts null.
            /// </summary>
            [Display(Name = "First Name")]
            [StringLength(30)]
            public String FirstName { get; set; }

            [Display(Name = "Mid Name")]
            [StringLength(30)]
            public String MidName { get; set; }

            [Display(Name = "Last Name")]
            [StringLength(30)]
            public String LastName { get; set; }

            [Display(Name = "Name Suffix")]
            public Nullable<Int32> NameSuffixID { get; set; }

            /// <summary>
            /// The "{0:d}" format renders the date with the current culture's short date pattern.
            /// ApplyFormatInEditMode applies it in edit fields as well, so the time part is not
            /// shown there either.
            /// </summary>
            [Display(Name = "DOB")]
            [DisplayFormat(ApplyFormatInEditMode = true, DataFormatString = "{0:d}")]
            public Nullable<DateTime> DOB { get; set; }

            /// <summary>
            /// StringLength(1) allows at most one character, so a single letter passes and a full
            /// word fails.
            /// </summary>
            [Display(Name = "Sex")]
            [StringLength(1)]
            public String Sex { get; set; }

            [Display(Name = "Home Addr1")]
            [StringLength(50)]
            public String HomeAddr1 { get; set; }

            [Display(Name = "Home Addr2")]
            [StringLength(50)]
            public String HomeAddr2 { get; set; }

            [Display(Name = "City")]
            [StringLength(50)]
            public String City { get; set; }

            /// <summary>
            /// State codes allow up to 3 characters, the same limit as BillState, DLState, Country
            /// and BillCountry below.
            /// </summary>
            [Display(Name = "State")]
            [StringLength(3)]
            public String State { get; set; }

            [Display(Name = "Zip")]
            [StringLength(10)]
            public String Zip { get; set; }

            [Display(Name = "Bill Addr1")]
            [StringLength(50)]
            public String BillAddr1 { get; set; }

            [Display(Name = "Bill Addr2")]
            [StringLength(50)]
            public String BillAddr2 { get; set; }

            [Display(Name = "Bill City")]
            [StringLength(50)]
            public String BillCity { get; set; }

            [Display(Name = "Bill State")]
            [StringLength(3)]
            public String BillState { get; set; }

            [Display(Name = "Bill Zip")]
            [StringLength(10)]
            public String BillZip { get; set; }

            [Display(Name = "County")]
            [StringLength(50)]
            public String County { get; set; }

            /// <summary>
            /// Phone numbers are capped at 14 characters, so 10 digits plus two parentheses, a
            /// space and a dash (14 characters) fit, while adding a country prefix would not.
            /// Extensions go in WorkExtension, limited to 5.
            /// </summary>
            [Display(Name = "Home Phone")]
            [StringLength(14)]
            public String HomePhone { get; set; }

            [Display(Name = "Work Phone")]
            [StringLength(14)]
            public String WorkPhone { get; set; }

            [Display(Name = "Work Extension")]
            [StringLength(5)]
            public String WorkExtension { get; set; }

            [Display(Name = "Cell Phone")]
            [StringLength(14)]
            public String CellPhone { get; set; }

            /// <summary>
            /// Matches k_DLNum_Len_Max; a 26-character license number fails here.
            /// </summary>
            [Display(Name = "License#")]
            [StringLength(25)]
            public String DLNum { get; set; }

            [Display(Name = "D L State")]
            [StringLength(3)]
            public String DLState { get; set; }

            [Display(Name = "Prot Plan")]
            public Nullable<Boolean> ProtPlan { get; set; }

            [Display(Name = "Program")]
            [StringLength(30)]
            public String Program { get; set; }

            [Display(Name = "Program Start Date")]
            [DisplayFormat(ApplyFormatInEditMode = true, DataFormatString = "{0:d}")]
            public Nullable<DateTime> ProgStartDate { get; set; }

            /// <summary>
            /// ProgLen is an open integer; nothing here restricts its range or ties it to
            /// ProgLenUnit, which is just a one-character string.
            /// </summary>
            [Display(Name = "Prog Len")]
            public Nullable<Int32> ProgLen { get; set; }

            [Display(Name = "Prog Len Unit")]
            [StringLength(1)]
            public String ProgLenUnit { get; set; }

            [Display(Name = "Program Type")]
            public Nullable<Int32> ProgramTypeID { get; set; }

            [Display(Name = "Mon Intvl")]
            public Nullable<Byte> MonIntvl { get; set; }

            [Display(Name = "Mon Intvl Unit")]
            [StringLength(1)]
            public String MonIntvlUnit { get; set; }

            /// <summary>
            /// SSN has a label but no StringLength, so this class puts no length limit on it.
            /// </summary>
            [Display(Name = "S S N")]
            public String SSN { get; set; }

            [Display(Name = "Case Num")]
            [StringLength(50)]
            public String CaseNum { get; set; }

            [Display(Name = "Fee Group")]
            public Nullable<Int32> FeeGroupID { get; set; }

            [Display(Name = "Cause")]
            [StringLength(50)]
            public String Cause { get; set; }

            [Display(Name = "Bond")]
            [StringLength(50)]
            public String Bond { get; set; }

            [Display(Name = "M S L")]
            [StringLength(50)]
            public String MSL { get; set; }

            [Display(Name = "D I S P Code")]
            [StringLength(50)]
            public String DISPCode { get; set; }

            [Display(Name = "Arrest Dt")]
            public Nullable<DateTime> ArrestDt { get; set; }

            [Display(Name = "Inst By Dt")]
            public Nullable<DateTime> InstByDt { get; set; }

            [Display(Name = "Delinq Stat D T")]
            public Nullable<DateTime> DelinqStatDT { get; set; }

            [Display(Name = "Reporting Agency")]
            public Nullable<Int32> ReportingAgencyID { get; set; }

            [Display(Name = "Archived")]
            public Nullable<Boolean> Archived { get; set; }

            [Display(Name = "Option Setting")]
            public Nullable<Int32> OptionSettingID { get; set; }

            [Display(Name = "Language")]
            public Nullable<Int32> LanguageID { get; set; }

            /// <summary>
            /// AddBy and ModBy, like AddDT and ModDT, carry Required, but as non-nullable value
            /// types they always have a value, so these checks pass even at 0 or DateTime.MinValue.
            /// </summary>
            [Required()]
            [Display(Name = "Add By")]
            public Decimal AddBy { get; set; }

            [Display(Name = "Add D T")]
            [Required()]
            public DateTime AddDT { get; set; }

            [Display(Name = "Mod By")]
            [Required()]
            public Decimal ModBy { get; set; }

            [Required()]
            [Display(Name = "Mod D T")]
            public DateTime ModDT { get; set; }

            [Display(Name = "Program End Date")]
            [DisplayFormat(ApplyFormatInEditMode = true, DataFormatString = "{0:d}")]
            public Nullable<DateTime> ProgEndDate { get; set; }

            [Display(Name = "Referral")]
            [StringLength(100)]
            public String Referral { get; set; }

            [Display(Name = "Court Name")]
            [StringLength(100)]
            public String CourtName { get; set; }

            /// <summary>
            /// Email gets the label "E-Mail Address" and a 100-character limit but no format
            /// attribute, so any string of that length passes.
            /// </summary>
            [Display(Name = "E-Mail Address")]
            [StringLength(100)]
            public String Email { get; set; }

            [Display(Name = "Employer")]
            [StringLength(100)]
            public String Employer { get; set; }

            [Display(Name = "Prog Approval Date")]
            public Nullable<DateTime> ProgApprovalDate { get; set; }

            [Display(Name = "Prog E O P Eligible Date")]
            public Nullable<DateTime> ProgEOPEligibleDate { get; set; }

            [Display(Name = "Delinquent")]
            public Nullable<Boolean> Delinquent { get; set; }

            [Display(Name = "Delinquent D T")]
            public Nullable<DateTime> DelinquentDT { get; set; }

            /// <summary>
            /// ReasonToNotify and AlertMessage below allow up to 255 characters, the longest limits
            /// in this class.
            /// </summary>
            [Display(Name = "Reason To Notify")]
            [StringLength(255)]
            public String ReasonToNotify { get; set; }

            [Display(Name = "Notify")]
            public Nullable<Boolean> Notify { get; set; }

            [Display(Name = "Notify Date")]
            public Nullable<DateTime> NotifyDate { get; set; }

            [Display(Name = "Alert Message")]
            [StringLength(255)]
            public String AlertMessage { get; set; }

            /// <summary>
            /// ITClient is a string limited to 14 characters, not a numeric field.
            /// </summary>
            [Display(Name = "I T Client")]
            [StringLength(14)]
            public String ITClient { get; set; }

            [Display(Name = "Monitor Discount")]
            public Nullable<Int32> MonitorDiscount { get; set; }

            [Display(Name = "Loss Protection")]
            public Nullable<Boolean> LossProtection { get; set; }

            [Display(Name = "Prog Suspend D T")]
            public Nullable<DateTime> ProgSuspendDT { get; set; }

            [Display(Name = "Indigent")]
            public Nullable<Boolean> Indigent { get; set; }

            [Display(Name = "In Collection")]
            public Nullable<Boolean> InCollection { get; set; }

            [Display(Name = "N S F Warn")]
            public Nullable<Boolean> NSFWarn { get; set; }

            [Display(Name = "Country")]
            [StringLength(3)]
            public String Country { get; set; }

            [Display(Name = "Bill Country")]
            [StringLength(3)]
            public String BillCountry { get; set; }

            [Display(Name = "Convicted D T")]
            public Nullable<DateTime> ConvictedDT { get; set; }

            [Display(Name = "Mobile Carrier")]
            public Nullable<Int32> MobileCarrierID { get; set; }

            [Display(Name = "Text Reminder")]
            public Nullable<Boolean> TextReminder { get; set; }

            [Display(Name = "Hear About")]
            public Nullable<Int32> HearAboutID { get; set; }

            [Display(Name = "Promo")]
            public Nullable<Int32> PromoID { get; set; }

            [Display(Name = "Period")]
            public Nullable<Int32> Period { get; set; }

            /// <summary>
            /// The fee entries declare no range, so validation accepts negative, zero or null
            /// Decimal amounts.
            /// </summary>
            [Display(Name = "Install Fee")]
            public Nullable<Decimal> InstallFee { get; set; }

            [Display(Name = "Monitor Fee")]
            public Nullable<Decimal> MonitorFee { get; set; }

            [Display(Name = "Removal Fee")]
            public Nullable<Decimal> RemovalFee { get; set; }
        }
    };
}
