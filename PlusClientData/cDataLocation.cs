using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.ServiceModel;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using PlusBusi;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;

namespace PlusClientData {
    /// <summary>
    /// A location's offline snapshots: its clients' vehicles (one file per client in the location's
    /// snapshot folder) and its appointments, downloaded from the back end and read back offline.
    /// </summary>
    public class cDataLocation {
        public delegate void SnapshotUpdateEventHandler();
        public event SnapshotUpdateEventHandler SnapshotUpdateComplete;
        public event SnapshotUpdateEventHandler SnapshotUpdateFailed;

        private const string k_Appointments = "appointments.json";
        /// <summary>A value the back end holds as null (a vehicle saved without a paid-to date) leaves the member's default.</summary>
        private static readonly JsonSerializerSettings k_Settings = new JsonSerializerSettings { NullValueHandling = NullValueHandling.Ignore };
        private readonly cClientData m_oClientData;
        private readonly LocationID m_iLocationID;
        private readonly JurisdictionID m_iJurisdictionID;

        public cDataLocation(cClientData oClientData, LocationID iLocationID, JurisdictionID iJurisdictionID) {
            m_oClientData = oClientData;
            m_iLocationID = iLocationID;
            m_iJurisdictionID = iJurisdictionID;
        }

        private string SnapshotDir {
            get { return m_oClientData.GetOfflinePath(cClientData.GetLocationIDStr(m_iLocationID) + "\\snapshot\\"); }
        }

        private string ClientFile(long lClientID) {
            return Path.Combine(SnapshotDir, lClientID + ".json");
        }

        #region Download

        /// <summary>
        /// Downloads the location's snapshots and appointments, replacing those on disk (run on a thread by the main form). The
        /// snapshot rows are kept as the back end gives them, so the client and vehicle made from them keep every field.
        /// </summary>
        public void UpdateSnapshot() {
            try {
                List<JObject> colSnapshots = Download<JObject>(StaticDataGroup.Snapshot);
                foreach (string sFile in Directory.GetFiles(SnapshotDir, "*.json"))
                    File.Delete(sFile);
                foreach (var oClient in colSnapshots.GroupBy(x => (long)x["ClientID"]))
                    SaveClient(oClient.Key, oClient.ToList());
                SaveAppointments(Download<cOfflineAppointmentSnapshotDR>(StaticDataGroup.AppointmentSnapshot));
                cSettingsLocation oSettings = m_oClientData.GetSettingsLocation(m_iLocationID);
                oSettings.LastSyncDT = DateTime.Now;
                oSettings.SaveSettingsLoc();
                SnapshotUpdateComplete?.Invoke();
            } catch (Exception ex) {
                m_oClientData.LogException(ex, true);
                SnapshotUpdateFailed?.Invoke();
            }
        }

        /// <summary>Refreshes one client's snapshot from the location the client belongs to.</summary>
        public void UpdateSnapshotsForeign(long lClientID) {
            SaveClient(lClientID, Download<JObject>(StaticDataGroup.Snapshot).Where(x => (long)x["ClientID"] == lClientID).ToList());
        }

        public void DeleteSnapshot() {
            FileUtil.DirDelete(SnapshotDir);
            FileUtil.FileDelete(Path.Combine(m_oClientData.GetOfflinePath(cClientData.GetLocationIDStr(m_iLocationID) + "\\"), k_Appointments));
        }

        private List<T> Download<T>(StaticDataGroup eGroup) {
            string sJSON = m_oClientData.LSWebService.IID_GetStaticDataLocation(m_oClientData.DataWebSession, (int)eGroup, (int)m_iLocationID, (int)m_iJurisdictionID);
            return JsonConvert.DeserializeObject<List<T>>(sJSON, k_Settings) ?? new List<T>();
        }

        private void SaveClient(long lClientID, List<JObject> colRows) {
            if (colRows.Count == 0)
                FileUtil.FileDelete(ClientFile(lClientID));
            else
                File.WriteAllText(ClientFile(lClientID), JsonConvert.SerializeObject(colRows));
        }

        private void SaveAppointments(List<cOfflineAppointmentSnapshotDR> colAppointments) {
            File.WriteAllText(Path.Combine(m_oClientData.GetOfflinePath(cClientData.GetLocationIDStr(m_iLocationID) + "\\"), k_Appointments), JsonConvert.SerializeObject(colAppointments));
        }

        #endregion

        #region Offline reads

        /// <summary>Every vehicle snapshot of the location.</summary>
        public List<cOfflineSnapshotDR> LoadSnapshotsList() {
            return Directory.GetFiles(SnapshotDir, "*.json").SelectMany(x => JsonConvert.DeserializeObject<List<cOfflineSnapshotDR>>(File.ReadAllText(x), k_Settings)).ToList();
        }

        /// <summary>Every snapshot row of the location with all the back end's fields.</summary>
        internal List<JObject> LoadSnapshotRows() {
            return Directory.GetFiles(SnapshotDir, "*.json").SelectMany(x => JsonConvert.DeserializeObject<List<JObject>>(File.ReadAllText(x))).ToList();
        }

        public List<cOfflineSnapshotDR> GetSnapshotsForClient(long lClientID) {
            string sFile = ClientFile(lClientID);
            return File.Exists(sFile) ? JsonConvert.DeserializeObject<List<cOfflineSnapshotDR>>(File.ReadAllText(sFile), k_Settings) : new List<cOfflineSnapshotDR>();
        }

        /// <summary>The vehicle's snapshot, found by vehicle or else by the unit installed in it.</summary>
        public cOfflineSnapshotDR GetSnapshotForVehicle(long lVehicleID, string sSerialNumber = null) {
            List<cOfflineSnapshotDR> colList = LoadSnapshotsList();
            return colList.FirstOrDefault(x => x.VehicleID == lVehicleID)
                ?? colList.FirstOrDefault(x => !string.IsNullOrEmpty(sSerialNumber) && string.Equals(x.Serial, sSerialNumber, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>Removes the client's snapshot file when it carries the unit (the unit left the client).</summary>
        public void RemoveSnapshotFileSerial(long lClientID, string sSerialNumber) {
            if (GetSnapshotsForClient(lClientID).Any(x => string.Equals(x.Serial, sSerialNumber, StringComparison.OrdinalIgnoreCase)))
                FileUtil.FileDelete(ClientFile(lClientID));
        }

        public List<cOfflineAppointmentSnapshotDR> LoadAppointmentSnapshot() {
            string sFile = Path.Combine(m_oClientData.GetOfflinePath(cClientData.GetLocationIDStr(m_iLocationID) + "\\"), k_Appointments);
            return File.Exists(sFile) ? JsonConvert.DeserializeObject<List<cOfflineAppointmentSnapshotDR>>(File.ReadAllText(sFile)) : new List<cOfflineAppointmentSnapshotDR>();
        }

        /// <summary>Keeps the appointment for sending (manifest) and shows it in the location's appointment snapshot.</summary>
        public void CreateAppointment(cAppointment oAppointment) {
            m_oClientData.GetManifestWork().SaveManifestObject(ManifestItemType.Appointment, oAppointment);
            List<cOfflineAppointmentSnapshotDR> colList = LoadAppointmentSnapshot();
            colList.RemoveAll(x => x.AppointmentID == oAppointment.AppointmentID);
            colList.Add(cClientData.CopyInto(oAppointment, new cOfflineAppointmentSnapshotDR()));
            SaveAppointments(colList);
        }

        /// <summary>A reinstate is allowed only for a client of this location.</summary>
        public void Val_Check_AllowReInstate(long lClientID, ServiceID iServiceID, List<cValidationError> colErrors) {
            if (iServiceID != ServiceID.Reinstate && iServiceID != ServiceID.ReinstateService) return;
            cOfflineSnapshotDR oSnap = GetSnapshotsForClient(lClientID).FirstOrDefault();
            if (oSnap == null || oSnap.LocationID != (int)m_iLocationID)
                colErrors.Add(new cValidationError("ServiceID", "The client's device was not shipped to this location; it cannot be reinstated here."));
        }

        #endregion

        /// <summary>Loads the unified option sets into the local options repository from the unified repository service beside the web service.</summary>
        public static bool LoadOptionsRepository(int[] aUnifiedOptionIDs, GalvoNia.ILSWebService oWebService) {
            if (oWebService is ClientBase<GalvoNia.ILSWebService> oClient)
                SetUnifiedServiceAddress(oClient.Endpoint.Address.Uri);
            return GalvoNia.WebCall.Run(() => UnifiedLocalRepository.Options.LoadOptionsRepository(aUnifiedOptionIDs));
        }

        /// <summary>The unified repository service is on the web service's host (PlusMVC/UnifiedLocalRepositoryWebService.svc).</summary>
        internal static void SetUnifiedServiceAddress(Uri oWebServices) {
            UnifiedLocalRepository.UnifiedLocalRepositoryManager.UnifiedLocalRepositoryWebService =
                new Uri(oWebServices, "/" + UnifiedLocalRepository.UnifiedLocalRepositoryManager.k_sWebServicePath).ToString();
        }
    }
}
