/*
 * Validates a client's vehicle and loads it from or saves it to the jurisdiction repository. The
 * Load...Fields methods fill the shared show and required lists that ValidateVehicle checks
 * against, so one of them must run before validation. SaveVehicle does this itself.
 * ValidateVehicle checks VIN and VehYear separately; the VIN check uses Validate_VIN_Format, which
 * checks the characters and the check digit and can work out a model year. SaveVehicle saves only
 * when validation finds no errors.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using PlusBusiCommon;
using PlusCommon;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>A client's vehicle: the fields the jurisdiction shows and requires, the VIN check, loading and saving.</summary>
    [Serializable]
    public class cVehicle : cPlusBusiBase
    {
        public cVehicle() { }

        public cVehicle(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        // IDs and dates typed as the combos and the back end hold them; the text boxes' fields take the text as typed.

        public long? VehicleID { get; set; }
        public long? ClientID { get; set; }
        public int? VehicleMakeID { get; set; }
        public string Model { get; set; }
        public string VehYear { get; set; }
        public string Color { get; set; }
        public string LicensePlate { get; set; }
        public string IssuingState { get; set; }
        public string VIN { get; set; }
        public string Owner { get; set; }
        public string TitleNum { get; set; }
        public object Odometer { get; set; }
        public int? Engine_Run { get; set; }
        public object MinTachFreq { get; set; }
        public object VoltRunLevel { get; set; }
        public object VoltRunRise { get; set; }
        public DateTime? PaidToDt { get; set; }
        public string PaidToDtChangeReason { get; set; }
        public int? LocationID { get; set; }
        public string Identifier { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public int? CountryID { get; set; }
        public string Phone { get; set; }
        public object RemoteStart { get; set; }

        /// <summary>
        /// These are the eleven fields LoadGetVehicleFields marks as shown.
        /// </summary>
        private static readonly string[] k_aVehicleFields = { "VehicleMakeID", "Model", "VehYear", "Color", "LicensePlate", "IssuingState",
            "VIN", "Owner", "TitleNum", "Odometer", "Engine_Run" };

        public virtual void LoadGetVehicleFields()
        {
            // Clearing first means only these eleven fields end up shown, whatever was set before.
            ClearShowFields();
            foreach (string sField in k_aVehicleFields)
                SetShowField(sField, true);
        }

        public virtual void LoadRequiredVehicleFields()
        {
            // Starts a fresh required list of four fields; any required field set earlier is
            // dropped.
            ClearRequiredFields();
            SetRequiredField("ClientID", true);
            SetRequiredField("VehicleMakeID", true);
            SetRequiredField("Model", true);
            SetRequiredField("VehYear", true);
        }

        /// <summary>Fields a vehicle can't be serviced without: make, model, year and how the engine runs.</summary>
        public virtual void LoadRequiredVehicleServiceFields()
        {
            // This has to run first because it clears the required list; Engine_Run is added after
            // it so it is kept.
            LoadRequiredVehicleFields();
            SetRequiredField("Engine_Run", true);
        }

        /// <summary>Checks the fields against the required list the caller loaded.</summary>
        public virtual List<cValidationError> ValidateVehicle(List<string> SkipFields)
        {
            List<cValidationError> oValErrCol = new List<cValidationError>();
            // A null skip list is treated as empty, so every field is checked.
            SkipFields = SkipFields ?? new List<string>();
            // Every public instance property declared on cVehicle, except VIN, VehYear and the
            // skipped ones, is checked against the rules of VehicleDO.
            ValidateFieldsAs(typeof(VehicleDO), typeof(cVehicle).GetProperties(BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly)
                .Select(p => p.Name).Where(n => n != "VIN" && n != "VehYear" && !SkipFields.Contains(n)), oValErrCol);
            if (!SkipFields.Contains("VehYear"))
                ValidateInteger(VehYear, "VehYear", oValErrCol, VehicleDO.k_VehYear_Min, DateTime.Now.Year + 1);
            if (!SkipFields.Contains("VIN"))
                Val_Check_VIN(oValErrCol);
            return oValErrCol;
        }

        protected virtual void Val_Check_VIN(List<cValidationError> oValErrCol)
        {
            // The format check runs only when ValidateString accepts the VIN and it is exactly
            // k_VIN_Len characters long.
            if (ValidateString(VIN, "VIN", oValErrCol, 1, VehicleDO.k_VIN_Len) && VIN.Length == VehicleDO.k_VIN_Len)
            {
                string sErrMsg;
                // If VehYear is not a number, -1 is passed in, which marks the year as unknown for
                // Validate_VIN_Format.
                int iVehYear = cNull.ToSysInt32(VehYear, -1);
                string sVIN = Validate_VIN_Format(VIN, ref iVehYear, out sErrMsg);
                if (string.IsNullOrEmpty(sVIN))
                    ValidateFail(oValErrCol, "VIN", sErrMsg);
                else
                    VIN = sVIN;
            }
        }

        /// <summary>
        /// Letters take their value from k_sVINValues at the same index, so the first 23 characters
        /// here line up with that 23-character table. Digits are handled separately, so they never
        /// index that table.
        /// </summary>
        private const string k_sVINChars = "ABCDEFGHJKLMNPRSTUVWXYZ0123456789";
        private const string k_sVINValues = "12345678123457923456789";
        /// <summary>
        /// There is one weight for each of the 17 positions. The weight at index 8, the check digit
        /// itself, is 0, so the check digit does not count toward its own sum.
        /// </summary>
        private static readonly int[] k_aVINWeights = { 8, 7, 6, 5, 4, 3, 2, 10, 0, 9, 8, 7, 6, 5, 4, 3, 2 };
        private const string k_sVINYears = "ABCDEFGHJKLMNPRSTVWXY123456789";

        /// <summary>
        /// A 17-character VIN (upper case) when its letters and check digit (9th character) hold,
        /// else "" with the reason in sErrMsg. iVehYear: the model year; where it is unknown (below
        /// 0) it gets the year the 10th character gives in the latest 30-year cycle.
        /// </summary>
        public static string Validate_VIN_Format(string sVIN, ref int iVehYear, out string sErrMsg)
        {
            sErrMsg = "";
            sVIN = (sVIN ?? "").Trim().ToUpperInvariant();
            // The VIN is trimmed and upper-cased before this test, so lower-case or padded input
            // is accepted; null becomes "" and fails the length test.
            if (sVIN.Length != VehicleDO.k_VIN_Len || sVIN.Any(c => k_sVINChars.IndexOf(c) < 0))
            {
                sErrMsg = "A VIN has 17 letters and digits, without I, O and Q";
                return "";
            }
            int iSum = 0;
            for (int i = 0; i < sVIN.Length; i++)
                iSum += (char.IsDigit(sVIN[i]) ? sVIN[i] - '0' : k_sVINValues[k_sVINChars.IndexOf(sVIN[i])] - '0') * k_aVINWeights[i];
            // The check character is the sum modulo 11, with a remainder of 10 written as 'X'. For
            // example, a remainder of 3 must be '3' at index 8, and a remainder of 10 must be 'X'.
            char cCheck = iSum % 11 == 10 ? 'X' : (char)('0' + iSum % 11);
            if (sVIN[8] != cCheck)
            {
                sErrMsg = "The VIN's check digit does not match";
                return "";
            }
            // If the 10th character is not in k_sVINYears, the index is -1 and iVehYear is left as
            // it was.
            int iYearCode = k_sVINYears.IndexOf(sVIN[9]);
            if (iVehYear < 0 && iYearCode >= 0)
            {
                // The year starts at 1980 plus the index and moves forward 30 years while the next
                // step is no later than next year. For example, index 5 starts at 1985 and becomes
                // 2015 once next year has reached 2015.
                iVehYear = 1980 + iYearCode;
                while (iVehYear + 30 <= DateTime.Now.Year + 1)
                    iVehYear += 30;
            }
            return sVIN;
        }

        public Vehicle GetVehicle(long iVehicleID)
        {
            // Returns null when the jurisdiction has no vehicle with this id.
            return RepoJur().Vehicles.FirstOrDefault(x => x.VehicleID == iVehicleID);
        }

        public virtual void LoadVehicle(long iVehicleID)
        {
            CopyFields(GetVehicle(iVehicleID), this);
        }

        /// <summary>Checks (with the service's or the vehicle's required fields) and saves when there is no error.</summary>
        public virtual List<cValidationError> SaveVehicle(WebUserID AuditID, bool bFromService = false)
        {
            // A save from a service also requires Engine_Run; other saves require only the client,
            // make, model and year.
            if (bFromService)
                LoadRequiredVehicleServiceFields();
            else
                LoadRequiredVehicleFields();
            // Nothing is skipped, so VIN and VehYear are always checked, and any error returns
            // before the repository is touched.
            List<cValidationError> oValErrCol = ValidateVehicle(new List<string>());
            if (oValErrCol.Count > 0)
                return oValErrCol;
            long iVehicleID = cNull.ToSysInt64(VehicleID);
            // An id of zero or less, or an id with no matching row, leads to a new Vehicle that
            // records who added it and when.
            Vehicle oVehicle = iVehicleID > 0 ? GetVehicle(iVehicleID) : null;
            if (oVehicle == null)
            {
                oVehicle = new Vehicle { AddBy = (int)AuditID, AddDT = DateTime.Now };
                RepoJur().Vehicles.Add(oVehicle);
            }
            CopyFields(this, oVehicle);
            // The requested id is set again after CopyFields, so a positive id is kept on the
            // entity even when a new row is created for it.
            if (iVehicleID > 0) oVehicle.VehicleID = iVehicleID;
            oVehicle.ModBy = (int)AuditID;
            oVehicle.ModDT = DateTime.Now;
            RepoJur().SaveChanges();
            // The stored entity's id is copied back so this object matches the saved row; on
            // success the returned list is empty.
            VehicleID = oVehicle.VehicleID;
            return oValErrCol;
        }
    }
}
