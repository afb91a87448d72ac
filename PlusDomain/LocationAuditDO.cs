/*
 * Holds one audit snapshot of a location as plain settable properties with no behaviour of their
 * own. Properties named for the audit time, user and machine sit beside a copy of the location's
 * columns. Every property except LocationAuditId can hold null, so a snapshot can carry values
 * that were absent at the time. The class is marked serializable so formatters that require that
 * attribute can copy instances.
 */
using System;
namespace PlusDomain
{
    /// <summary>
    /// [Serializable] marks only this class; the attribute is not inherited, so a subclass has to
    /// declare it again to be serializable itself.
    /// </summary>
    [Serializable]
    public class LocationAuditDO
    {

        /// <summary>
        /// The only non-nullable property: a new instance holds 0 here, the int default, while
        /// every other property starts as null.
        /// </summary>
        public int LocationAuditId { get; set; }

        public DateTime? AuditDt { get; set; }

        public string SystemUser { get; set; }

        public string PCName { get; set; }

        /// <summary>
        /// Nullable, so a snapshot can exist without a location id; reading Value while HasValue is
        /// false throws InvalidOperationException.
        /// </summary>
        public int? LocationID { get; set; }

        public int? ParentID { get; set; }

        public int? JurisdictionID { get; set; }

        public string SPCode { get; set; }

        public string Name { get; set; }

        public string DisplayName { get; set; }

        public string Address1 { get; set; }

        public string Address2 { get; set; }

        public string City { get; set; }

        public string State { get; set; }

        public string Zip { get; set; }

        public string Phone1 { get; set; }

        public string Phone2 { get; set; }

        public string Fax { get; set; }

        /// <summary>
        /// Nullable&lt;short&gt; holds -32768 to 32767 or null; storing an int needs an explicit
        /// cast, which wraps silently in an unchecked context.
        /// </summary>
        public Nullable<short> BillToCode { get; set; }

        public Nullable<short> SaleOrLease { get; set; }

        public Nullable<bool> AuthorizedProvider { get; set; }

        public Nullable<bool> AuthorizedShipping { get; set; }

        public string Comment { get; set; }

        /// <summary>
        /// Nullable&lt;byte&gt; holds only 0 to 255 or null, so a value such as 300 cannot be
        /// stored here without loss.
        /// </summary>
        public Nullable<byte> LockGrace { get; set; }

        public string RegistrationNum { get; set; }

        public Nullable<short> EvtLogPad { get; set; }

        public string ContactName { get; set; }

        public Nullable<int> ReportingAgencyID { get; set; }

        public Nullable<int> SolutionValue { get; set; }

        public Nullable<bool> DownloadFee { get; set; }

        public Nullable<int> DownloadFeeDays { get; set; }

        public Nullable<int> MonitorInterval { get; set; }

        public string MonitorUnit { get; set; }

        public Nullable<int> TimeZoneAdjust { get; set; }

        public Nullable<bool> DaylightSavingsTime { get; set; }

        public Nullable<int> DefaultFeeGroupID { get; set; }

        public Nullable<int> Altitude { get; set; }

        public Nullable<int> Elevation { get; set; }

        public Nullable<bool> DryGas { get; set; }

        public Nullable<int> AddBy { get; set; }

        /// <summary>
        /// The add and change stamps are nullable in this snapshot, so missing values stay null
        /// instead of defaulting to DateTime.MinValue.
        /// </summary>
        public Nullable<System.DateTime> AddDT { get; set; }

        public Nullable<int> ModBy { get; set; }

        public Nullable<System.DateTime> ModDT { get; set; }

        public string Country { get; set; }

        public Nullable<bool> Active { get; set; }

        public string CellPhone { get; set; }

        public Nullable<int> MobileCarrierID { get; set; }

        public Nullable<int> CalibrationDays { get; set; }

        public string ContactEmailAddress { get; set; }

        public Nullable<int> EarlyServiceDays { get; set; }

        public Nullable<bool> CalibrateDuringViolationReset { get; set; }

        public Nullable<int> TextReminderDays { get; set; }

        public Nullable<short> HMUEvtLogPad { get; set; }

        public string ContractorName { get; set; }

        public Nullable<bool> DualStability { get; set; }

        public Nullable<bool> StarterRelayForce { get; set; }

        public Nullable<bool> HornRelayForce { get; set; }

        public Nullable<bool> Warehouse { get; set; }

        public Nullable<int> MinServiceDays { get; set; }

        public Nullable<bool> ChargeBackDays { get; set; }

        public Nullable<bool> Contractor { get; set; }

        public Nullable<bool> Mail { get; set; }

        public Nullable<int> LastClientSeq { get; set; }

        public Nullable<int> LastInvoiceSeq { get; set; }

        public Nullable<int> LocationTypeId { get; set; }

        public Nullable<bool> LightRelayForce { get; set; }

        /// <summary>
        /// Plain string properties with no length or format rule applied in this class.
        /// </summary>
        public string CC_ClientID { get; set; }

        public string CC_Password { get; set; }

        public string CC_PriceID { get; set; }

        public string CC_SiteID { get; set; }

        public string CC_APIKey { get; set; }

        /// <summary>
        /// decimal keeps the stored decimal digits exact, so a coordinate copied in compares equal
        /// to its source after a round trip.
        /// </summary>
        public Nullable<decimal> Latitude { get; set; }

        public Nullable<decimal> Longitude { get; set; }

        public Nullable<decimal> SameDayAmount { get; set; }

        public Nullable<decimal> NextDayAmount { get; set; }

        public Nullable<decimal> EnrollmentAmount { get; set; }

        public Nullable<int> ServiceCount { get; set; }

        public Nullable<decimal> BonusAmount { get; set; }

        public Nullable<bool> HighEndVehicles { get; set; }

        public string LocationNotes { get; set; }

        public Nullable<bool> PaidPerDaySold { get; set; }

        public Nullable<decimal> EveningPremiumFee { get; set; }

        /// <summary>
        /// Time-of-day bounds are TimeSpan values; nothing here checks that a start precedes its
        /// end or stays below 24 hours.
        /// </summary>
        public Nullable<System.TimeSpan> EveningHourStart { get; set; }

        public Nullable<System.TimeSpan> EveningHourEnd { get; set; }

        public Nullable<decimal> SaturdayPremiumFee { get; set; }

        public Nullable<System.TimeSpan> SaturdayHourStart { get; set; }

        public Nullable<System.TimeSpan> SaturdayHourEnd { get; set; }

        public Nullable<decimal> SundayPremiumFee { get; set; }

        public Nullable<System.TimeSpan> SundayHourStart { get; set; }

        public Nullable<System.TimeSpan> SundayHourEnd { get; set; }

        public Nullable<bool> Closed { get; set; }

        public Nullable<int> LocationClosureReasonTypeID { get; set; }

        public string ModRequestedBy { get; set; }

        public Nullable<System.DateTime> ClosureDate { get; set; }

        public Nullable<bool> DirectPayEnabled { get; set; }

        public Nullable<bool> EnableWirelessCheckMMU { get; set; }

        /// <summary>
        /// Kept apart from TimeZoneAdjust; nothing in this class keeps the two in step, so code
        /// that writes one decides whether to write the other.
        /// </summary>
        public Nullable<int> TimeZoneAdjustMinutes { get; set; }

    }
}
