using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Xml.Serialization;
using PlusBusiCommon;
using PlusCommon;
using PlusDataMgr;
using PlusDataTransfer;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>Client business rules shared by the client classes and the client lists.</summary>
    [Serializable]
    public class cClientBusi : cPlusBusiBase
    {
        public cClientBusi() { }

        public cClientBusi(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        /// <summary>
        /// The licence number in its stored form (upper case, without spaces and dashes), or null
        /// with the reason in sErrMsg when it can't be one.
        /// </summary>
        public static string Validate_DLNum_Format(string sDLNum, string sDLState, out string sErrMsg)
        {
            string sDLNumFr = Regex.Replace(sDLNum ?? "", @"[\s-]", "").ToUpperInvariant();
            sErrMsg = "";
            if (sDLNumFr.Length == 0 || sDLNumFr.Length > ClientDO.k_DLNum_Len_Max || !Regex.IsMatch(sDLNumFr, "^[A-Z0-9]+$"))
            {
                sErrMsg = "Please enter a valid driver's license number" + (string.IsNullOrEmpty(sDLState) ? "" : " for " + sDLState);
                return null;
            }
            return sDLNumFr;
        }
    }

    /// <summary>
    /// The client's fields as the forms and the web service carry them (strings, other values as
    /// entered), their checks, and loading/saving them as a PlusDomain Client.
    /// </summary>
    [Serializable]
    public class cClientCommon : cClientBusi
    {
        public cClientCommon() { }

        public cClientCommon(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public object ClientID { get; set; }
        public ClientStatusID ClientStatusID { get; set; }
        public object LocationID { get; set; }
        public string FirstName { get; set; }
        public string MidName { get; set; }
        public string LastName { get; set; }
        public object NameSuffixID { get; set; }
        public object DOB { get; set; }
        public string Sex { get; set; }
        public string HomeAddr1 { get; set; }
        public string HomeAddr2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string Country { get; set; }
        public string County { get; set; }
        public string BillAddr1 { get; set; }
        public string BillAddr2 { get; set; }
        public string BillCity { get; set; }
        public string BillState { get; set; }
        public string BillZip { get; set; }
        public string BillCountry { get; set; }
        public string HomePhone { get; set; }
        public string WorkPhone { get; set; }
        public string WorkExtension { get; set; }
        public string CellPhone { get; set; }
        public string Email { get; set; }
        public string Employer { get; set; }
        public string DLNum { get; set; }
        public string DLState { get; set; }
        public string SSN { get; set; }
        public string CaseNum { get; set; }
        public string CourtName { get; set; }
        public string Referral { get; set; }
        public string Program { get; set; }
        public object ProgramTypeID { get; set; }
        public object ProgStartDate { get; set; }
        public object ProgEndDate { get; set; }
        public object ProgApprovalDate { get; set; }
        public object ProgEOPEligibleDate { get; set; }
        public object ProgSuspendDT { get; set; }
        public object ConvictedDT { get; set; }
        public object InstByDt { get; set; }
        public RegionID? ConvictionStateID { get; set; }
        public object ConvictionCountyID { get; set; }
        public object ReportingAgencyID { get; set; }
        public object ClientTypeID { get; set; }
        public object LanguageID { get; set; }
        public object OptionSettingID { get; set; }
        public object UnifiedOptionID { get; set; }
        public object FeeGroupID { get; set; }
        public object FeeGroupTypeID { get; set; }
        public object Indigent { get; set; }
        public object ProtPlan { get; set; }
        public object LossProtection { get; set; }
        public object MonitorDiscount { get; set; }
        public object MonIntvl { get; set; }
        public string MonIntvlUnit { get; set; }
        public object Period { get; set; }
        public object InstallFee { get; set; }
        public object MonitorFee { get; set; }
        public object RemovalFee { get; set; }
        public object PreferredContactID { get; set; }
        public object HearAboutID { get; set; }
        public object PromoID { get; set; }
        public string AlertMessage { get; set; }
        /// <summary>The licence number as loaded; the licence checks run again only on a changed number.</summary>
        public string OrigDLNum { get; set; }

        /// <summary>The client fields a client form shows where the jurisdiction adds none.</summary>
        protected static readonly string[] k_aClientFields = { "FirstName", "MidName", "LastName", "NameSuffixID", "DOB", "Sex",
            "HomeAddr1", "HomeAddr2", "City", "State", "Zip", "Country", "County", "BillAddr1", "BillAddr2", "BillCity", "BillState",
            "BillZip", "BillCountry", "HomePhone", "WorkPhone", "WorkExtension", "CellPhone", "Email", "Employer", "DLNum", "DLState",
            "CaseNum", "CourtName", "ProgramTypeID", "ProgStartDate", "ProgEndDate", "ProgApprovalDate", "ProgEOPEligibleDate",
            "ConvictionStateID", "ConvictionCountyID", "ClientTypeID", "LanguageID", "FeeGroupID", "Indigent", "ProtPlan",
            "MonitorDiscount", "MonIntvl", "MonIntvlUnit", "PreferredContactID" };

        private static readonly PlusDomain.ProgramTypeID[] sm_aNoConvictionPrograms = { PlusDomain.ProgramTypeID.Voluntary, PlusDomain.ProgramTypeID.Commercial, PlusDomain.ProgramTypeID.Other };

        /// <summary>A program a court or an agency orders names the conviction's state and county; voluntary, commercial and other programs do not.</summary>
        public static bool IsConvictionCountyRequired(PlusDomain.ProgramTypeID iProgramTypeID)
        {
            return !sm_aNoConvictionPrograms.Contains(iProgramTypeID);
        }

        /// <summary>Fields a client can't be saved without, where the jurisdiction adds none.</summary>
        protected static readonly string[] k_aRequiredFields = { "FirstName", "LastName", "DOB", "HomeAddr1", "City", "State", "Zip", "DLNum" };

        public virtual void Val_Check_DLNum(List<cValidationError> oValErrCol)
        {
            ValidateString(DLNum, "DLNum", oValErrCol, 1, ClientDO.k_DLNum_Len_Max);
        }

        /// <summary>Checks every field not skipped against the required list now loaded.</summary>
        protected List<cValidationError> ValidateClientFields(List<string> SkipFields)
        {
            List<cValidationError> oValErrCol = new List<cValidationError>();
            SkipFields = SkipFields ?? new List<string>();
            ValidateFieldsAs(typeof(ClientDO), typeof(cClientCommon).GetProperties(BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly)
                .Select(p => p.Name).Where(n => n != "DLNum" && n != "OrigDLNum" && !SkipFields.Contains(n)), oValErrCol);
            if (!SkipFields.Contains("DLNum"))
                Val_Check_DLNum(oValErrCol);
            return oValErrCol;
        }

        public Client GetClient(long iClientID)
        {
            return RepoJur().Clients.FirstOrDefault(x => x.ClientID == iClientID);
        }

        public virtual void LoadClient(long iClientID)
        {
            Client oClient = GetClient(iClientID);
            if (oClient == null)
                return;
            CopyFields(oClient, this);
            OrigDLNum = DLNum;
        }

        /// <summary>Writes the fields to the stored client (a new one when ClientID is not set) and keeps its ID.</summary>
        protected void SaveClientFields(WebUserID AuditID)
        {
            long iClientID = cNull.ToSysInt64(ClientID);
            Client oClient = iClientID > 0 ? GetClient(iClientID) : null;
            if (oClient == null)
            {
                oClient = new Client { AddBy = (int)AuditID, AddDT = DateTime.Now };
                RepoJur().Clients.Add(oClient);
            }
            CopyFields(this, oClient);
            if (iClientID > 0) oClient.ClientID = iClientID;
            oClient.ModBy = (int)AuditID;
            oClient.ModDT = DateTime.Now;
            RepoJur().SaveChanges();
            ClientID = oClient.ClientID;
            OrigDLNum = DLNum;
        }
    }

    /// <summary>A client: the fields the jurisdiction shows and requires, its checks and its saving.</summary>
    [Serializable]
    public class cClient : cClientCommon
    {
        public cClient() { }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        /// <summary>MN grant enrolment (SELTEZA shows it).</summary>
        public object GrantEnroll { get; set; }
        /// <summary>CA interlock cup (BELTEVIO shows it).</summary>
        public object InterlockCup { get; set; }

        /// <summary>The page (with its query so far) of the jurisdiction's lockout report.</summary>
        public virtual string LockoutReportURL
        {
            get { return "client.aspx?mode=lockout&"; }
        }

        /// <summary>Whether the program's start date is checked when the client is serviced.</summary>
        public virtual bool VerifyProgramStart
        {
            get { return false; }
        }

        public virtual void LoadGetClientFields()
        {
            ClearShowFields();
            foreach (string sField in k_aClientFields)
                SetShowField(sField, true);
        }

        public virtual void LoadRequiredClientFields()
        {
            ClearRequiredFields();
            foreach (string sField in k_aRequiredFields)
                SetRequiredField(sField, true);
        }

        /// <summary>The fields required when a client comes in through the web service: the names.</summary>
        public virtual void LoadRequiredServiceClientFields()
        {
            ClearRequiredFields();
            SetRequiredField("FirstName", true);
            SetRequiredField("LastName", true);
        }

        public virtual void LoadAllowEditClientFields()
        {
            m_aDisableEditFields.Clear();
        }

        /// <summary>Checks the fields against the required list the caller loaded.</summary>
        public virtual List<cValidationError> ValidateClient(List<string> SkipFields)
        {
            return ValidateClientFields(SkipFields);
        }

        /// <summary>Checks (with the service's or the client's required fields) and saves when there is no error.</summary>
        public virtual List<cValidationError> SaveClient(WebUserID AuditID, bool bFromService = false)
        {
            if (bFromService)
                LoadRequiredServiceClientFields();
            else
                LoadRequiredClientFields();
            List<cValidationError> oValErrCol = ValidateClient(new List<string>());
            if (oValErrCol.Count == 0)
                SaveClientFields(AuditID);
            return oValErrCol;
        }

        public virtual cClientHeaderInfo GetClientHeaderInfo(long iClientID, bool bGetAdditionalInfo = false, int iCallingWebUserID = 1)
        {
            return new cClientHeaderInfo();
        }

        /// <summary>The other jurisdictions that keep a client with this client's licence (number and state).</summary>
        public List<cTupleID> GetClientJurisdictions(long iClientID, JurisdictionID iJurisdictionID)
        {
            return ALRIREX.cProcCall.Rows<cTupleID>(SQLHelper.GetConnectionFrom(GetConnectionStringJur()), "usp_Client_GetJurisdictions",
                new { ClientID = iClientID, JurisdictionID = (int)iJurisdictionID });
        }

        /// <summary>The client's photo as the event log reading stores it (setting ClientPhotoDir, file (ClientID)_ClientImage.bmp); "" without one.</summary>
        public string GetClientImageFilePath(long iClientID)
        {
            KeyValueConfigurationElement oDir = ConfigInfo().Config.AppSettings.Settings["ClientPhotoDir"];
            string sPath = oDir == null || string.IsNullOrEmpty(oDir.Value) ? "" : Path.Combine(oDir.Value, iClientID + "_ClientImage.bmp");
            return File.Exists(sPath) ? sPath : "";
        }

        /// <summary>The days the client's vehicles have had a unit installed, over all installs (an open one counts to today).</summary>
        public int GetTotalInstallDayByClientID(long iClientID)
        {
            return RepoJur().Vehicles.Where(v => v.ClientID == iClientID).SelectMany(v => v.Installs).Where(i => i.InstDate != null).ToList()
                .Sum(i => ((i.RemDate ?? DateTime.Now) - i.InstDate.Value).Days);
        }

        /// <summary>When the client last logged in to the client portal, as the client header shows it.</summary>
        public string GetCPClientLastLoginDateMessageByClientID(long iClientID, int iJurisdictionID, int iWebUserID)
        {
            DateTime? dLast = new cClientPortalMgr().GetCPClientsByClientID(iClientID, iJurisdictionID).Max(x => x.LastLoginDate);
            return dLast == null ? "No portal login yet" : "Last portal login: " + dLast.Value.ToString("g");
        }

        /// <summary>The licence status from the jurisdiction's licence service; null where it has none.</summary>
        public virtual ArisResponse GetClientLicenseStatus(string sDLNum)
        {
            return null;
        }

        /// <summary>Takes the licence service's answer into the client; jurisdictions without one have nothing to take.</summary>
        public virtual List<cValidationError> UpdateClientWithInfoFromAris(WebUserID webUserID, ArisResponse oArisResponse)
        {
            return new List<cValidationError>();
        }

        /// <summary>The client's vehicle that has the unit sSerial installed, or null.</summary>
        public virtual cClientVehicleVerifyDR GetClientVehicleVerify(long iClientID, string sSerial)
        {
            Vehicle oVehicle = RepoJur().Vehicles.FirstOrDefault(v => v.ClientID == iClientID
                && v.Installs.Any(i => i.RemDate == null && i.Unit.Serial == sSerial));
            if (oVehicle == null)
                return null;
            cClientVehicleVerifyDR oDR = new cClientVehicleVerifyDR();
            CopyFields(oVehicle.Client, oDR);
            CopyFields(oVehicle, oDR);
            return oDR;
        }
    }

    /// <summary>A client being enrolled.</summary>
    [Serializable]
    public class cClientEnroll : cClientCommon
    {
        public cClientEnroll() { }

        public cClientEnroll(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public object GrantEnroll { get; set; }
        public object InterlockCup { get; set; }

        public virtual void LoadGetClientEnrollFields()
        {
            ClearShowFields();
            foreach (string sField in k_aClientFields)
                SetShowField(sField, true);
        }

        public virtual void LoadRequiredClientEnrollFields()
        {
            ClearRequiredFields();
            foreach (string sField in k_aRequiredFields)
                SetRequiredField(sField, true);
        }

        /// <summary>Loads the enrolment's required fields and checks.</summary>
        public virtual List<cValidationError> ValidateClientEnroll(List<string> SkipFields)
        {
            LoadRequiredClientEnrollFields();
            return ValidateClientFields(SkipFields);
        }

        /// <summary>Checks and, without errors, saves the new client (iLeadID: the lead it came from).</summary>
        public virtual List<cValidationError> SaveClientEnroll(WebUserID AuditID, int iLeadID = 0, List<cValidationError> oWarningList = null, bool bIsMMUOnly = false)
        {
            List<cValidationError> oValErrCol = ValidateClientEnroll(new List<string>());
            if (oValErrCol.Count == 0)
                SaveClientFields(AuditID);
            return oValErrCol;
        }
    }
}
