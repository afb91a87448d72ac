// Stands in for the legacy Plus2 web service (cDataWebService): the unit check and the processing
// of an event log the client uploaded to the file area.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.ServiceModel;
using Newtonsoft.Json.Linq;
using PlusClientData;
using PlusDataTransfer;
using LOGPROCESS_RETURN = PlusBusi.cEventLog.LOGPROCESS_RETURN;

namespace BackEnd {
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class Plus2Service : IDataWebService {
        private readonly Store S;

        public Plus2Service(Store oStore) {
            S = oStore;
        }

        public bool VerifyUnitExists(string sSessionToken, string sSerialNumber, int iJurisdictionID) {
            lock (S.Lock) return S.Find("Units", "Serial", sSerialNumber) != null;
        }

        /// <summary>
        /// Files the uploaded log: an unknown unit or a log not uploaded fails; a log from another
        /// location moves the unit there, one for another vehicle than the unit's install says so.
        /// </summary>
        public int ProcessEventLogUploaded(string sSessionToken, cEventLogDR oEventLogDR, bool bUploaded, int iJurisdictionID, int iWebUserID) {
            lock (S.Lock) {
                JObject oUnit = S.Find("Units", "Serial", oEventLogDR.SerialNumber);
                if (oUnit == null) return (int)LOGPROCESS_RETURN.SerialNumberInvalid;
                string sName = Path.GetFileName(oEventLogDR.FileName ?? "");
                if (bUploaded && !S.Rows("Uploads").Any(u => string.Equals((string)u["FileName"], sName, StringComparison.OrdinalIgnoreCase)))
                    return (int)LOGPROCESS_RETURN.Failure;
                LOGPROCESS_RETURN eResult = LOGPROCESS_RETURN.Success;
                JObject oInstall = S.Rows("Installs", "Serial", oEventLogDR.SerialNumber).LastOrDefault(r => r["RemDate"] == null || r["RemDate"].Type == JTokenType.Null);
                if (oEventLogDR.LocationID != 0 && (int?)oUnit["LocationID"] != oEventLogDR.LocationID) {
                    oUnit["LocationID"] = oEventLogDR.LocationID;
                    eResult = LOGPROCESS_RETURN.SuccessWithLocationChange;
                } else if (oInstall != null && oEventLogDR.VehicleID != 0 && (long)oInstall["VehicleID"] != oEventLogDR.VehicleID) {
                    eResult = LOGPROCESS_RETURN.SuccessWithVehicleIDChange;
                }
                JObject oLog = JObject.FromObject(oEventLogDR);
                oLog["WebUserID"] = iWebUserID;
                oLog["Result"] = eResult.ToString();
                S.Add("EventLogs", oLog);
                S.Save();
                return (int)eResult;
            }
        }

        /// <summary>The client's appointments.</summary>
        public List<cAppointmentDR> GetMonitorAppointments(string sSessionToken, long lClientID) {
            lock (S.Lock) return S.Appointments(S.Rows("Appointments", "ClientID", lClientID));
        }
    }
}
