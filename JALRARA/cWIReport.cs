/*
 * Holds one WI report as an editable business object. LoadWIReport fills the properties from the
 * jurisdiction repository and then clears the change list, so only the caller's later edits count.
 * The tracked setters record which client and vehicle fields those edits touched. SaveWIReport
 * validates, writes a fresh report row and, when asked, pushes the edited fields on to the linked
 * client and vehicle records. Two read paths list the stored error rows for one report and page
 * through an exception list of reports.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PlusCommon;
using PlusBusiCommon;
using PlusBusi;
using PlusDomain;

namespace JALRARA
{
    [Serializable]
    public partial class cWIReport : cPlusBusiBase
    {
        /// <summary>
        /// Builds an instance without passing a jurisdiction or configuration to the base class.
        /// </summary>
        public cWIReport() { }
        /// <summary>
        /// Hands the jurisdiction and configuration to cPlusBusiBase; the RepoJur and JurInfo calls
        /// in this class are made on this object.
        /// </summary>
        public cWIReport(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo) { }

        #region Properties

        /// <summary>
        /// SaveWIReport turns this into an int, with -1 as the default, to look up the stored row.
        /// After a save it holds the ID of the row just added.
        /// </summary>
        public object WIReportID { get; set; }
        /// <summary>
        /// On the next save, whether the stored row has a SentDT decides if the new row points back
        /// at it through Replaces.
        /// </summary>
        public object SentDT { get; set; }
        public object EventlogID { get; set; }
        public object ServiceDT { get; set; }
        public string WIServiceType { get; set; }
        /// <summary>
        /// VehMake is not recorded in m_arrDirtyFields, so editing it changes only the report row
        /// and never reaches the vehicle record.
        /// </summary>
        private string m_osVehMake;
        public string VehMake
        {
            get { return m_osVehMake; }
            set { m_osVehMake = value; }
        }
        /// <summary>
        /// Each tracked setter adds its property name to m_arrDirtyFields when the new value
        /// differs. For strings != compares contents, so setting the same text again adds nothing.
        /// A name may be added more than once, which does no harm because SaveWIReport only asks
        /// Contains.
        /// </summary>
        private string m_osVehModel;
        public string VehModel
        {
            get { return m_osVehModel; }
            set {
                if (m_osVehModel != value)
                    m_arrDirtyFields.Add("VehModel");
                m_osVehModel = value;
            }
        }
        private string m_osVehYear;
        public string VehYear
        {
            get { return m_osVehYear; }
            set {
                if (m_osVehYear != value)
                    m_arrDirtyFields.Add("VehYear");
                m_osVehYear = value;
            }
        }
        private string m_osLicensePlate;
        public string LicensePlate
        {
            get { return m_osLicensePlate; }
            set {
                if (m_osLicensePlate != value)
                    m_arrDirtyFields.Add("LicensePlate");
                m_osLicensePlate = value;
            }
        }
        private string m_osIssuingState;
        public string IssuingState
        {
            get { return m_osIssuingState; }
            set {
                if (m_osIssuingState != value)
                    m_arrDirtyFields.Add("IssuingState");
                m_osIssuingState = value;
            }
        }
        private string m_osVIN;
        public string VIN
        {
            get { return m_osVIN; }
            set {
                if (m_osVIN != value)
                    m_arrDirtyFields.Add("VIN");
                m_osVIN = value;
            }
        }
        private string m_osFirstName;
        public string FirstName
        {
            get { return m_osFirstName; }
            set {
                if (m_osFirstName != value)
                    m_arrDirtyFields.Add("FirstName");
                m_osFirstName = value;
            }
        }
        private string m_osMidInitial;
        public string MidInitial
        {
            get { return m_osMidInitial; }
            set {
                if (m_osMidInitial != value)
                    m_arrDirtyFields.Add("MidInitial");
                m_osMidInitial = value;
            }
        }
        private string m_osLastName;
        public string LastName
        {
            get { return m_osLastName; }
            set {
                if (m_osLastName != value)
                    m_arrDirtyFields.Add("LastName");
                m_osLastName = value; 
            }
        }
        private string m_osSex;
        public string Sex
        {
            get { return m_osSex; }
            set {
                if (m_osSex != value)
                    m_arrDirtyFields.Add("Sex");
                m_osSex = value; 
            }
        }
        /// <summary>
        /// DOB is an object, so != compares references. A date equal to the current one but
        /// arriving as a newly boxed value is still recorded as changed, while null replacing null
        /// is not.
        /// </summary>
        private object m_odDOB;
        public object DOB
        {
            get { return m_odDOB; }
            set {
                if (m_odDOB != value)
                    m_arrDirtyFields.Add("DOB");
                m_odDOB = value; 
            }
        }
        private string m_osAddress;
        public string Address
        {
            get { return m_osAddress; }
            set {
                if (m_osAddress != value)
                    m_arrDirtyFields.Add("Address");
                m_osAddress = value;
            }
        }
        private string m_osCity;
        public string City
        {
            get { return m_osCity; }
            set {
                if (m_osCity != value)
                    m_arrDirtyFields.Add("City");
                m_osCity = value; 
            }
        }
        private string m_osState;
        public string State
        {
            get { return m_osState; }
            set {
                if (m_osState != value)
                    m_arrDirtyFields.Add("State");
                m_osState = value; 
            }
        }
        private string m_osZip;
        public string Zip
        {
            get { return m_osZip; }
            set {
                if (m_osZip != value)
                    m_arrDirtyFields.Add("Zip");
                m_osZip = value; 
            }
        }
        private string m_osCounty;
        public string County
        {
            get { return m_osCounty; }
            set {
                if (m_osCounty != value)
                    m_arrDirtyFields.Add("County");
                m_osCounty = value;
            }
        }
        private string m_osDLNum;
        public string DLNum
        {
            get { return m_osDLNum; }
            set {
                if (m_osDLNum != value)
                    m_arrDirtyFields.Add("DLNum");
                m_osDLNum = value; 
            }
        }
        /// <summary>
        /// The owner fields are not tracked; SaveWIReport copies them to the report row only, never
        /// to the client record.
        /// </summary>
        private string m_osOwnerFirstName;
        public string OwnerFirstName
        {
            get { return m_osOwnerFirstName; }
            set { m_osOwnerFirstName = value; }
        }
        private string m_osOwnerMidInitial;
        public string OwnerMidInitial
        {
            get { return m_osOwnerMidInitial; }
            set { m_osOwnerMidInitial = value; }
        }
        private string m_osOwnerLastName;
        public string OwnerLastName
        {
            get { return m_osOwnerLastName; }
            set { m_osOwnerLastName = value; }
        }

        private string m_osOwnerAddress;
        public string OwnerAddress
        {
            get { return m_osOwnerAddress; }
            set { m_osOwnerAddress = value; }
        }
        private string m_osOwnerCity;
        public string OwnerCity
        {
            get { return m_osOwnerCity; }
            set { m_osOwnerCity = value; }
        }
        private string m_osOwnerState;
        public string OwnerState
        {
            get { return m_osOwnerState; }
            set { m_osOwnerState = value; }
        }
        private string m_osOwnerZip;
        public string OwnerZip
        {
            get { return m_osOwnerZip; }
            set { m_osOwnerZip = value; }
        }

        /// <summary>
        /// Validation checks Approved and Hide as booleans and Replaces as an integer; Approved and
        /// Hide are also in the required set.
        /// </summary>
        private object m_obApproved;
        public object Approved
        {
            get { return m_obApproved; }
            set { m_obApproved = value; }
        }
        /// <summary>
        /// On save this value is used only when the existing row was never sent; otherwise the new
        /// row points at the existing row's ID.
        /// </summary>
        private object m_oiReplaces;
        public object Replaces
        {
            get { return m_oiReplaces; }
            set { m_oiReplaces = value; }
        }
        private object m_obHide;
        public object Hide
        {
            get { return m_obHide; }
            set { m_obHide = value; }
        }

        /// <summary>
        /// Names of tracked properties changed since the last LoadWIReport; SaveWIReport reads it
        /// to decide which client and vehicle fields to overwrite. LoadWIReport replaces it with a
        /// new list after its assignments.
        /// </summary>
        List<string> m_arrDirtyFields = new List<string>();

        #endregion Properties

        #region WIReport Logic

        /// <summary>
        /// LoadRequiredFields
        /// </summary>
        public virtual void LoadRequiredWIReportFields()
        {
            // Clearing first keeps required flags from an earlier setup from carrying over,
            // leaving just these three fields required.
            ClearRequiredFields();
            SetRequiredField("WIReportID", true);
            SetRequiredField("Approved", true);
            SetRequiredField("Hide", true);
        }

        /// <summary>
        /// Validates WIReport
        /// </summary>
        /// <param name="SkipFields">List of fields to skip during validation</param>
        /// <returns>List of ValidationErrors</returns>
        public List<cValidationError> ValidateWIReport(List<string> SkipFields)
        {
            // Run on every call so the Validate helpers see the required set from
            // LoadRequiredWIReportFields, even if it was changed since the last validation.
            LoadRequiredWIReportFields();
            List<cValidationError> oValidationErrors = new List<cValidationError>();
            // Each check runs unless its property name is in SkipFields. List.Contains uses
            // ordinal, case-sensitive equality, so names must match exactly, and a null SkipFields
            // throws. Every helper is handed the same list, so results for all 32 fields gather in
            // the one list returned.
            if (!SkipFields.Contains("WIReportID"))
                ValidateInteger(this.WIReportID, "WIReportID", oValidationErrors);
            if (!SkipFields.Contains("SentDT"))
                ValidateDate(this.SentDT, "SentDT", oValidationErrors);
            if (!SkipFields.Contains("EventlogID"))
                ValidateInteger(this.EventlogID, "EventlogID", oValidationErrors);
            if (!SkipFields.Contains("ServiceDT"))
                ValidateDate(this.ServiceDT, "ServiceDT", oValidationErrors);
            if (!SkipFields.Contains("WIServiceType"))
                ValidateString(this.WIServiceType, "WIServiceType", oValidationErrors, 0, 8);
            if (!SkipFields.Contains("VehMake"))
                ValidateString(this.m_osVehMake, "VehMake", oValidationErrors, 0, 20);
            if (!SkipFields.Contains("VehModel"))
                ValidateString(this.m_osVehModel, "VehModel", oValidationErrors, 0, 20);
            if (!SkipFields.Contains("VehYear"))
                ValidateString(this.m_osVehYear, "VehYear", oValidationErrors, 0, 4);
            if (!SkipFields.Contains("LicensePlate"))
                ValidateString(this.m_osLicensePlate, "LicensePlate", oValidationErrors, 0, 50);
            if (!SkipFields.Contains("IssuingState"))
                ValidateString(this.m_osIssuingState, "IssuingState", oValidationErrors, 0, 2);
            if (!SkipFields.Contains("VIN"))
                ValidateString(this.m_osVIN, "VIN", oValidationErrors, 0, 25);
            if (!SkipFields.Contains("FirstName"))
                ValidateString(this.m_osFirstName, "FirstName", oValidationErrors, 0, 80);
            if (!SkipFields.Contains("MidInitial"))
                ValidateString(this.m_osMidInitial, "MidInitial", oValidationErrors, 0, 1);
            if (!SkipFields.Contains("LastName"))
                ValidateString(this.m_osLastName, "LastName", oValidationErrors, 0, 80);
            if (!SkipFields.Contains("Sex"))
                ValidateString(this.m_osSex, "Sex", oValidationErrors, 0, 1);
            if (!SkipFields.Contains("DOB"))
                ValidateDate(this.m_odDOB, "DOB", oValidationErrors, PlusCommon.SQLHelper.SqlSmallDateTimeMin, DateTime.Now.Date);
            if (!SkipFields.Contains("Address"))
                ValidateString(this.m_osAddress, "Address", oValidationErrors, 0, 40);
            if (!SkipFields.Contains("City"))
                ValidateString(this.m_osCity, "City", oValidationErrors, 0, 34);
            if (!SkipFields.Contains("State"))
                ValidateString(this.m_osState, "State", oValidationErrors, 0, 2);
            if (!SkipFields.Contains("Zip"))
                ValidateString(this.m_osZip, "Zip", oValidationErrors, 0, 10);
            if (!SkipFields.Contains("County"))
                ValidateString(this.m_osCounty, "County", oValidationErrors, 0, 11);
            if (!SkipFields.Contains("DLNum"))
                ValidateString(this.DLNum, "DLNum", oValidationErrors, 0, 25);
            if(!SkipFields.Contains("OwnerFirstName"))
                ValidateString(this.m_osOwnerFirstName, "OwnerFirstName", oValidationErrors, 0, 80);
            if (!SkipFields.Contains("OwnerMidInitial"))
                ValidateString(this.m_osOwnerMidInitial, "OwnerMidInitial", oValidationErrors, 0, 1);
            if (!SkipFields.Contains("OwnerLastName"))
                ValidateString(this.m_osOwnerLastName, "OwnerLastName", oValidationErrors, 0, 80);
            if (!SkipFields.Contains("OwnerAddress"))
                ValidateString(this.m_osOwnerAddress, "OwnerAddress", oValidationErrors, 0, 40);
            if (!SkipFields.Contains("OwnerCity"))
                ValidateString(this.m_osOwnerCity, "OwnerCity", oValidationErrors, 0, 34);
            if (!SkipFields.Contains("OwnerState"))
                ValidateString(this.m_osOwnerState, "OwnerState", oValidationErrors, 0, 2);
            if (!SkipFields.Contains("OwnerZip"))
                ValidateString(this.m_osOwnerZip, "OwnerZip", oValidationErrors, 0, 50);
            if (!SkipFields.Contains("Approved"))
                ValidateBoolean(this.m_obApproved, "Approved", oValidationErrors);
            if (!SkipFields.Contains("Replaces"))
                ValidateInteger(this.m_oiReplaces, "Replaces", oValidationErrors);
            if (!SkipFields.Contains("Hide"))
                ValidateBoolean(this.m_obHide, "Hide", oValidationErrors);
            return oValidationErrors;
        }

        /// <summary>
        /// Saves WIReport
        /// </summary>
        /// <param name="AuditID">Audit UserID</param>
        /// <param name="bSend">If true, then report was generated</param>
        /// <param name="bUpdate">If True, update client and vehicle</param>
        /// <returns>List of ValidationErrors</returns>
        public virtual List<cValidationError> SaveWIReport(WebUserID AuditID, bool bSend, bool bUpdate)
        {
            //Validate
            List<string> arrSkip = new List<string>();

            // arrSkip is empty, so every field is validated. On any failure the method returns
            // before reading or writing the repository.
            List<cValidationError> oValidationErrors = ValidateWIReport(arrSkip);
            if (oValidationErrors.Count > 0)
                return oValidationErrors;

            //Get the Repository
            IRepositoryJur oJurRepo = this.RepoJur();
            // -1 is the default used when WIReportID is empty, which normally makes the lookup
            // below find nothing and start a new report.
            var iWIReportID = cNull.ToSysInt32(this.WIReportID, -1);
            WIReport oWIReport = null;

            // A null result means no client or vehicle update below, and a brand-new report row
            // with no Replaces link from a stored row.
            oWIReport = oJurRepo.WIReports.FirstOrDefault(x => x.WIReportID == iWIReportID);
            cClient oClient = null;
            cVehicle oVehicle = null;
            // Client and vehicle records are touched only when bUpdate is set and a stored report
            // exists, because their IDs come from that report's event log.
            if (bUpdate && oWIReport != null)
            {
                // If the report has no event log or vehicle, both IDs stay 0 and are passed as
                // they are to LoadClient and LoadVehicle.
                long iClientID = 0, iVehicleID = 0;
                if (oWIReport.EventLog != null && oWIReport.EventLog.Vehicle != null)
                {
                    iVehicleID = oWIReport.EventLog.VehicleID.Value;
                    // A vehicle with no ClientID yields 0.
                    iClientID = oWIReport.EventLog.Vehicle.ClientID.HasValue ? (long)oWIReport.EventLog.Vehicle.ClientID : 0;
                }
                // A client object is built only if at least one of these eleven fields was edited.
                // Untouched fields keep what LoadClient read, so a caller who edited only LastName
                // overwrites only the client's last name.
                if (m_arrDirtyFields.Contains("FirstName") || m_arrDirtyFields.Contains("MidInitial") ||
                    m_arrDirtyFields.Contains("LastName") || m_arrDirtyFields.Contains("Sex") ||
                    m_arrDirtyFields.Contains("DOB") || m_arrDirtyFields.Contains("Address") ||
                    m_arrDirtyFields.Contains("City") || m_arrDirtyFields.Contains("State") ||
                    m_arrDirtyFields.Contains("Zip") || m_arrDirtyFields.Contains("County") ||
                    m_arrDirtyFields.Contains("DLNum"))
                {
                    oClient = cPlusBusiBase.Create<cClient>(this.JurInfo());
                    oClient.LoadClient(iClientID);
                    if (m_arrDirtyFields.Contains("FirstName"))
                        oClient.FirstName = this.FirstName;
                    if (m_arrDirtyFields.Contains("MidInitial"))
                        oClient.MidName = this.MidInitial;
                    if (m_arrDirtyFields.Contains("LastName"))
                        oClient.LastName = this.LastName;
                    // The client record gets Sex upper-cased, e.g. "m" becomes "M", while the
                    // report row keeps it as entered; null passes through unchanged.
                    if (m_arrDirtyFields.Contains("Sex"))
                        oClient.Sex = this.Sex == null ? null : this.Sex.ToUpper();
                    if (m_arrDirtyFields.Contains("DOB"))
                        oClient.DOB = this.DOB;
                    // On the client, Address maps to HomeAddr1 and MidInitial to MidName.
                    if (m_arrDirtyFields.Contains("Address"))
                        oClient.HomeAddr1 = this.Address;
                    if (m_arrDirtyFields.Contains("City"))
                        oClient.City = this.City;
                    if (m_arrDirtyFields.Contains("State"))
                        oClient.State = this.State;
                    if (m_arrDirtyFields.Contains("Zip"))
                        oClient.Zip = this.Zip;
                    if (m_arrDirtyFields.Contains("County"))
                        oClient.County = this.County;
                    if (m_arrDirtyFields.Contains("DLNum"))
                        oClient.DLNum = this.DLNum;

                    // This assignment replaces oValidationErrors, which is empty here because the
                    // earlier check returned on any error.
                    oValidationErrors = oClient.ValidateClient(arrSkip);
                }

                // The same pattern for the vehicle over five fields; VehModel is written to the
                // vehicle's Model.
                if (m_arrDirtyFields.Contains("VIN") || m_arrDirtyFields.Contains("LicensePlate") ||
                    m_arrDirtyFields.Contains("IssuingState") || m_arrDirtyFields.Contains("VehYear") ||
                    m_arrDirtyFields.Contains("VehModel"))
                {
                    oVehicle = cPlusBusiBase.Create<cVehicle>(this.JurInfo());
                    oVehicle.LoadVehicle(iVehicleID);
                    if (m_arrDirtyFields.Contains("VIN"))
                        oVehicle.VIN = this.VIN;
                    if (m_arrDirtyFields.Contains("LicensePlate"))
                        oVehicle.LicensePlate = this.LicensePlate;
                    if (m_arrDirtyFields.Contains("IssuingState"))
                        oVehicle.IssuingState = this.IssuingState;
                    if (m_arrDirtyFields.Contains("VehYear"))
                        oVehicle.VehYear = this.VehYear;
                    if (m_arrDirtyFields.Contains("VehModel"))
                        oVehicle.Model = this.VehModel;

                    // Vehicle errors are handed to JoinCollections together with
                    // oValidationErrors, and the count check below reads oValidationErrors before
                    // any report row is written.
                    cValidationError.JoinCollections(oValidationErrors, oVehicle.ValidateVehicle(arrSkip));
                }
            }
            // Returning here leaves the repository untouched and the client and vehicle objects
            // unsaved.
            if (oValidationErrors.Count > 0)
                return oValidationErrors;

            // Either branch adds a new WIReport row. An existing row is never edited, so each save
            // keeps the earlier row and creates another beside it.
            if (oWIReport == null)
            {
                oWIReport = new WIReport();
                oWIReport.AddDT = DateTime.Now;
                oJurRepo.WIReports.Add(oWIReport);
            }
            else
            {
                // The old row's SentDT and ID are read first because oWIReport is then pointed at
                // the new row and the old one is no longer reachable through it.
                DateTime? oSentDT = oWIReport.SentDT;
                int oWIReportID = oWIReport.WIReportID;

                oWIReport = new WIReport();
                oWIReport.AddDT = DateTime.Now;
                oJurRepo.WIReports.Add(oWIReport);

                // If the old row was sent, the new row replaces it: saving over sent report 40
                // gives a new row with Replaces = 40. If it was never sent, the new row takes this
                // object's Replaces, or -1 when empty. After a LoadWIReport that is the old row's
                // own Replaces, so the link to the last sent report carries over.
                if (!cNull.IsNullVal(oSentDT))
                {
                    oWIReport.Replaces = oWIReportID;
                }
                else
                {
                    oWIReport.Replaces = cNull.ToSysInt32(this.Replaces, -1);
                }
            }

            // Every property is copied, edited or not, so the new row is a full snapshot of this
            // object.
            oWIReport.SentDT = cNull.ToNDateTime(this.SentDT);
            oWIReport.EventlogID = cNull.ToNInt32(this.EventlogID);
            oWIReport.ServiceDT = cNull.ToNDateTime(this.ServiceDT);
            oWIReport.WIServiceType = cNull.ToNString(this.WIServiceType);
            oWIReport.VehMake = cNull.ToNString(this.VehMake);
            oWIReport.VehModel = cNull.ToNString(this.VehModel);
            oWIReport.VehYear = cNull.ToNString(this.VehYear);
            oWIReport.LicensePlate = cNull.ToNString(this.LicensePlate);
            oWIReport.IssuingState = cNull.ToNString(this.IssuingState);
            oWIReport.VIN = cNull.ToNString(this.VIN);
            oWIReport.FirstName = cNull.ToNString(this.FirstName);
            oWIReport.MidInitial = cNull.ToNString(this.MidInitial);
            oWIReport.LastName = cNull.ToNString(this.LastName);
            oWIReport.Sex = cNull.ToNString(this.Sex);
            oWIReport.DOB = cNull.ToNDateTime(this.DOB);
            oWIReport.Address = cNull.ToNString(this.Address);
            oWIReport.City = cNull.ToNString(this.City);
            oWIReport.State = cNull.ToNString(this.State);
            oWIReport.Zip = cNull.ToNString(this.Zip);
            oWIReport.County = cNull.ToNString(this.County);
            oWIReport.DLNum = cNull.ToNString(this.DLNum);
            oWIReport.OwnerFirstName = cNull.ToNString(this.OwnerFirstName);
            oWIReport.OwnerMidInitial = cNull.ToNString(this.OwnerMidInitial);
            oWIReport.OwnerLastName = cNull.ToNString(this.OwnerLastName);
            oWIReport.OwnerAddress = cNull.ToNString(this.OwnerAddress);
            oWIReport.OwnerCity = cNull.ToNString(this.OwnerCity);
            oWIReport.OwnerState = cNull.ToNString(this.OwnerState);
            oWIReport.OwnerZip = cNull.ToNString(this.OwnerZip);
            // Accepted comes from the bSend argument of this call, not from any stored value.
            oWIReport.Approved = cNull.ToSysBoolean(this.Approved);
            oWIReport.Hide = cNull.ToSysBoolean(this.Hide);
            oWIReport.Accepted = cNull.ToSysBoolean(bSend);
            // One SaveChanges writes the new report row. The client and vehicle saves happen after
            // this call, each on its own object.
            oJurRepo.SaveChanges();

            // The new ID is copied back, so a further save from this object finds this row and
            // adds yet another that replaces or inherits from it.
            this.WIReportID = oWIReport.WIReportID;
            if (bUpdate)
            {
                // oClient and oVehicle are non-null only when their fields were edited, so a
                // bUpdate save without such edits writes the report row alone.
                if (oClient != null)
                {
                    oClient.SaveClient(AuditID, false);
                }
                if (oVehicle != null)
                {
                    oVehicle.SaveVehicle(AuditID, false);
                }
            }
            // Reached only after both count checks passed, so a successful save returns an empty
            // list.
            return oValidationErrors;
        }

        /// <summary>
        /// Loads WIReport
        /// </summary>
        /// <param name="iWIReportID">WIReport ID</param>
        public virtual void LoadWIReport(int iWIReportID)
        {
            //Get the Repository
            IRepositoryJur oJurRepo = this.RepoJur();

            //Query
            WIReportDO oWIReport = oJurRepo.WIReports.FirstOrDefault(x => x.WIReportID == iWIReportID);
            // An unknown ID is not an error: an empty record is used, so every property comes back
            // empty while WIReportID still takes the requested value.
            if (oWIReport == null)
                oWIReport = new WIReportDO();

            this.WIReportID = iWIReportID;
            this.SentDT = cNull.ToN(oWIReport.SentDT);
            this.EventlogID = cNull.ToN(oWIReport.EventlogID);
            this.ServiceDT = cNull.ToN(oWIReport.ServiceDT);
            this.WIServiceType = cNull.ToNString(oWIReport.WIServiceType);
            this.VehMake = cNull.ToNString(oWIReport.VehMake);
            this.VehModel = cNull.ToNString(oWIReport.VehModel);
            this.VehYear = cNull.ToNString(oWIReport.VehYear);
            this.LicensePlate = cNull.ToNString(oWIReport.LicensePlate);
            this.IssuingState = cNull.ToNString(oWIReport.IssuingState);
            this.VIN = cNull.ToNString(oWIReport.VIN);
            this.FirstName = cNull.ToNString(oWIReport.FirstName);
            this.MidInitial = cNull.ToNString(oWIReport.MidInitial);
            this.LastName = cNull.ToNString(oWIReport.LastName);
            this.Sex = cNull.ToNString(oWIReport.Sex);
            this.DOB = cNull.ToN(oWIReport.DOB);
            this.Address = cNull.ToNString(oWIReport.Address);
            this.City = cNull.ToNString(oWIReport.City);
            this.State = cNull.ToNString(oWIReport.State);
            this.Zip = cNull.ToNString(oWIReport.Zip);
            this.County = cNull.ToNString(oWIReport.County);
            this.DLNum = cNull.ToNString(oWIReport.DLNum);
            this.OwnerFirstName = cNull.ToNString(oWIReport.OwnerFirstName);
            this.OwnerMidInitial = cNull.ToNString(oWIReport.OwnerMidInitial);
            this.OwnerLastName = cNull.ToNString(oWIReport.OwnerLastName);
            this.OwnerAddress = cNull.ToNString(oWIReport.OwnerAddress);
            this.OwnerCity = cNull.ToNString(oWIReport.OwnerCity);
            this.OwnerState = cNull.ToNString(oWIReport.OwnerState);
            this.OwnerZip = cNull.ToNString(oWIReport.OwnerZip);
            this.Approved = cNull.ToN(oWIReport.Approved);
            this.Replaces = cNull.ToN(oWIReport.Replaces);
            this.Hide = cNull.ToN(oWIReport.Hide);

            // Replaced last, after every setter above has logged its assignment, so only edits
            // made after loading count for SaveWIReport. Moving this line earlier would leave
            // loaded fields marked as dirty.
            m_arrDirtyFields = new List<string>(); //Clear Dirty Fields
        }

        /// <summary>
        /// Loads the fields to show
        /// </summary>
        public virtual void LoadGetWIReportFields()
        {
            // Clears the show set, then flags all 32 properties, the same names ValidateWIReport
            // checks.
            ClearShowFields();
            SetShowField("WIReportID", true);
            SetShowField("SentDT", true);
            SetShowField("EventlogID", true);
            SetShowField("ServiceDT", true);
            SetShowField("WIServiceType", true);
            SetShowField("VehMake", true);
            SetShowField("VehModel", true);
            SetShowField("VehYear", true);
            SetShowField("LicensePlate", true);
            SetShowField("IssuingState", true);
            SetShowField("VIN", true);
            SetShowField("FirstName", true);
            SetShowField("MidInitial", true);
            SetShowField("LastName", true);
            SetShowField("Sex", true);
            SetShowField("DOB", true);
            SetShowField("Address", true);
            SetShowField("City", true);
            SetShowField("State", true);
            SetShowField("Zip", true);
            SetShowField("County", true);
            SetShowField("DLNum", true);
            SetShowField("OwnerFirstName", true);
            SetShowField("OwnerMidInitial", true);
            SetShowField("OwnerLastName", true);
            SetShowField("OwnerAddress", true);
            SetShowField("OwnerCity", true);
            SetShowField("OwnerState", true);
            SetShowField("OwnerZip", true);
            SetShowField("Approved", true);
            SetShowField("Replaces", true);
            SetShowField("Hide", true);
        }

        #endregion WIReport Logic

        #region Reports

        /// <summary>
        /// Search filter for the exception list. ServiceDT is a non-nullable DateTime, so an unset
        /// criteria object holds DateTime.MinValue there, and ClientID is kept as text.
        /// </summary>
        [Serializable]
        public class cWIReportSearchCriteria
        {
            public string ClientID { get; set; }
            public string FirstName { get; set; }
            public string LastName { get; set; }
            public string ServiceType { get; set; }
            public DateTime ServiceDT { get; set; }
            public string DLNum { get; set; }
        }

        /// <summary>
        /// One row of the paged exception list; ClientID is a long while the report and event log
        /// IDs are ints.
        /// </summary>
        public class WIReportList
        {
            public int WIReportID { get; set; }
            public long ClientID { get; set; }
            public int EventlogID { get; set; }
            public string FirstName { get; set; }
            public string LastName { get; set; }
            public DateTime ServiceDT { get; set; }
            public string Service { get; set; }
        }


        #endregion Reports

        #region ExceptionList Report

        /// <summary>
        /// One stored error of a report, with its code, a description and whether it has been
        /// corrected.
        /// </summary>
        public class cWIExceptionListReportDR
        {
            public int WIReportID { get; set; }
            public string WIErrorCode { get; set; }
            public string Description { get; set; }
            public bool Corrected { get; set; }
        }

        public virtual List<cWIExceptionListReportDR> GetWIExceptionListReport(int iWIReportID)
        {
            //Get the repo
            IRepositoryJur oJurRepo = this.RepoJur();

            // The query is only built here and runs at ToList. An error whose WIErrorCode1 record
            // is missing shows "?" as its description, and a report with no errors gives an empty
            // list.
            var oErrors = oJurRepo.WIErrors.Where(x => x.WIReportID == iWIReportID)
                .Select(x => new cWIExceptionListReportDR()
                {
                    WIReportID = x.WIReportID,
                    WIErrorCode = x.WIErrorCode,
                    Description = x.WIErrorCode1 == null ? "?" : x.WIErrorCode1.Description,
                    Corrected = x.Corrected
                });
            return oErrors.ToList();
        }

        #endregion ExceptionList Report

        /// <summary>
        /// iCurrentPage is 1-based. Rows are ordered newest ServiceDT first, and page n skips n-1
        /// pages: page 3 with 25 per page skips 50 rows and returns up to 25.
        /// </summary>
        public virtual List<WIReportList> GetWIExceptionList(ReportStatusID iReportStatusID, int iCurrentPage, int iPageSize, cWIReportSearchCriteria crit)
        {
            // Ordering and paging are added to the query from ExceptionListQ before ToList runs
            // it.
            var joinedTable = ExceptionListQ(iReportStatusID, crit);
            var dataOrderedPaged = joinedTable.OrderByDescending(w=> w.ServiceDT).Skip(iPageSize * (iCurrentPage - 1))
                .Take(iPageSize);
            return dataOrderedPaged.ToList();
        }


    }
}
