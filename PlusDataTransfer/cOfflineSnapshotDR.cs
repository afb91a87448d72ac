/*
 * Flat serializable row mixing client, mailing, program, fee, scheduling, vehicle and unit fields,
 * with one method, isValid, that looks only at ClientID. Nothing checks the other fields, so
 * value-type fields left unset read as 0, false or DateTime.MinValue and strings as null; code
 * reading a snapshot has to treat those defaults as missing data.
 */
using System;

namespace PlusDataTransfer
{
    /// <summary>
    /// The client and vehicle data kept in the offline folder for one vehicle (one row per
    /// client vehicle), so a service can run without the back end.
    /// </summary>
    [Serializable]
    public class cOfflineSnapshotDR
    {
        public long ClientID { get; set; }
        public long VehicleID { get; set; }
        public int LocationID { get; set; }
        public int RegionID { get; set; }
        public int ClientTypeID { get; set; }
        public int ClientStatusID { get; set; }
        public int LanguageID { get; set; }
        public string FirstName { get; set; }
        public string MidName { get; set; }
        public string LastName { get; set; }
        public int NameSuffixID { get; set; }
        /// <summary>
        /// DOB is a DateTime here, unlike the string DOB of cNMClientGridData, so an unset value is
        /// DateTime.MinValue.
        /// </summary>
        public DateTime DOB { get; set; }
        public string HomeAddr1 { get; set; }
        public string HomeAddr2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string County { get; set; }
        public string HomePhone { get; set; }
        public string WorkPhone { get; set; }
        public string WorkExtension { get; set; }
        public string CellPhone { get; set; }
        public string DLNum { get; set; }
        public string DLState { get; set; }
        public string IndianNum { get; set; }
        public bool Indigent { get; set; }
        public bool ProtPlan { get; set; }
        public string POName { get; set; }
        /// <summary>
        /// The m-prefixed fields form a second name-and-address block, kept apart from the Home
        /// address fields above.
        /// </summary>
        public string mEntity { get; set; }
        public string mFName { get; set; }
        public string mLName { get; set; }
        public string mAdd1 { get; set; }
        public string mAdd2 { get; set; }
        public string mCity { get; set; }
        public string mState { get; set; }
        public string mZip { get; set; }
        public string Program { get; set; }
        public int ProgramTypeID { get; set; }
        public int ProgLen { get; set; }
        /// <summary>
        /// The program dates are not nullable, so a date that does not apply can only be shown by a
        /// value such as DateTime.MinValue, never by null.
        /// </summary>
        public DateTime ProgStartDate { get; set; }
        public DateTime ProgEndDate { get; set; }
        public DateTime ProgEOPEligibleDate { get; set; }
        public DateTime ProgSuspendDate { get; set; }
        /// <summary>
        /// Typed as PlusDomain.RegionID, not int like ConvictionCountyID and the other IDs, so
        /// values read from data must be converted to that type.
        /// </summary>
        public PlusDomain.RegionID ConvictionStateID { get; set; }
        public int ConvictionCountyID { get; set; }
        public int FeeGroupID { get; set; }
        public int FeeGroupTypeID { get; set; }
        public int UnifiedOptionID { get; set; }
        public int MonIntvl { get; set; }
        public string MonIntvlUnit { get; set; }
        public int MonitorDiscount { get; set; }
        public decimal PrevBal { get; set; }
        public decimal JurSpecD1 { get; set; }
        public decimal JurSpecD2 { get; set; }
        public DateTime PaidToDT { get; set; }
        public DateTime NextServiceDate { get; set; }
        public DateTime NextApptDT { get; set; }
        public int NextApptID { get; set; }
        public DateTime InstByDt { get; set; }
        public DateTime LastAdminFeeDT { get; set; }
        public bool ClientHasActiveCard { get; set; }
        public int RecurringBillingDays { get; set; }
        public string VIN { get; set; }
        public int VehicleMakeID { get; set; }
        public string Model { get; set; }
        public int VehYear { get; set; }
        public string Color { get; set; }
        public string LicensePlate { get; set; }
        public int UnitID { get; set; }
        public string Serial { get; set; }
        public string RelaySerial { get; set; }
        public string CameraSerial { get; set; }

        /// <summary>A snapshot is usable only when it names a client.</summary>
        public bool isValid()
        {
            // ClientID is long, so 0, the default of an unfilled row, and any negative value make
            // this false; for example a row built with only VehicleID = 5 is invalid.
            return ClientID > 0;
        }
    }
}
