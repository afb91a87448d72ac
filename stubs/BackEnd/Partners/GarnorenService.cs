// Stand-in for the state's GARNOREN interlock web service (ILMGWSWCF, called by 012 SharedBusi's Colorado servicing
// compliance): driver eligibility, install, check-in, removal eligibility, removal, licence-plate update and the
// driver's vehicles; for the e-signing site, the technician's documents to sign and a sign-in code. The state's
// drivers are the back end's clients (licence number and date of birth); the state's interlock accounts are kept in
// the store ("GarnorenAccounts"), the documents awaiting a technician's signature in "TechSignatureReports"
// (LocationID, ClientID, AppointmentID, WebUserID, Signed), the codes given in "ResetCodes". Errors use the
// service's codes (WebServiceErrors).
using System;
using System.Linq;
using System.Security.Cryptography;
using System.ServiceModel;
using System.Text;
using Newtonsoft.Json.Linq;
using PlusClientData.GARNORENWebServices;

namespace BackEnd.Partners
{
    /// <summary>The operations SharedBusi calls, as the state's contract (tempuri.org, ILMGWSWCF) has them.</summary>
    [ServiceContract(Name = "ILMGWSWCF")]
    public interface IGarnorenInterlock
    {
        [OperationContract] void GetDriverEligibility(Driver Driver, ref DriverEligibilityResult DriverEligibilityResult, ref Errors Errors);
        [OperationContract] void GetInterlockVehicles(Driver Driver, ref VehiclesResult VehiclesResult, ref Errors Errors);
        [OperationContract] void InstallInterlock(InstallDetails InstallDetails, ref InstallResult InstallResult, ref Errors Errors, long PlusVehicleID);
        [OperationContract] void GetDriverRemovalEligibility(DriverRemovalEligibilityParameters DriverRemovalEligibilityParameters, ref DriverRemovalEligibilityResult DriverRemovalEligibilityResult, ref Errors Errors);
        [OperationContract] void RemoveInterlock(RemovalDetails RemovalDetails, ref RemovalResult RemovalResult, ref Errors Errors, long PlusVehicleID);
        [OperationContract] void CheckInVehicle(CheckInDetails CheckInDetails, ref CheckInResult CheckInResult, ref Errors Errors, long PlusVehicleID);
        [OperationContract] void UpdateLicensePlate(ref UpdateLicensePlateDetails UpdateLicensePlateDetails, ref Errors Errors);
        [OperationContract] int GetTechSignatureReportCount(int vLocationID, long vClientID, int vWebUserID, int vAppointmentID);
        [OperationContract] cUserResetCode GenerateResetCodeForPlusWebUser(string vUsername, string vPassword, int vWebUserID, int vPortalId);
    }

    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class GarnorenService : IGarnorenInterlock
    {
        private const string Accounts = "GarnorenAccounts";
        private readonly Store S;
        /// <summary>The state's assistance paid towards an install for an indigent driver who applies.</summary>
        private readonly decimal m_dAssistance;

        public GarnorenService(Store oStore, decimal dAssistance)
        {
            S = oStore;
            m_dAssistance = dAssistance;
        }

        public void GetDriverEligibility(Driver Driver, ref DriverEligibilityResult DriverEligibilityResult, ref Errors Errors)
        {
            lock (S.Lock)
            {
                JObject oDriver = CheckDriver(Driver?.DriversLicenseNumber, Driver?.DriversDateOfBirth, Driver == null ? null : Driver.SubVendor, Errors = new Errors(), Driver == null);
                DriverEligibilityResult = new DriverEligibilityResult();
                if (oDriver == null) return;
                DriverEligibilityResult.EligibilityDate = (DateTime?)oDriver["EligibilityDate"] ?? DateTime.Today;
                DriverEligibilityResult.EligibleForFA = (bool?)oDriver["Indigent"] == true ? "Y" : "N";
                DriverEligibilityResult.Message = "Driver " + Driver.DriversLicenseNumber + " may install from " + DriverEligibilityResult.EligibilityDate.ToShortDateString();
            }
        }

        public void GetInterlockVehicles(Driver Driver, ref VehiclesResult VehiclesResult, ref Errors Errors)
        {
            lock (S.Lock)
            {
                VehiclesResult = new VehiclesResult();
                if (CheckDriver(Driver?.DriversLicenseNumber, Driver?.DriversDateOfBirth, Driver?.SubVendor, Errors = new Errors(), Driver == null) == null) return;
                foreach (JObject a in S.Rows(Accounts, "DriversLicenseNumber", Driver.DriversLicenseNumber).Where(a => (bool)a["Installed"]))
                    VehiclesResult.Add(new InterlockVehicles { AccountId = (string)a["AccountId"], VehicleId = (string)a["VehicleId"],
                        LicensePlateNumber = (string)a["LicensePlateState"] + "-" + (string)a["LicensePlateNumber"] });
            }
        }

        public void InstallInterlock(InstallDetails InstallDetails, ref InstallResult InstallResult, ref Errors Errors, long PlusVehicleID)
        {
            lock (S.Lock)
            {
                InstallDetails d = InstallDetails;
                InstallResult = new InstallResult();
                JObject oDriver = CheckDriver(d?.DriversLicenseNumber, d?.DriversDateOfBirth, d?.SubVendor, Errors = new Errors(), d == null);
                if (oDriver == null) return;
                if (string.IsNullOrWhiteSpace(d.VehicleId)) { Error(Errors, "14"); return; }
                if (d.InstallDate > DateTime.Now) { Error(Errors, "25"); return; }
                if (BadPlate(d.LicensePlateNumber)) { Error(Errors, "19"); return; }
                if (S.Rows(Accounts, "VehicleId", d.VehicleId).Any(a => (bool)a["Installed"])) { Error(Errors, "03"); return; }
                DateTime dtRemoval = (DateTime?)oDriver["ProgEndDate"] ?? d.InstallDate.AddYears(1);
                if (d.EndOfLeaseDate < dtRemoval) { Error(Errors, "18"); return; }

                string sAccount = "CO" + S.NextID(Accounts, "Number", 100001);
                S.Add(Accounts, new JObject { ["Number"] = long.Parse(sAccount.Substring(2)), ["AccountId"] = sAccount, ["DriversLicenseNumber"] = d.DriversLicenseNumber,
                    ["VehicleId"] = d.VehicleId, ["PlusVehicleID"] = PlusVehicleID, ["LicensePlateNumber"] = d.LicensePlateNumber, ["LicensePlateState"] = d.LicensePlateState,
                    ["SubVendorId"] = d.SubVendor.SubVendorId, ["InstallDate"] = d.InstallDate, ["EstimatedRemovalDate"] = dtRemoval, ["Installed"] = true });
                S.Save();
                InstallResult.AccountId = sAccount;
                InstallResult.EstimatedRemovalDate = dtRemoval;
                InstallResult.Message = "Interlock installed on vehicle " + d.VehicleId + ", account " + sAccount;
                InstallResult.LetterPDF = Letter(InstallResult.Message + ". Estimated removal " + dtRemoval.ToShortDateString() + ".");
                if (d.FinancialAssistApply && (bool?)oDriver["Indigent"] == true && m_dAssistance > 0)
                {
                    InstallResult.FinancialAssistanceAmount = m_dAssistance;
                    InstallResult.FinancialLetterPDF = Letter("Financial assistance of " + m_dAssistance.ToString("0.00") + " granted for account " + sAccount + ".");
                }
            }
        }

        public void GetDriverRemovalEligibility(DriverRemovalEligibilityParameters DriverRemovalEligibilityParameters, ref DriverRemovalEligibilityResult DriverRemovalEligibilityResult, ref Errors Errors)
        {
            lock (S.Lock)
            {
                DriverRemovalEligibilityResult = new DriverRemovalEligibilityResult();
                JObject a = Account(DriverRemovalEligibilityParameters?.AccountId, DriverRemovalEligibilityParameters?.SubVendor, Errors = new Errors());
                if (a != null) DriverRemovalEligibilityResult.InterlockEndDate = (DateTime)a["EstimatedRemovalDate"];
            }
        }

        public void RemoveInterlock(RemovalDetails RemovalDetails, ref RemovalResult RemovalResult, ref Errors Errors, long PlusVehicleID)
        {
            lock (S.Lock)
            {
                RemovalResult = new RemovalResult();
                JObject a = Account(RemovalDetails?.AccountId, RemovalDetails?.SubVendor, Errors = new Errors());
                if (a == null) return;
                if (RemovalDetails.RemovalDate > DateTime.Now) { Error(Errors, "21"); return; }
                int iReason;
                if (RemovalDetails.RemovalReason == null || !RemovalDetails.RemovalReason.StartsWith("R") || !int.TryParse(RemovalDetails.RemovalReason.Substring(1), out iReason) || iReason < 1 || iReason > 10)
                { Error(Errors, "17"); return; }
                a["Installed"] = false;
                a["RemovalDate"] = RemovalDetails.RemovalDate;
                a["RemovalReason"] = RemovalDetails.RemovalReason;
                S.Save();
                RemovalResult.Message = "Interlock removed from vehicle " + (string)a["VehicleId"] + ", account " + (string)a["AccountId"];
                RemovalResult.LetterPDF = Letter(RemovalResult.Message + " on " + RemovalDetails.RemovalDate.ToShortDateString() + ".");
            }
        }

        public void CheckInVehicle(CheckInDetails CheckInDetails, ref CheckInResult CheckInResult, ref Errors Errors, long PlusVehicleID)
        {
            lock (S.Lock)
            {
                CheckInDetails d = CheckInDetails;
                CheckInResult = new CheckInResult();
                JObject a = Account(d?.AccountId, d?.SubVendor, Errors = new Errors());
                if (a == null) return;
                if (d.CheckInDate > DateTime.Now) { Error(Errors, "20"); return; }
                string sPeriod = d.ReportingPeriod.ToString("yyyy-MM");
                if (a["CheckIns"] is JArray oDone && oDone.Any(p => (string)p == sPeriod)) { Error(Errors, "16"); return; }
                if (d.NewLicensePlateNumber != null)
                {
                    if (BadPlate(d.NewLicensePlateNumber)) { Error(Errors, "19"); return; }
                    a["LicensePlateNumber"] = d.NewLicensePlateNumber;
                    a["LicensePlateState"] = d.NewLicensePlateState;
                }
                if (!(a["CheckIns"] is JArray)) a["CheckIns"] = new JArray();
                ((JArray)a["CheckIns"]).Add(sPeriod);
                S.Save();
                CheckInResult.EstimatedRemovalDate = (DateTime)a["EstimatedRemovalDate"];
                CheckInResult.Message = "Vehicle " + (string)a["VehicleId"] + " checked in for " + sPeriod;
                CheckInResult.LetterPDF = Letter(CheckInResult.Message + ".");
            }
        }

        public void UpdateLicensePlate(ref UpdateLicensePlateDetails UpdateLicensePlateDetails, ref Errors Errors)
        {
            lock (S.Lock)
            {
                UpdateLicensePlateDetails d = UpdateLicensePlateDetails;
                JObject a = Account(d?.AccountId, d?.SubVendor, Errors = new Errors());
                if (a == null) return;
                if (BadPlate(d.NewLicensePlateNumber)) { Error(Errors, "19"); return; }
                a["LicensePlateNumber"] = d.NewLicensePlateNumber;
                a["LicensePlateState"] = d.NewLicensePlateState;
                S.Save();
                d.Message = "License plate of account " + d.AccountId + " is now " + d.NewLicensePlateState + " " + d.NewLicensePlateNumber;
            }
        }

        /// <summary>The appointment's documents the technician has not signed yet.</summary>
        public int GetTechSignatureReportCount(int vLocationID, long vClientID, int vWebUserID, int vAppointmentID)
        {
            lock (S.Lock)
                return S.Rows("TechSignatureReports", "AppointmentID", vAppointmentID).Count(r => (int?)r["LocationID"] == vLocationID
                    && (long?)r["ClientID"] == vClientID && (int?)r["WebUserID"] == vWebUserID && (bool?)r["Signed"] != true);
        }

        /// <summary>A one-time sign-in code for the back end's web user, refused unless the name, password and id match.</summary>
        public cUserResetCode GenerateResetCodeForPlusWebUser(string vUsername, string vPassword, int vWebUserID, int vPortalId)
        {
            string sHash;
            using (var oSha = SHA256.Create())
                sHash = string.Concat(oSha.ComputeHash(Encoding.UTF8.GetBytes(vPassword ?? "")).Select(b => b.ToString("x2")));
            lock (S.Lock)
            {
                if (!S.Rows("WebUsers", "UserName", vUsername).Any(u => (string)u["PasswordHash"] == sHash && (int)u["WebUserID"] == vWebUserID))
                    throw new FaultException("Invalid user name or password");
                var oCode = new cUserResetCode { ResetCode = Guid.NewGuid().ToString("N") };
                S.Add("ResetCodes", new JObject { ["ResetCode"] = oCode.ResetCode, ["WebUserID"] = vWebUserID, ["PortalId"] = vPortalId, ["AddDT"] = DateTime.Now });
                S.Save();
                return oCode;
            }
        }

        /// <summary>The driver (a client with that licence) when the request names a sub vendor and the birth date matches.</summary>
        private JObject CheckDriver(string sLicence, DateTime? dtBirth, SubVendor oSubVendor, Errors colErrors, bool bNoDriver)
        {
            if (bNoDriver) { Error(colErrors, "26"); return null; }
            if (oSubVendor == null) { Error(colErrors, "27"); return null; }
            if (string.IsNullOrWhiteSpace(oSubVendor.SubVendorId) || string.IsNullOrWhiteSpace(oSubVendor.SubVendorName)) { Error(colErrors, "05"); return null; }
            if (dtBirth == null || dtBirth.Value == DateTime.MinValue || dtBirth.Value > DateTime.Now) { Error(colErrors, "12"); return null; }
            JObject oDriver = S.Find("Clients", "DLNum", sLicence);
            if (oDriver == null) { Error(colErrors, "01"); return null; }
            if (((DateTime?)oDriver["DOB"])?.Date != dtBirth.Value.Date) { Error(colErrors, "04"); return null; }
            return oDriver;
        }

        private JObject Account(string sAccountId, SubVendor oSubVendor, Errors colErrors)
        {
            if (oSubVendor == null) { Error(colErrors, "27"); return null; }
            JObject a = S.Find(Accounts, "AccountId", sAccountId);
            if (a == null) { Error(colErrors, "08"); return null; }
            if (!(bool)a["Installed"] || (string)a["SubVendorId"] != oSubVendor.SubVendorId) { Error(colErrors, "06"); return null; }
            return a;
        }

        private static bool BadPlate(string sPlate)
        {
            return string.IsNullOrWhiteSpace(sPlate) || sPlate.Length > 8 || !sPlate.All(char.IsLetterOrDigit);
        }

        private static void Error(Errors colErrors, string sCode)
        {
            colErrors.Add(new ErrorCodes { ErrorCode = sCode });
        }

        /// <summary>A one-page PDF letter holding the text.</summary>
        private static byte[] Letter(string sText)
        {
            string sStream = "BT /F1 12 Tf 72 720 Td (" + sText.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)") + ") Tj ET";
            string[] aObj = { "<</Type/Catalog/Pages 2 0 R>>", "<</Type/Pages/Kids[3 0 R]/Count 1>>",
                "<</Type/Page/Parent 2 0 R/MediaBox[0 0 612 792]/Contents 4 0 R/Resources<</Font<</F1 5 0 R>>>>>>",
                "<</Length " + sStream.Length + ">>stream\n" + sStream + "\nendstream", "<</Type/Font/Subtype/Type1/BaseFont/Helvetica>>" };
            var sb = new StringBuilder("%PDF-1.4\n");
            var aOffsets = new int[aObj.Length];
            for (int i = 0; i < aObj.Length; i++)
            {
                aOffsets[i] = sb.Length;
                sb.Append(i + 1).Append(" 0 obj\n").Append(aObj[i]).Append("\nendobj\n");
            }
            int iXref = sb.Length;
            sb.Append("xref\n0 ").Append(aObj.Length + 1).Append("\n0000000000 65535 f \n");
            foreach (int o in aOffsets) sb.Append(o.ToString("0000000000")).Append(" 00000 n \n");
            sb.Append("trailer\n<</Size ").Append(aObj.Length + 1).Append("/Root 1 0 R>>\nstartxref\n").Append(iXref).Append("\n%%EOF\n");
            return Encoding.ASCII.GetBytes(sb.ToString());
        }
    }
}
