/*
 * Holds one vehicle record for the NM report, including name, relay and serial fields, and moves
 * it between callers and cNMReportMgr. SaveNMVehicle writes only when ValidateNMVehicle, run with
 * an empty skip list, returns no errors, and then copies the saved ID back. Unlike the client and
 * device classes, this class keeps no manager field. SaveNMVehicle, LoadNMVehicle and
 * GetNMVehicleListSearch each build a new cNMReportMgr from ConfigInfo() and the jurisdiction
 * connection string, so nothing is shared between calls. The required and shown field sets are
 * cleared and refilled each time their Load methods run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PlusCommon;
using PlusDataTransfer;
using PlusDataMgr;
using PlusBusi;
using PlusBusiCommon;

namespace PRITERIX
{
    [Serializable()]
    public class cNMVehicle : cPlusBusiBase
    {
        public cNMVehicle()
            : base()
        {
        }
        public cNMVehicle(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        {
        }
        
        /// <summary>
        /// Held as object so SaveNMVehicle can convert it with ToSysInt32 and -1 as the second
        /// argument; after a save it holds the ID read back.
        /// </summary>
        public object NMVehicleID {get; set;}
        public object DateSent {get; set;}
        public string VIN {get; set;}
        /// <summary>
        /// RegistrationYear and ModelYear are objects that are validated as strings with an upper
        /// bound of 4, saved through ToSysString and loaded through ToN.
        /// </summary>
        public object RegistrationYear {get; set;}
        public string LicensePlate {get; set;}
        public string Make {get; set;}
        public string Model {get; set;}
        public object ModelYear {get; set;}
        public string RegistrationState {get; set;}
        public string Color {get; set;}
        public string TitleNumber {get; set;}
        public string FirstName {get; set;}
        public string MiddleName {get; set;}
        public string LastName {get; set;}
        public string RelayNum {get; set;}
        public string ModelNumber {get; set;}
        public string SerialNum {get; set;}
        public object Exception {get; set;}

       /// <summary>
       /// Leaves NMVehicleID as the only required field and replaces whatever the set held before.
       /// </summary>
       public virtual void LoadRequiredNMVehicleFields()
        {
            ClearRequiredFields();
            SetRequiredField("NMVehicleID", true);
        }

        /// <summary>
        /// Checks every property except those named in SkipFields, using an exact, case-sensitive
        /// match, and collects all failures. The name fields here have an upper bound of 75, wider
        /// than the 20 and 30 used by cNMClient. A 40-character last name is therefore within this
        /// bound but over the client's 30.
        /// </summary>
        public List<cValidationError> ValidateNMVehicle(List<string> SkipFields)
        {
            LoadRequiredNMVehicleFields();
            List<cValidationError> arrBrokenRules = new List<cValidationError>();

            if (!SkipFields.Contains("NMVehicleID"))
                ValidateInteger(NMVehicleID, "NMVehicleID", arrBrokenRules, null, null, "");
            if (!SkipFields.Contains("DateSent"))
                ValidateDate(DateSent, "DateSent", arrBrokenRules, System.DateTime.MinValue, System.DateTime.MinValue, "");
            if (!SkipFields.Contains("VIN"))
                ValidateString(VIN, "VIN", arrBrokenRules, 0, 25, "");
            if (!SkipFields.Contains("RegistrationYear"))
                ValidateString(RegistrationYear, "RegistrationYear", arrBrokenRules, 0, 4, "");
            if (!SkipFields.Contains("LicensePlate"))
                ValidateString(LicensePlate, "LicensePlate", arrBrokenRules, 0, 10, "");
            if (!SkipFields.Contains("Make"))
                ValidateString(Make, "Make", arrBrokenRules, 0, 40, "");
            if (!SkipFields.Contains("Model"))
                ValidateString(Model, "Model", arrBrokenRules, 0, 50, "");
            if (!SkipFields.Contains("ModelYear"))
                ValidateString(ModelYear, "ModelYear", arrBrokenRules, 0, 4, "");
            if (!SkipFields.Contains("RegistrationState"))
                ValidateString(RegistrationState, "RegistrationState", arrBrokenRules, 0, 2, "");
            if (!SkipFields.Contains("Color"))
                ValidateString(Color, "Color", arrBrokenRules, 0, 25, "");
            if (!SkipFields.Contains("TitleNumber"))
                ValidateString(TitleNumber, "TitleNumber", arrBrokenRules, 0, 50, "");
            if (!SkipFields.Contains("FirstName"))
                ValidateString(FirstName, "FirstName", arrBrokenRules, 0, 75, "");
            if (!SkipFields.Contains("MiddleName"))
                ValidateString(MiddleName, "MiddleName", arrBrokenRules, 0, 75, "");
            if (!SkipFields.Contains("LastName"))
                ValidateString(LastName, "LastName", arrBrokenRules, 0, 75, "");
            if (!SkipFields.Contains("RelayNum"))
                ValidateString(RelayNum, "RelayNum", arrBrokenRules, 0, 8, "");
            if (!SkipFields.Contains("ModelNumber"))
                ValidateString(ModelNumber, "ModelNumber", arrBrokenRules, 0, 8, "");
            if (!SkipFields.Contains("SerialNum"))
                ValidateString(SerialNum, "SerialNum", arrBrokenRules, 0, 8, "");
            if (!SkipFields.Contains("Exception"))
                ValidateInteger(Exception, "Exception", arrBrokenRules, null, null, "");
            return arrBrokenRules;
        }

        /// <summary>
        /// Validation runs first with no fields skipped. Only an empty error list leads to the
        /// write, and that same empty list is returned.
        /// </summary>
        public virtual List<cValidationError> SaveNMVehicle()
        {
            List<String> SkipFields = new List<String>();
            List<cValidationError> arrBrokenRules = ValidateNMVehicle(SkipFields);
            if (arrBrokenRules.Count == 0)
            {
                cNMVehicleGridData params1 = new cNMVehicleGridData();
                params1.NMVehicleID = cNull.ToSysInt32(NMVehicleID, -1);
                params1.DateSent = cNull.ToSysDateTime(DateSent);
                params1.VIN = cNull.ToSysString(VIN);
                params1.RegistrationYear = cNull.ToSysString(RegistrationYear);
                params1.LicensePlate = cNull.ToSysString(LicensePlate);
                params1.Make = cNull.ToSysString(Make);
                params1.Model = cNull.ToSysString(Model);
                params1.ModelYear = cNull.ToSysString(ModelYear);
                params1.RegistrationState = cNull.ToSysString(RegistrationState);
                params1.Color = cNull.ToSysString(Color);
                params1.TitleNumber = cNull.ToSysString(TitleNumber);
                params1.FirstName = cNull.ToSysString(FirstName);
                params1.MiddleName = cNull.ToSysString(MiddleName);
                params1.LastName = cNull.ToSysString(LastName);
                params1.RelayNum = cNull.ToSysString(RelayNum);
                params1.ModelNumber = cNull.ToSysString(ModelNumber);
                params1.SerialNum = cNull.ToSysString(SerialNum);
                params1.Exception = cNull.ToSysInt32(Exception, -1);
                // A new manager per call means each save is built from the current ConfigInfo()
                // and connection string rather than from a cached instance.
                cNMReportMgr _DataMgr = new cNMReportMgr(ConfigInfo(), GetConnectionStringJur());
                _DataMgr.SaveNMVehicle(params1);
                // Copies back whatever ID the manager left in params1, so a repeated save sends
                // that ID.
                NMVehicleID = params1.NMVehicleID;
            }
            return arrBrokenRules;
        }

        /// <summary>
        /// Reads through a freshly built manager and takes the ID from the returned data rather
        /// than from the argument.
        /// </summary>
        public virtual void LoadNMVehicle(int iNMVehicleID)
        {
            cNMReportMgr _DataMgr = new cNMReportMgr(ConfigInfo(), GetConnectionStringJur());
            cNMVehicleGridData NMVehicleData;
            NMVehicleData = _DataMgr.GetNMVehicle(iNMVehicleID);
            NMVehicleID = cNull.ToN(NMVehicleData.NMVehicleID);
            DateSent = cNull.ToN(NMVehicleData.DateSent);
            VIN = cNull.ToNString(NMVehicleData.VIN);
            // The year fields load through ToN, not ToNString, matching their object type.
            RegistrationYear = cNull.ToN(NMVehicleData.RegistrationYear);
            LicensePlate = cNull.ToNString(NMVehicleData.LicensePlate);
            Make = cNull.ToNString(NMVehicleData.Make);
            Model = cNull.ToNString(NMVehicleData.Model);
            ModelYear = cNull.ToN(NMVehicleData.ModelYear);
            RegistrationState = cNull.ToNString(NMVehicleData.RegistrationState);
            Color = cNull.ToNString(NMVehicleData.Color);
            TitleNumber = cNull.ToNString(NMVehicleData.TitleNumber);
            FirstName = cNull.ToNString(NMVehicleData.FirstName);
            MiddleName = cNull.ToNString(NMVehicleData.MiddleName);
            LastName = cNull.ToNString(NMVehicleData.LastName);
            RelayNum = cNull.ToNString(NMVehicleData.RelayNum);
            ModelNumber = cNull.ToNString(NMVehicleData.ModelNumber);
            SerialNum = cNull.ToNString(NMVehicleData.SerialNum);
            Exception = cNull.ToN(NMVehicleData.Exception);
        }

        /// <summary>
        /// Clears the shown set and marks all 18 properties.
        /// </summary>
        public virtual void LoadGetNMVehicleFields()
        {
            ClearShowFields();
            SetShowField("NMVehicleID", true);
            SetShowField("DateSent", true);
            SetShowField("VIN", true);
            SetShowField("RegistrationYear", true);
            SetShowField("LicensePlate", true);
            SetShowField("Make", true);
            SetShowField("Model", true);
            SetShowField("ModelYear", true);
            SetShowField("RegistrationState", true);
            SetShowField("Color", true);
            SetShowField("TitleNumber", true);
            SetShowField("FirstName", true);
            SetShowField("MiddleName", true);
            SetShowField("LastName", true);
            SetShowField("RelayNum", true);
            SetShowField("ModelNumber", true);
            SetShowField("SerialNum", true);
            SetShowField("Exception", true);
        }

        /// <summary>
        /// Builds a fresh manager and passes the status, paging values, VIN and sent date straight
        /// through, returning its list unchanged. dSentDate is a non-nullable DateTime, so callers
        /// must always supply one.
        /// </summary>
        public virtual List<cNMVehicleGridData> GetNMVehicleListSearch(NMReportStatusID iReportStatusID, Int32 iCurrentPage, Int32 iPageSize, String sVIN, DateTime dSentDate)
        {
            cNMReportMgr _DataMgr = new cNMReportMgr(ConfigInfo(), GetConnectionStringJur());
            return _DataMgr.GetNMVehicleListSearch(iReportStatusID, iCurrentPage, iPageSize, sVIN,
                dSentDate);
        }

    }

}
