// Stands in for the back end's web service ILSWebService: each operation the client calls,
// answered from the Store's tables (seed.json and what was stored since).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography;
using System.ServiceModel;
using System.Text;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using PlusClientData;
using PlusClientData.GalvoNia;
using PlusDataTransfer;
using PlusCommon;
using PlusDomain;

namespace BackEnd {
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class LSWebService : ILSWebService {
        private const int k_UnitRelay = 7, k_UnitCamera = 5, k_StatusKept = 2;
        private readonly Store S;

        public LSWebService(Store oStore) {
            S = oStore;
        }

        #region Helpers

        private T Read<T>(Func<T> fRead) { lock (S.Lock) return fRead(); }
        private void Write(Action aWrite) { lock (S.Lock) { aWrite(); S.Save(); } }
        private T Write<T>(Func<T> fWrite) { lock (S.Lock) { T oResult = fWrite(); S.Save(); return oResult; } }
        private static string J(object o) { return JsonConvert.SerializeObject(o); }
        private static bool B(JToken o) { return o != null && o.Type != JTokenType.Null && (bool)o; }
        private static DateTime? D(JToken o) { return o == null || o.Type == JTokenType.Null ? (DateTime?)null : (DateTime)o; }
        /// <summary>Merging a saved object into a row: names in any case (the client's PaidToDt is the row's PaidToDT), nulls leave the value, lists are replaced.</summary>
        private static readonly JsonMergeSettings k_Merge = new JsonMergeSettings { PropertyNameComparison = StringComparison.OrdinalIgnoreCase, MergeArrayHandling = MergeArrayHandling.Replace };

        private JObject Loc(int iLocationID) { return S.Find("Locations", "LocationID", iLocationID) ?? new JObject(); }
        private JObject Client(long lClientID) { return S.Find("Clients", "ClientID", lClientID); }
        private JObject Vehicle(long lVehicleID) { return S.Find("Vehicles", "VehicleID", lVehicleID); }
        private JObject Unit(string sSerial) { return S.Find("Units", "Serial", sSerial); }
        private JObject Jur(int iJurisdictionID) { return S.Find("Jurisdictions", "JurisdictionID", iJurisdictionID) ?? new JObject(); }
        private IEnumerable<JObject> ActiveInstalls() { return S.Rows("Installs").Where(r => D(r["RemDate"]) == null); }
        private bool HasActiveUnit(long lVehicleID, int iUnitTypeID, bool bRecalledOnly) {
            return ActiveInstalls().Where(r => (long)r["VehicleID"] == lVehicleID).Select(r => Unit((string)r["Serial"]))
                .Any(u => u != null && (int)u["UnitTypeID"] == iUnitTypeID && (!bRecalledOnly || B(u["Recall"])));
        }
        private IEnumerable<JObject> ClientsAt(int iLocationID) { return S.Rows("Clients", "LocationID", iLocationID); }
        private List<cTupleLong> ClientTuples(IEnumerable<JObject> colClients) {
            return colClients.Select(c => new PlusCommon.cTupleLong((long)c["ClientID"], (string)c["LastName"] + ", " + (string)c["FirstName"] + " (" + (long)c["ClientID"] + ")")).ToList();
        }
        private int NewAppointment(long lClientID, long lVehicleID, int iLocationID, int iServiceID, DateTime dtBegin) {
            int iID = (int)S.NextID("Appointments", "AppointmentID");
            S.Add("Appointments", new JObject { ["AppointmentID"] = iID, ["ClientID"] = lClientID, ["VehicleID"] = lVehicleID, ["NewVehicleID"] = 0, ["LocationID"] = iLocationID,
                ["BayID"] = 1, ["ServiceID"] = iServiceID, ["ServiceDesc"] = S.Rows("FeeList", "ServiceID", iServiceID).FirstOrDefault()?["Description"] ?? "", ["BeginDT"] = dtBegin, ["EndDT"] = dtBegin.AddMinutes(30), ["AppointmentStatusID"] = 1, ["ApptTypeID"] = 0, ["Note"] = "" });
            return iID;
        }
        private List<cValidationError> Errors(params string[] aMessages) {
            return aMessages.Select(m => new PlusCommon.cValidationError("", m)).ToList();
        }

        /// <summary>The location's vehicles, each with its client's fields, its units and its next appointment.</summary>
        private List<JObject> Snapshot(int iLocationID) {
            var colRows = new List<JObject>();
            foreach (JObject oClient in ClientsAt(iLocationID))
                foreach (JObject oVehicle in S.Rows("Vehicles", "ClientID", (long)oClient["ClientID"])) {
                    var oRow = (JObject)oClient.DeepClone();
                    oRow.Merge(oVehicle, k_Merge);
                    long lVehicleID = (long)oVehicle["VehicleID"];
                    foreach (JObject oInstall in ActiveInstalls().Where(r => (long)r["VehicleID"] == lVehicleID)) {
                        int iType = (int?)Unit((string)oInstall["Serial"])?["UnitTypeID"] ?? 0;
                        oRow[iType == k_UnitRelay ? "RelaySerial" : iType == k_UnitCamera ? "CameraSerial" : "Serial"] = oInstall["Serial"];
                    }
                    JObject oNext = S.Rows("Appointments", "VehicleID", lVehicleID).Where(a => (DateTime)a["BeginDT"] > DateTime.Now).OrderBy(a => (DateTime)a["BeginDT"]).FirstOrDefault();
                    if (oNext != null) { oRow["NextApptDT"] = oNext["BeginDT"]; oRow["NextApptID"] = oNext["AppointmentID"]; }
                    colRows.Add(oRow);
                }
            return colRows;
        }

        /// <summary>
        /// Records the change and applies it to the installs: a removal or swap-out ends the serial's install, a swap moves it to the
        /// swap-to vehicle, an install puts it in the vehicle (ending its install in any other; the install-remove kinds and a component
        /// install, which replaces the vehicle's component, also end the vehicle's other units of its type); other kinds (suspend, pending, mail...) are only recorded.
        /// </summary>
        private void ApplyInstallChange(cInstallChangeDR oChange) {
            // The client names the vehicle only (an MMU's change, made without one, names its client): the change is the vehicle's client's.
            if (oChange.ClientID == 0) oChange.ClientID = (long?)Vehicle(oChange.VehicleID)?["ClientID"] ?? 0;
            S.Add("InstallChanges", oChange);
            List<JObject> colSerial = ActiveInstalls().Where(r => string.Equals((string)r["Serial"], oChange.Serial, StringComparison.OrdinalIgnoreCase)).ToList();
            switch (oChange.Action) {
                case eInstallChangeType.DeInstall: case eInstallChangeType.Remove: case eInstallChangeType.REMOVED: case eInstallChangeType.ComponentUninstall:
                case eInstallChangeType.MMUDeinstall: case eInstallChangeType.SWAPOUT: case eInstallChangeType.SwapOutInstall:
                    colSerial.ForEach(r => r["RemDate"] = oChange.dtChangeDate);
                    break;
                case eInstallChangeType.Swap:
                    colSerial.ForEach(r => r["VehicleID"] = oChange.SwapToVehicleID);
                    break;
                case eInstallChangeType.InstallRemoveOthers: case eInstallChangeType.INSTALL_REMOVE_REPLACED: case eInstallChangeType.INSTALL_REMOVE_SELECT_HS: case eInstallChangeType.ComponentInstall:
                    int? iType = (int?)Unit(oChange.Serial)?["UnitTypeID"];
                    foreach (JObject r in ActiveInstalls().Where(r => (long)r["VehicleID"] == oChange.VehicleID && !colSerial.Contains(r) && (int?)Unit((string)r["Serial"])?["UnitTypeID"] == iType).ToList())
                        r["RemDate"] = oChange.dtChangeDate;
                    goto case eInstallChangeType.INSTALL;
                case eInstallChangeType.INSTALL: case eInstallChangeType.Installed: case eInstallChangeType.CGInstall:
                case eInstallChangeType.MMUInstall: case eInstallChangeType.ReadyMMUCompleted: case eInstallChangeType.SwapIn: case eInstallChangeType.INSTALL_64_SWAP_LOCAL_64: case eInstallChangeType.INSTALL_AUTHORIZE_LSAT:
                    colSerial.Where(r => (long)r["VehicleID"] != oChange.VehicleID).ToList().ForEach(r => r["RemDate"] = oChange.dtChangeDate);
                    if (colSerial.Any(r => (long)r["VehicleID"] == oChange.VehicleID)) break;
                    S.Add("Installs", new JObject { ["InstallID"] = S.NextID("Installs", "InstallID"), ["Serial"] = oChange.Serial, ["UnitID"] = Unit(oChange.Serial)?["UnitId"] ?? 0,
                        ["ClientID"] = oChange.ClientID, ["VehicleID"] = oChange.VehicleID, ["InstallTypeID"] = 0, ["InstDate"] = oChange.dtChangeDate, ["RemDate"] = null });
                    break;
            }
        }

        #endregion

        #region Session, static data and the manifest

        public void OnlineCheck() { }

        public cSecurityLocalLoginDR IID_Login(string userName, string password) {
            string sHash;
            using (var oSha = SHA256.Create())
                sHash = string.Concat(oSha.ComputeHash(Encoding.UTF8.GetBytes(password ?? "")).Select(b => b.ToString("x2")));
            return Write(() => {
                JObject oUser = S.Rows("WebUsers", "UserName", userName).FirstOrDefault(u => (string)u["PasswordHash"] == sHash);
                if (oUser == null) return null;
                var oDR = new cSecurityLocalLoginDR {
                    WebUserID = (int)oUser["WebUserID"], UserName = (string)oUser["UserName"], FullName = (string)oUser["FullName"], TechNumber = (string)oUser["TechNumber"],
                    BrandId = (BrandID)(int)oUser["BrandId"], SessionID = Guid.NewGuid().ToString("N"), SecTokIDs = oUser["SecTokIDs"].ToObject<List<int>>(),
                    LocationList = oUser["LocationIDs"].Select(l => Loc((int)l)).Select(l => new cLocation_ListWebUserDR { LocationID = (int)l["LocationID"], Name = (string)l["Name"], JurisdictionID = (int)l["JurisdictionID"] }).ToList() };
                S.Add("Sessions", new JObject { ["SessionID"] = oDR.SessionID, ["WebUserID"] = oDR.WebUserID, ["LoginDT"] = DateTime.Now });
                return oDR;
            });
        }

        public cTerminalInfoDR IID_VerifyTerminal(DataWebSession session, int locationID, string machineName, int pcID) {
            return Write(() => {
                JObject oTerminal = S.Rows("Terminals", "MachineName", machineName).FirstOrDefault(t => (int)t["LocationID"] == locationID);
                bool bNew = oTerminal == null;
                if (bNew) oTerminal = S.Add("Terminals", new JObject { ["PCID"] = S.NextID("Terminals", "PCID"), ["MachineName"] = machineName, ["LocationID"] = locationID });
                return new cTerminalInfoDR { PCID = (int)oTerminal["PCID"], ForceFullSync = bNew };
            });
        }

        public string IID_GetStaticDataLocation(DataWebSession session, int staticDataGroup, int locationID, int jurisdictionID) {
            return Read(() => {
                switch ((StaticDataGroup)staticDataGroup) {
                    case StaticDataGroup.Snapshot: return J(Snapshot(locationID));
                    case StaticDataGroup.AppointmentSnapshot: return J(S.Rows("Appointments", "LocationID", locationID));
                    case StaticDataGroup.Jurisdiction: return J(S.Rows("Jurisdictions", "JurisdictionID", (int?)Loc(locationID)["JurisdictionID"] ?? jurisdictionID));
                    case StaticDataGroup.Install: return J(Store.AsList<cInstallDR>(ActiveInstalls().Where(r => ClientsAt(locationID).Any(c => (long)c["ClientID"] == (long)r["ClientID"]))));
                    case StaticDataGroup.SystemMessageOffline: return J(S.Rows("SystemMessages", "LocationID", locationID).Where(m => !B(m["Viewed"])));
                    case StaticDataGroup.ClientOption: return J(S.Rows("ClientOptions", "LocationID", locationID));
                    case StaticDataGroup.Location: return J(S.Rows("Locations", "LocationID", locationID));
                    default:
                        string sTable = (StaticDataGroup)staticDataGroup == StaticDataGroup.FeeGroup ? "FeeGroups" : ((StaticDataGroup)staticDataGroup).ToString();
                        return J(S.Rows(sTable).Where(r => (r["LocationID"] == null || (int)r["LocationID"] == locationID) && (r["JurisdictionID"] == null || (int)r["JurisdictionID"] == jurisdictionID)));
                }
            });
        }

        /// <summary>Stores the manifest's items; appointments, clients, vehicles, invoices and the records go into their tables. The appointment IDs given to offline ones.</summary>
        public string IID_SyncManifest(DataWebSession session, string manifestJSON, int jurisdictionID) {
            var colItems = JsonConvert.DeserializeObject<List<cManifestWork.cManifestSendItem>>(manifestJSON);
            return Write(() => {
                var colMapping = new List<PlusCommon.cTuple<int, int>>();
                foreach (var oItem in colItems) {
                    JObject oData = JObject.Parse(oItem.Data);
                    S.Add("ManifestItems", new JObject { ["TransactionType"] = oItem.TransactionType, ["TransactionDT"] = oItem.TransactionDT, ["WebUserID"] = oItem.WebUserID, ["Data"] = oData });
                    switch ((PlusBusi.ManifestItemType)oItem.TransactionType) {
                        case PlusBusi.ManifestItemType.Appointment:
                            int iOld = (int)oData["AppointmentID"];
                            JObject oAppt = iOld > 0 ? S.Find("Appointments", "AppointmentID", iOld) : null;
                            if (oAppt == null) {
                                oData["AppointmentID"] = (int)S.NextID("Appointments", "AppointmentID");
                                S.Add("Appointments", oData);
                                if (iOld <= 0) colMapping.Add(new PlusCommon.cTuple<int, int>(iOld, (int)oData["AppointmentID"]));
                            } else oAppt.Merge(oData, k_Merge);
                            break;
                        // The kinds the client saves a client, vehicle or client's options under (enrolment, demographics, program end date).
                        case PlusBusi.ManifestItemType.Client: case PlusBusi.ManifestItemType.ClientObj: case PlusBusi.ManifestItemType.ClientDemographics:
                        case PlusBusi.ManifestItemType.ClientZ: case PlusBusi.ManifestItemType.tblClient: case PlusBusi.ManifestItemType.BusiClient:
                        case PlusBusi.ManifestItemType.ClientOffline: Upsert("Clients", "ClientID", oData); break;
                        case PlusBusi.ManifestItemType.Vehicle: case PlusBusi.ManifestItemType.VehicleObj: Upsert("Vehicles", "VehicleID", oData); break;
                        case PlusBusi.ManifestItemType.ClientOption: case PlusBusi.ManifestItemType.Client_Option: case PlusBusi.ManifestItemType.ClientOptionObj:
                            Upsert("ClientOptions", "ClientID", oData); break;
                        case PlusBusi.ManifestItemType.Unit: case PlusBusi.ManifestItemType.UnitFirmware:
                            if (Unit((string)oData["Serial"]) is JObject oUnit) oUnit["FirmwareRevisionID"] = oData["FirmwareRevisionID"];
                            break;
                        case PlusBusi.ManifestItemType.SystemMessage:
                            foreach (JObject m in S.Rows("SystemMessages", "SystemMessageID", (string)oData["SystemMessageID"])) m["Viewed"] = true;
                            break;
                        case PlusBusi.ManifestItemType.Invoice:
                        case PlusBusi.ManifestItemType.Case_Invoice:
                            // The invoice already stored (same ID, else same number: a service's invoice sent again once completed) takes
                            // the invoice's fields; a case invoice (the service's completion) only its completion and report.
                            JObject oInvoice = S.Find("Invoices", "InvoiceID", (string)oData["InvoiceID"]) ?? S.Find("Invoices", "InvoiceNumber", (string)oData["InvoiceNumber"]);
                            bool bInvoice = oItem.TransactionType == (int)PlusBusi.ManifestItemType.Invoice;
                            if (oInvoice == null && bInvoice) { oData["InvoiceID"] = S.NextID("Invoices", "InvoiceID"); InvoiceDates(S.Add("Invoices", oData)); }
                            else if (oInvoice != null && bInvoice) { oData["InvoiceID"] = oInvoice["InvoiceID"]; oInvoice.Merge(oData, k_Merge); InvoiceDates(oInvoice); }
                            else if (oInvoice != null) { oInvoice["Completed"] = B(oInvoice["Completed"]) || B(oData["Completed"]); oInvoice["JurReportGeneric"] = oData["JurReportGeneric"]; }
                            break;
                        case PlusBusi.ManifestItemType.Calibration: S.Add("Calibrations", oData); break;
                        case PlusBusi.ManifestItemType.Eventlog: oData["WebUserID"] = oItem.WebUserID; S.Add("EventLogs", oData); break;
                        case PlusBusi.ManifestItemType.DeviceFailure: S.Add("DeviceFailures", oData); break;
                        case PlusBusi.ManifestItemType.InstallChange: ApplyInstallChange(oData.ToObject<cInstallChangeDR>()); break;
                        case PlusBusi.ManifestItemType.Solution: oData["SolutionID"] = S.NextID("Solutions", "SolutionID"); S.Add("Solutions", oData); break;
                    }
                }
                return J(colMapping);
            });
        }

        private void Upsert(string sTable, string sKey, JObject oData) {
            if (((long?)oData[sKey] ?? 0) == 0) return;
            JObject oRow = S.Find(sTable, sKey, (long)oData[sKey]);
            if (oRow == null) S.Add(sTable, oData); else oRow.Merge(oData, k_Merge);
        }

        public DateTime IID_GetServerDateTime(DataWebSession session, int locationID) {
            JObject oLoc = Read(() => Loc(locationID));
            return DateTime.SpecifyKind(DateTime.UtcNow, DateTimeKind.Unspecified).AddHours(((int?)oLoc["TimeZoneAdjust"] ?? 0) + (B(oLoc["DaylightSavingsTime"]) && TimeZoneInfo.Local.IsDaylightSavingTime(DateTime.Now) ? 1 : 0)).AddMinutes((int?)oLoc["TimeZoneAdjustMinutes"] ?? 0);
        }

        public string GetInternationalLocationDateTime(DataWebSession session, int locationID, string timeZoneID) {
            JObject oLoc = Read(() => Loc(locationID));
            return J(new cLocationTimeZoneCheckDR { LocalTime = IID_GetServerDateTime(session, locationID), LocationHourOffset = (int?)oLoc["TimeZoneAdjust"] ?? 0,
                LocationMinuteOffset = (int?)oLoc["TimeZoneAdjustMinutes"] ?? 0 });
        }

        public string IID_GetLocationListWebUser(DataWebSession session) {
            return Read(() => J(S.Find("WebUsers", "WebUserID", session.WebUserID)["LocationIDs"].Select(l => Loc((int)l))
                .Select(l => new cLocation_ListWebUserDR { LocationID = (int)l["LocationID"], Name = (string)l["Name"], JurisdictionID = (int)l["JurisdictionID"] })));
        }

        public string IID_GetJurisdiction_ByLocation(DataWebSession session, int locationID) {
            return Read(() => J(Store.As<JurisdictionDO>(Jur((int?)Loc(locationID)["JurisdictionID"] ?? 0))));
        }

        public string IID_GetClientListByLocation(DataWebSession session, int locationID, int jurisdictionID) {
            return Read(() => J(ClientTuples(ClientsAt(locationID))));
        }

        public string IID_GetSystemMessageList(DataWebSession session, long recipientID, int messageType, bool viewed, int jurisdictionID, bool sent) {
            return Read(() => J(Store.AsList<cSystemMessageListDR>(S.Rows("SystemMessages", sent ? "FromWebUserID" : "RecipientID", recipientID)
                .Where(m => (int)m["SystemMessageTypeID"] == messageType && B(m["Viewed"]) == viewed))));
        }

        public void IID_SetSystemMessageViewed(DataWebSession session, int systemMessageID, int jurisdictionID) {
            Write(() => { foreach (JObject m in S.Rows("SystemMessages", "SystemMessageID", systemMessageID)) m["Viewed"] = true; });
        }

        public string IID_GetFileDownloadList(DataWebSession session, DateTime lastDownloadDT, int terminalId, int locationID, int jurisdictionID) {
            return Read(() => J(Store.AsList<cFileDownloadDR>(S.Rows("FileDownloads").Where(r => ((int?)r["LocationID"] ?? 0) is int i && (i == 0 || i == locationID) && (D(r["AddDT"]) ?? DateTime.MaxValue) > lastDownloadDT))));
        }

        public string IID_GetFileUploadList(DataWebSession session, int terminalId, int jurisdictionID) {
            return Read(() => J(Store.AsList<cFileUploadDR>(S.Rows("FileUploadRequests", "TerminalID", terminalId).Where(r => !B(r["Done"])))));
        }

        public void IID_MarkFileUploadComplete(DataWebSession session, int fileUploadID, int jurisdictionID) {
            Write(() => { foreach (JObject r in S.Rows("FileUploadRequests", "FileUploadID", fileUploadID)) r["Done"] = true; });
        }

        #endregion

        #region Units and installs

        public bool IID_VerifyUnit_Exists(DataWebSession session, string serialNumber, int jurisdictionID) { return Read(() => Unit(serialNumber) != null); }
        public int IID_GetUnitType(string serialNumber, int jurisdictionID) { return Read(() => (int?)Unit(serialNumber)?["UnitTypeID"] ?? 0); }
        public bool QS_CheckForRecall(DataWebSession session, int jurisdictionID, string serialNumber) { return Read(() => B(Unit(serialNumber)?["Recall"])); }
        public bool CheckInstalledCameraForRecall(DataWebSession session, long vehicleID) { return Read(() => HasActiveUnit(vehicleID, k_UnitCamera, true)); }
        public bool CheckInstalledRelayForRecall(DataWebSession session, long vehicleID) { return Read(() => HasActiveUnit(vehicleID, k_UnitRelay, true)); }
        public bool IsCameraInstalled(DataWebSession session, long vehicleID) { return Read(() => HasActiveUnit(vehicleID, k_UnitCamera, false)); }

        public string IID_GetInstallActiveDetail_BySerial(DataWebSession session, string serialNumber, int jurisdictionID) { return QS_CheckInstallStatus(session, jurisdictionID, serialNumber, 0); }
        public string QS_CheckInstallStatus(DataWebSession session, int jurisdictionID, string serialNumber, int webUserID) {
            return Read(() => J(Store.AsList<cInstallDR>(ActiveInstalls().Where(r => string.Equals((string)r["Serial"], serialNumber, StringComparison.OrdinalIgnoreCase)))));
        }
        public List<cInstallDR> GetVehicleInstalls(DataWebSession session, long vehicleID) { return Read(() => Store.AsList<cInstallDR>(S.Rows("Installs", "VehicleID", vehicleID))); }
        public string QS_GetInstallsForVehicle(DataWebSession session, long vehicleID, int jurisdictionID) { return J(GetVehicleInstalls(session, vehicleID)); }
        public List<cInstallDR> GetInstallsByClientDeviceID(DataWebSession session, long clientID, int deviceTypeID) {
            return Read(() => Store.AsList<cInstallDR>(S.Rows("Installs", "ClientID", clientID).Where(r => (int?)Unit((string)r["Serial"])?["DeviceTypeID"] == deviceTypeID)));
        }
        public bool ClientHasUnremovedInstallsAtVehicle(DataWebSession session, int jurisdictionID, long clientID, long vehicleID) {
            return Read(() => ActiveInstalls().Any(r => (long)r["ClientID"] == clientID && (long)r["VehicleID"] == vehicleID));
        }
        /// <summary>An interpreter install is an active install of install type 5.</summary>
        public bool ClientHasInterpreterInstall(DataWebSession session, long clientID, int jurisdictionID) {
            return Read(() => ActiveInstalls().Any(r => (long)r["ClientID"] == clientID && (int)r["InstallTypeID"] == 5));
        }
        public bool QS_CheckForUnitInstalls(DataWebSession session, string unitListJSON, int jurisdictionID) {
            var colSerials = JToken.Parse(unitListJSON).SelectTokens("$..Serial").Select(x => (string)x).Concat(JToken.Parse(unitListJSON).OfType<JValue>().Select(x => (string)x)).ToList();
            return Read(() => ActiveInstalls().Any(r => colSerials.Contains((string)r["Serial"], StringComparer.OrdinalIgnoreCase)));
        }
        public string IID_GetServiceVerifyInstall(DataWebSession session, long clientID, string handsetSerial, List<string> skipSerials, int jurisdictionID) {
            return Read(() => {
                JObject oInstall = ActiveInstalls().FirstOrDefault(r => (string)r["Serial"] == handsetSerial);
                var oDR = new cServiceVerifyInstallDR { ClientID = clientID, Serial = handsetSerial,
                    Status = oInstall == null ? (int)InstallStatusID.Available : (long)oInstall["ClientID"] == clientID ? (int)InstallStatusID.ClientInstalled : (int)InstallStatusID.DiffClient,
                    InstalledVehicleID = oInstall == null ? 0 : (long)oInstall["VehicleID"],
                    AvailableVehicleIDs = S.Rows("Vehicles", "ClientID", clientID).Select(v => (long)v["VehicleID"]).Where(v => !ActiveInstalls().Any(r => (long)r["VehicleID"] == v && !(skipSerials ?? new List<string>()).Contains((string)r["Serial"]))).ToList() };
                // The relays and cameras still installed beside the handset, other than the ones connected (skipSerials).
                var colOthers = oInstall == null ? new List<JObject>() : ActiveInstalls().Where(r => (long)r["VehicleID"] == (long)oInstall["VehicleID"] && !(skipSerials ?? new List<string>()).Contains((string)r["Serial"], StringComparer.OrdinalIgnoreCase))
                    .Select(r => Unit((string)r["Serial"])).Where(u => u != null && ((int)u["UnitTypeID"] == k_UnitRelay || (int)u["UnitTypeID"] == k_UnitCamera)).ToList();
                return J(new cServiceUnitInstallsDR { ServiceVerifyInstallDR = oDR,
                    RelayAndCameraInstalls = colOthers.Select(u => new cUnit_RelayCameraInstallInfoDR { Serial = (string)u["Serial"], isRelay = (int)u["UnitTypeID"] == k_UnitRelay }).ToList() });
            });
        }
        public ClientMMUInstallDR GetMMUInstallStatus(DataWebSession session, int jurisdictionID, string handsetSerialNumber, string mmuBaseSerialNumber, string pamSerialNumber) {
            // Not installed anywhere: Deinstall, the status MMUService.ConnectNewDevice takes for the unit that replaces a deinstalled one.
            return Read(() => new ClientMMUInstallDR { InstallStatus = ActiveInstalls().Any(r => new[] { handsetSerialNumber, mmuBaseSerialNumber, pamSerialNumber }.Contains((string)r["Serial"])) ? (int)InstallStatusID.Installed : (int)InstallStatusID.Deinstall });
        }
        public bool CheckForWirelessData(DataWebSession session, int jurisdictionID, string serialNumber, int days, string deviceKind) {
            return Read(() => (D(Unit(serialNumber)?["WirelessDataDT"]) ?? DateTime.MinValue) > DateTime.Now.AddDays(-days));
        }
        public int FailedStabilitiesInLastSixMonths(DataWebSession session, string handsetSerialNumber, int jurisdictionID) {
            return Read(() => S.Rows("Calibrations", "Serial", handsetSerialNumber).Count(c => !B(c["IsPass"]) && (DateTime)c["CalibrationDT"] > DateTime.Now.AddMonths(-6)));
        }
        public string GetUnitTypesForJurisdiction(DataWebSession session, int jurisdictionID) { return Read(() => J(Store.AsList<cUnit_RegionUnitTypeBrandServiceXrefDR>(S.Rows("UnitTypes", "JurisdictionID", jurisdictionID)))); }
        public void UpdateFirmwareVersion(DataWebSession session, int jurisdictionID, string serialNumber, int deviceType, string firmwareVersion) {
            Write(() => { if (Unit(serialNumber) is JObject u) u["FirmwareVersion"] = firmwareVersion; });
        }
        public void QS_UpdateFirmwareForUnit(DataWebSession session, int jurisdictionID, string serialNumber, int deviceType, string firmwareVersion, int webUserID) { UpdateFirmwareVersion(session, jurisdictionID, serialNumber, deviceType, firmwareVersion); }
        public void UpdateIMEINumber(DataWebSession session, string imeiNumber, string cameraSerialNumber, bool goodIMEI, int webUserID, int locationID, int jurisdictionID) {
            Write(() => { if (goodIMEI && Unit(cameraSerialNumber) is JObject u) u["IMEI"] = imeiNumber; });
        }
        public string IID_SaveUnitLocation(DataWebSession session, string unitLocationJSON, int jurisdictionID) {
            JObject oLoc = JObject.Parse(unitLocationJSON);
            return Write(() => {
                JObject oUnit = Unit((string)oLoc["Serial"]);
                if (oUnit == null) return J(Errors("Unit " + (string)oLoc["Serial"] + " does not exist."));
                oUnit["LocationID"] = oLoc["LocationID"];
                oUnit["UnitStatusID"] = oLoc["UnitStatusID"];
                return J(new List<cValidationError>());
            });
        }
        public bool RecordInstallChange(DataWebSession session, int jurisdictionID, cInstallChangeDR installChange) { Write(() => ApplyInstallChange(installChange)); return true; }
        public bool QS_ProcessInstallChanges(DataWebSession session, string installChangesJSON, int jurisdictionID) {
            var colChanges = JsonConvert.DeserializeObject<List<cInstallChangeDR>>(installChangesJSON);
            Write(() => colChanges.ForEach(ApplyInstallChange));
            return true;
        }
        public void QS_UpdateHSOnlyInterlockExchangeRecords(DataWebSession session, long vehicleID, string handsetSerialNumber, int jurisdictionID, long swapToVehicleID, DateTime nextServiceDT, int webUserID) {
            Write(() => { foreach (JObject r in ActiveInstalls().Where(r => (long)r["VehicleID"] == vehicleID && (string)r["Serial"] == handsetSerialNumber)) r["VehicleID"] = swapToVehicleID; });
        }
        public void RecordCalibration(DataWebSession session, int jurisdictionID, cCalibrationDR calibration, int webUserID) { Write(() => S.Add("Calibrations", calibration)); }
        public void RecordDeviceFailure(DataWebSession session, int jurisdictionID, PlusClientData.GalvoNia.cDeviceFailureDR deviceFailure, int webUserID) {
            Write(() => S.Add("DeviceFailures", new JObject { ["DeviceFailureID"] = S.NextID("DeviceFailures", "DeviceFailureID"), ["SerialNumber"] = deviceFailure.SerialNumberk__BackingField,
                ["Message"] = deviceFailure.Messagek__BackingField, ["DeviceFailureDT"] = deviceFailure.DeviceFailureDTk__BackingField, ["LocationID"] = deviceFailure.LocationIDk__BackingField,
                ["AppointmentID"] = deviceFailure.AppointmentIDk__BackingField, ["JurisdictionID"] = jurisdictionID, ["WebUserID"] = webUserID }));
        }
        public PlusDomain.MMUReferenceImageUploadResult UploadReferenceImage(DataWebSession session, int jurisdictionID, long clientID, byte[] image) {
            Write(() => S.Add("ReferenceImages", new JObject { ["ClientID"] = clientID, ["Image"] = Convert.ToBase64String(image), ["AddDT"] = DateTime.Now }));
            return PlusDomain.MMUReferenceImageUploadResult.Success;
        }
        public string PAM_CheckIfReferencePhotoExists(long clientID) {
            return Read(() => (string)S.Rows("ReferenceImages", "ClientID", clientID).LastOrDefault()?["Image"] ?? "");
        }

        #endregion

        #region Clients and vehicles

        public void AddClientComment(DataWebSession session, long clientID, int jurisdictionID, int webUserID, string comment) {
            Write(() => S.Add("Comments", new JObject { ["ClientID"] = clientID, ["WebUserID"] = webUserID, ["Comment"] = comment, ["AddDT"] = DateTime.Now }));
        }
        public void SetClientIndigentStatus(DataWebSession session, long clientID, int jurisdictionID, int webUserID, bool indigent) { Write(() => Client(clientID)["Indigent"] = indigent); }
        public void UpdateClientContractEndDate(DataWebSession session, long clientID, int jurisdictionID, int webUserID) { Write(() => Client(clientID)["ContractEndDate"] = DateTime.Now); }
        public int QS_GetClientBrandID(DataWebSession session, long clientID, int jurisdictionID) { return Read(() => (int)Client(clientID)["BrandID"]); }
        public bool QS_ClientIDInThisJur(DataWebSession session, long clientID, int jurisdictionID) { return Read(() => Client(clientID) is JObject c && (int?)Loc((int)c["LocationID"])["JurisdictionID"] == jurisdictionID); }
        public void QS_IsClientPhoneNumberNull(long clientID, int jurisdictionID, ref bool noPhoneNumber) { noPhoneNumber = Read(() => string.IsNullOrWhiteSpace((string)Client(clientID)?["HomePhone"])); }
        public double? GetClientDailyRate(DataWebSession session, long clientID, int jurisdictionID, int webUserID) { return Read(() => (double?)Client(clientID)?["DailyRate"]); }
        public int GetClientMonitoringIntvl_fleet(DataWebSession session, long clientID, int jurisdictionID) { return QS_GetlientMonitoringIntvl(session, clientID, jurisdictionID); }
        public int QS_GetlientMonitoringIntvl(DataWebSession session, long clientID, int jurisdictionID) { return Read(() => (int?)Client(clientID)?["MonIntvl"] ?? 0); }
        public void QS_SaveClientMonitoringIntvl(DataWebSession session, long clientID, byte monitoringIntvl, int jurisdictionID) { Write(() => Client(clientID)["MonIntvl"] = monitoringIntvl); }
        public cClientInfoDR GetClientInfo(DataWebSession session, int jurisdictionID, long clientID) {
            return Read(() => new cClientInfoDR { ClientID = clientID, InstalledUnits = ActiveInstalls().Where(r => (long)r["ClientID"] == clientID).Select(r => Store.As<cUnit_ListDR>(Unit((string)r["Serial"]))).Where(u => u != null).ToList() });
        }
        public string ClientServiceCheck(DataWebSession session, long vehicleID, int jurisdictionID) {
            return Read(() => {
                JObject oVehicle = Vehicle(vehicleID), oClient = Client((long)oVehicle["ClientID"]);
                var oFields = Store.As<PlusBusi.cServiceCheck.cServiceCheckFields>(oClient);
                oFields.VIN = (string)oVehicle["VIN"];
                oFields.DeinstallAuthorized = D(oClient["ContractEndDate"]) != null;
                return J(oFields);
            });
        }
        public bool CheckDuplicateVINforClient(DataWebSession session, string vin, long clientID, int jurisdictionID, long vehicleID) {
            return Read(() => S.Rows("Vehicles", "ClientID", clientID).Any(v => (long)v["VehicleID"] != vehicleID && string.Equals((string)v["VIN"], vin, StringComparison.OrdinalIgnoreCase)));
        }
        public string QS_GetVehicleForVehicleEdit(DataWebSession session, long vehicleID, int jurisdictionID) {
            return Read(() => {
                JObject oRow = (JObject)Vehicle(vehicleID).DeepClone();
                oRow["LocationID"] = Client((long)oRow["ClientID"])?["LocationID"];
                oRow["EngineRun"] = oRow["Engine_Run"];
                return J(Store.As<cVehicleForVehicleEdit>(oRow));
            });
        }
        public void SaveEngineRunType(DataWebSession session, long vehicleID, int engineRunType, int jurisdictionID) { Write(() => Vehicle(vehicleID)["Engine_Run"] = engineRunType); }
        public string GetVehiclePaidToDate(DataWebSession session, long vehicleID, int locationID, int jurisdictionID) { return Read(() => J((DateTime?)Vehicle(vehicleID)?["PaidToDT"] ?? DateTime.MinValue)); }
        public void UpdateVehicleLastServiceComplete(DataWebSession session, long vehicleID, DateTime serviceDT, int locationID, int serviceID, int webUserID, int jurisdictionID) {
            Write(() => { if (Vehicle(vehicleID) is JObject v) v["LastServiceDT"] = serviceDT; });
        }
        /// <summary>The last service (else today) plus the client's monitoring interval.</summary>
        public DateTime GetMaxNextCheckInDate(DataWebSession session, long vehicleID, int jurisdictionID, int webUserID) {
            return Read(() => {
                JObject oVehicle = Vehicle(vehicleID);
                return (D(oVehicle["LastServiceDT"]) ?? DateTime.Today).AddDays((int?)Client((long)oVehicle["ClientID"])?["MonIntvl"] ?? 0);
            });
        }
        public string QS_GetClientNSD(long vehicleID, int jurisdictionID, DataWebSession session) { return J(GetMaxNextCheckInDate(session, vehicleID, jurisdictionID, 0).ToString("yyyy-MM-dd")); }
        public string QS_GetInstallableClients(int jurisdictionID, int locationID, DataWebSession session, bool all) {
            return Read(() => J(ClientTuples(ClientsAt(locationID).Where(c => all || !ActiveInstalls().Any(r => (long)r["ClientID"] == (long)c["ClientID"])))));
        }
        public string QS_GetInstallableClientsWithProgramType(int jurisdictionID, int locationID, DataWebSession session, bool all, string programTypesJSON) {
            var colTypes = JsonConvert.DeserializeObject<List<int>>(programTypesJSON);
            return Read(() => J(ClientTuples(ClientsAt(locationID).Where(c => colTypes.Contains((int?)c["ProgramTypeID"] ?? 0) && (all || !ActiveInstalls().Any(r => (long)r["ClientID"] == (long)c["ClientID"]))))));
        }
        public string GetMMUInstallableClients(DataWebSession session, int jurisdictionID, int locationID, bool all) { return QS_GetInstallableClients(jurisdictionID, locationID, session, all); }
        public string QS_GetClientOptionsForInstall(DataWebSession session, long clientID, int jurisdictionID, int webUserID) { return Read(() => J(S.Find("ClientOptions", "ClientID", clientID))); }
        public string QS_GetUnifiedOptionFileForClient(DataWebSession session, long clientID, int jurisdictionID) {
            return Read(() => S.Find("UnifiedOptions", "UnifiedOptionID", (int?)Client(clientID)?["UnifiedOptionID"] ?? 0)?["Options"]?.ToString(Formatting.None) ?? "");
        }
        public string GetUnifiedOptionFileForClientAndServiceType(DataWebSession session, long clientID, int serviceID, int jurisdictionID, int unifiedOptionID) {
            return unifiedOptionID > 0 ? Read(() => S.Find("UnifiedOptions", "UnifiedOptionID", unifiedOptionID)?["Options"]?.ToString(Formatting.None) ?? "") : QS_GetUnifiedOptionFileForClient(session, clientID, jurisdictionID);
        }
        public string QS_GetRegionRules(long clientID, int jurisdictionID, int webUserID) {
            return Read(() => {
                JObject oClient = Client(clientID);
                return J(Store.AsList<RegionRuleDetailDR>(S.Rows("RegionRule").Where(r => (int)r["RegionID"] == ((int?)oClient["ConvictionStateID"] ?? -1) || (int)r["RegionID"] == ((int?)oClient["ConvictionCountyID"] ?? -1))));
            });
        }
        public bool CheckRandomIAL(DataWebSession session, int jurisdictionID, int regionID, int productID) { return Read(() => S.Rows("RandomIAL", "RegionID", regionID).Any(r => (int)r["ProductID"] == productID)); }

        public PlusBusi.cQuickService.QuickServiceStartResponse QS_QuickServiceStart(DataWebSession session, string serialNumber) {
            return Read(() => {
                JObject oInstall = ActiveInstalls().FirstOrDefault(r => string.Equals((string)r["Serial"], serialNumber, StringComparison.OrdinalIgnoreCase));
                JObject oClient = oInstall == null ? null : Client((long)oInstall["ClientID"]);
                return new PlusBusi.cQuickService.QuickServiceStartResponse {
                    // A unit installed nowhere: no client yet (an empty one, of the web user's brand) at the session's location.
                    oClient = Store.As<ClientDO>(oClient) ?? new ClientDO { BrandId = (int?)S.Find("WebUsers", "WebUserID", session?.WebUserID ?? 0)?["BrandId"] }, oLocationInfo = Store.As<cLocationDR>(Loc((int?)oClient?["LocationID"] ?? session?.LocationID ?? 0)),
                    Installs = oClient == null ? new List<cInstallDR>() : Store.AsList<cInstallDR>(S.Rows("Installs", "ClientID", (long)oClient["ClientID"])),
                    RegionRules = oClient == null ? new List<RegionRuleDetailDR>() : JsonConvert.DeserializeObject<List<RegionRuleDetailDR>>(QS_GetRegionRules((long)oClient["ClientID"], 0, 0)),
                    ProgramTypeID = (int?)oClient?["ProgramTypeID"] ?? 0 };
            });
        }
        public string QS_GetServiceStart(DataWebSession session, string startDataJSON) {
            var oRequest = JsonConvert.DeserializeObject<PlusBusi.cQuickService.QuickServiceStartRequest>(startDataJSON);
            return J(QS_QuickServiceStart(session, new[] { oRequest.HandsetSerial, oRequest.RelaySerial, oRequest.CameraSerial }.FirstOrDefault(s => !string.IsNullOrEmpty(s)) ?? ""));
        }
        /// <summary>The start of a Quick Service: what QS_QuickServiceStart answers for the request's first serial, with the client's options.</summary>
        public void QS_StartRequest(DataWebSession session, ref PlusBusi.cQuickService.QuickServiceStartResponse response, PlusBusi.cQuickService.QuickServiceStartRequest request) {
            Write(() => S.Add("QSLog", new JObject { ["Event"] = "StartRequest", ["Request"] = JObject.FromObject(request), ["AddDT"] = DateTime.Now }));
            response = QS_QuickServiceStart(session, new[] { request.HandsetSerial, request.RelaySerial, request.CameraSerial }.FirstOrDefault(s => !string.IsNullOrEmpty(s)) ?? "");
            long? lClientID = response.oClient?.ClientID;
            response.ClientsOptions = lClientID == null ? null : Read(() => Store.As<BRIDEVEL_DeviceCommon.cClientOptionDR>(S.Find("ClientOptions", "ClientID", lClientID)));
        }
        public void QS_LogEvent(DataWebSession session, string eventName) { Write(() => S.Add("QSLog", new JObject { ["Event"] = eventName, ["WebUserID"] = session?.WebUserID, ["AddDT"] = DateTime.Now })); }
        public void QS_LogMessage(DataWebSession session, string logItemJSON) { Write(() => S.Add("QSLog", new JObject { ["Event"] = "Message", ["Item"] = JToken.Parse(logItemJSON), ["AddDT"] = DateTime.Now })); }
        public string QS_GetStepsForService(DataWebSession session, int serviceTypeID, int jurisdictionID, int locationID) {
            return Read(() => J(Store.AsList<cQSServiceStepDR>(S.Rows("QSServiceSteps", "QSServiceID", serviceTypeID).Where(r => (int)r["JurisdictionID"] == jurisdictionID))));
        }
        public string QS_GetFirmwareRepository(int webUserID, int jurisdictionID) {
            return J(new UnifiedBusiness.FirmwareRevision().GetFirmwareRevisions(jurisdictionID));
        }

        #endregion

        #region Appointments

        public int CreateAppointment(DataWebSession session, int jurisdictionID, cAppointmentDR appointment, int webUserID) {
            return Write(() => {
                int iLocationID = (int?)Client(appointment.ClientID ?? 0)?["LocationID"] ?? session?.LocationID ?? 0;
                int iID = NewAppointment(appointment.ClientID ?? 0, appointment.VehicleID ?? 0, iLocationID, appointment.ServiceID, appointment.BeginDT);
                JObject oRow = S.Find("Appointments", "AppointmentID", iID);
                oRow["EndDT"] = appointment.EndDT; oRow["BayID"] = appointment.BayID; oRow["Note"] = appointment.Note;
                oRow["AppointmentStatusID"] = appointment.AppointmentStatusID; oRow["NewVehicleID"] = appointment.NewVehicleID ?? 0; oRow["ReplacementCodeID"] = appointment.ReplacementCodeID;
                return iID;
            });
        }
        public int QS_CreateApp(long vehicleID, int serviceType, DataWebSession session) { return QS_CreateInstantAppointment(session, 0, vehicleID, null, serviceType, session?.LocationID ?? 0, session?.WebUserID ?? 0); }
        public int QS_CreateInstantAppointment(DataWebSession session, int jurisdictionID, long vehicleID, DateTime? beginDT, int serviceType, int locationID, int webUserID) {
            return Write(() => NewAppointment((long?)Vehicle(vehicleID)?["ClientID"] ?? 0, vehicleID, locationID, serviceType, beginDT ?? DateTime.Now));
        }
        public List<cAppointmentDR> GetClientAppointments(DataWebSession session, int jurisdictionID, long clientID, int webUserID) { return Read(() => S.Appointments(S.Rows("Appointments", "ClientID", clientID))); }
        public string QS_GetAppointmentsForLocation(DataWebSession session, int locationID, int jurisdictionID) {
            return Read(() => J(Store.AsList<cAppointmentDR>(S.Rows("Appointments", "LocationID", locationID).Where(a => ((DateTime)a["BeginDT"]).Date == DateTime.Today))));
        }
        public string IID_GetAppointmentList(DataWebSession session, long vehicleID, int jurisdictionID) {
            return Read(() => J(Store.AsList<cAppointmentListDR>(S.Rows("Appointments", "VehicleID", vehicleID).Where(a => (DateTime)a["BeginDT"] >= DateTime.Today))));
        }
        public string GetNextAppointment(DataWebSession session, int locationID, string fromDT, long clientID) {
            DateTime dtFrom = DateTime.Parse(fromDT);
            return Read(() => J(Store.AsList<cAppointmentListDR>(S.Rows("Appointments", "ClientID", clientID).Where(a => (DateTime)a["BeginDT"] >= dtFrom).OrderBy(a => (DateTime)a["BeginDT"]))));
        }
        public List<cAppointmentDR> QS_OpenAppointments(int jurisdictionID, string handsetSerial, DateTime? fromDT, int hours, DataWebSession session) {
            DateTime dtFrom = fromDT ?? DateTime.Now.AddHours(-hours), dtTo = dtFrom.AddHours(2 * hours);
            return Read(() => {
                var colVehicles = ActiveInstalls().Where(r => (string)r["Serial"] == handsetSerial).Select(r => (long)r["VehicleID"]).ToList();
                return S.Appointments(S.Rows("Appointments").Where(a => colVehicles.Contains((long?)a["VehicleID"] ?? 0) && (int)a["AppointmentStatusID"] != k_StatusKept && (DateTime)a["BeginDT"] >= dtFrom && (DateTime)a["BeginDT"] <= dtTo));
            });
        }
        public void MarkAppointmentsKeptForDate(DataWebSession session, int jurisdictionID, string by, long id, List<int> apptTypes, DateTime keptDT) {
            Write(() => {
                foreach (JObject a in S.Rows("Appointments", by == "client" ? "ClientID" : "VehicleID", id).Where(a => ((DateTime)a["BeginDT"]).Date == keptDT.Date && (apptTypes == null || apptTypes.Count == 0 || apptTypes.Contains((int?)a["ApptTypeID"] ?? 0))))
                    a["AppointmentStatusID"] = k_StatusKept;
            });
        }
        public void MarkAppointmentsKeptForDate2(DataWebSession session, int jurisdictionID, string by, long id, List<int> apptTypes, int appointmentID) {
            Write(() => { foreach (JObject a in S.Rows("Appointments", "AppointmentID", appointmentID)) a["AppointmentStatusID"] = k_StatusKept; });
        }
        public void MoveAppointmentsToNewVehicle(DataWebSession session, long vehicleID, long newVehicleID, int locationID, int jurisdictionID, DateTime fromDT) {
            Write(() => { foreach (JObject a in S.Rows("Appointments", "VehicleID", vehicleID).Where(a => (DateTime)a["BeginDT"] >= fromDT)) a["VehicleID"] = newVehicleID; });
        }
        public string GetAppointmentCreationInfo(DataWebSession session, int jurisdictionID, int webUserID, int clientLocationID, long clientID) {
            return Read(() => J(new cAppointmentCreationInfo {
                FeeList = Store.AsList<cFeeListLocClientDR>(S.Rows("FeeList", "LocationID", clientLocationID)),
                BayNormalHours = Store.AsList<cBayNormalHourDR>(S.Rows("BayNormalHour", "LocationID", clientLocationID)),
                BayClosingHours = Store.AsList<BayClosingDO>(S.Rows("BayClosing", "LocationID", clientLocationID)),
                AppointmentByLocations = Store.AsList<cApptByLocationDR>(S.Rows("Appointments", "LocationID", clientLocationID).Where(a => (DateTime)a["BeginDT"] >= DateTime.Today)),
                // One row of the client's fields per vehicle of the client (one when it has none).
                ClientVehicleInfo = Store.AsList<cClientVehicleDR>(S.Rows("Vehicles", "ClientID", clientID).Select(v => Client(clientID)).DefaultIfEmpty(Client(clientID)).Where(c => c != null)),
                NameSuffixes = Store.AsList<PlusCommon.cTupleID>(S.Rows("NameSuffix")),
                ReplacementCodes = Store.AsList<ReplacementCodeDO>(S.Rows("ReplacementCode")) }));
        }

        #endregion

        #region Locations, fees and payments

        public bool GetVinVerificationEnabled(int locationID) { return Read(() => B(Loc(locationID)["VinVerification"])); }
        public bool GetEnableWirelessCheckMMU(DataWebSession session, int locationID, int jurisdictionID) { return Read(() => B(Loc(locationID)["EnableWirelessCheckMMU"])); }
        public bool IsFranchiseLocation(int locationID, int jurisdictionID, int webUserID) { return Read(() => B(Loc(locationID)["Franchise"])); }
        public bool LocationGetAllowInstantDeinstall(int locationID, int jurisdictionID) { return Read(() => B(Loc(locationID)["AllowInstantDeinstall"])); }
        public decimal LocationGetMinimumPayment(int locationID, int jurisdictionID) { return Read(() => (decimal?)Loc(locationID)["MinimumPayment"] ?? 0); }
        public bool QS_GetDisallowServicePayments(int locationID, int jurisdictionID, int webUserID) { return Read(() => B(Loc(locationID)["DisallowServicePayments"])); }
        public int GetLocationMonitorInterval(int jurisdictionID, int locationID, int webUserID) { return Read(() => (int?)Loc(locationID)["MonitorInterval"] ?? 0); }
        public int GetLocationDefaultMonitoringDays(DataWebSession session, int locationID, int jurisdictionID, int webUserID) { return Read(() => (int?)Loc(locationID)["DefaultMonitoringDays"] ?? 0); }
        public int GetPAMLocationDefaultMonitoringDays(DataWebSession session, int locationID, int jurisdictionID, int webUserID) { return Read(() => (int?)Loc(locationID)["PAMMonitorInterval"] ?? 0); }
        public string GetUnifiedLocationInformation(DataWebSession session, int locationID, int jurisdictionID, int webUserID) {
            return Read(() => { JObject l = Loc(locationID); return J(new cLocationLocalRepositoryDR { LocationID = locationID, LocationName = (string)l["Name"], TimeZoneAdjust = (int?)l["TimeZoneAdjust"] ?? 0, TimeZoneAdjustMinutes = (int?)l["TimeZoneAdjustMinutes"] ?? 0, DaylightSavingsTime = B(l["DaylightSavingsTime"]) }); });
        }
        public int GetActiveSolutionByLocationID_PCID(DataWebSession session, int locationID, int pcID, int webUserID) {
            return Read(() => (int?)S.Rows("Solutions", "LocationID", locationID).LastOrDefault(r => (int?)r["PCID"] == pcID)?["SolutionID"] ?? 0);
        }
        public string IID_SaveSolution(DataWebSession session, string solutionJSON, int jurisdictionID) {
            JObject oSolution = JObject.Parse(solutionJSON);
            var colErrors = new List<string>();
            if (((decimal?)oSolution["SolutionValue"] ?? 0) <= 0) colErrors.Add("The solution value is missing.");
            if (string.IsNullOrWhiteSpace((string)oSolution["LotNumber"])) colErrors.Add("The lot number is missing.");
            if (colErrors.Count > 0) return J(Errors(colErrors.ToArray()));
            Write(() => { oSolution["SolutionID"] = S.NextID("Solutions", "SolutionID"); S.Add("Solutions", oSolution); });
            return J(new List<cValidationError>());
        }
        public string GetSolutionManufacturers() { return Read(() => J(Store.AsList<cSolutionManufacturerDR>(S.Rows("SolutionManufacturer")))); }
        public List<cFeeListLocClientDR> GetFeeList(DataWebSession session, int jurisdictionID, int locationID) { return Read(() => Store.AsList<cFeeListLocClientDR>(S.Rows("FeeList", "LocationID", locationID))); }
        public List<cServiceFeeListLocationDR> GetServiceFeeList(DataWebSession session, int jurisdictionID, int locationID) { return Read(() => Store.AsList<cServiceFeeListLocationDR>(S.Rows("ServiceFeeList", "LocationID", locationID))); }
        public List<cInvoiceTaxDR> GetInvoiceTaxRates(int locationID, int jurisdictionID) { return Read(() => Store.AsList<cInvoiceTaxDR>(S.Rows("InvoiceTax", "LocationID", locationID))); }
        public List<cPaymentTypeListDR> GetPaymentTypeList(int jurisdictionID) { return Read(() => Store.AsList<cPaymentTypeListDR>(S.Rows("PaymentType"))); }
        public List<AdjustmentTypeDO> GetAdjustmentTypes(int jurisdictionID) { return Read(() => Store.AsList<AdjustmentTypeDO>(S.Rows("AdjustmentType", "JurisdictionID", jurisdictionID))); }
        public bool CheckDirectPayEnabled(DataWebSession session, int feeGroupID, int locationID, int jurisdictionID, long clientID, int serviceID) {
            return Read(() => (Loc(locationID)["DirectPayFeeGroups"] ?? new JArray()).Any(x => (int)x == feeGroupID));
        }
        public bool CheckForInvoiceDirectPay(DataWebSession session, long clientID, int jurisdictionID, int webUserID) {
            return Read(() => Client(clientID) is JObject c && CheckDirectPayEnabled(session, (int)c["FeeGroupID"], (int)c["LocationID"], jurisdictionID, clientID, 0));
        }
        public bool QS_CheckForCameraFeeGroup(DataWebSession session, long clientID, int webUserID, int jurisdictionID) {
            return Read(() => B(S.Find("FeeGroups", "FeeGroupId", (int?)Client(clientID)?["FeeGroupID"] ?? 0)?["Camera"]));
        }
        public bool CheckForActiveOrOnFileCards(DataWebSession session, long clientID, int jurisdictionID, int webUserID) { return Read(() => S.Rows("RecurringBilling", "ClientID", clientID).Any()); }
        public bool CheckForRecurringBillingSave(int jurisdictionID, int webUserID) { return Read(() => B(Jur(jurisdictionID)["RecurringBilling"])); }
        public void StoreRecurringBillingFromClient(DataWebSession session, int gateID, string ccLastFour, string cardType, string webUserID, string vehicleID, string storedDT, int locationID, int jurisdictionID, string clientID) {
            Write(() => S.Add("RecurringBilling", new JObject { ["GateID"] = gateID, ["CCLastFour"] = ccLastFour, ["CardType"] = cardType, ["WebUserID"] = webUserID, ["VehicleID"] = vehicleID, ["StoredDT"] = storedDT, ["LocationID"] = locationID, ["ClientID"] = long.Parse(clientID) }));
        }
        public void InsertIntoUnInvoiced(DataWebSession session, long clientID, long vehicleID, int feeID, bool charge, int webUserID, int jurisdictionID) {
            Write(() => {
                JObject oFee = S.Find("FeeList", "FeeID", feeID) ?? new JObject();
                S.Add("UnInvoiced", new JObject { ["ClientID"] = clientID, ["VehicleID"] = vehicleID, ["FeeID"] = feeID, ["ServiceID"] = oFee["ServiceID"], ["Description"] = oFee["Description"],
                    ["Qty"] = 1, ["UnitPrice"] = oFee["Price"], ["BasePrice"] = oFee["Price"], ["Charge"] = charge, ["UnInvoicedDate"] = DateTime.Now, ["Invoiced"] = false });
            });
        }
        private IEnumerable<JObject> UnInvoiced(long clientID) { return S.Rows("UnInvoiced", "ClientID", clientID).Where(r => !B(r["Invoiced"])); }
        public string CheckForUnInvoicedItems(DataWebSession session, long clientID, int serviceID, int jurisdictionID, int webUserID) { return Read(() => J(Store.AsList<cInvoiceDetail>(UnInvoiced(clientID)))); }
        public decimal CheckForUnInvoicedItemsWithActiveCard(DataWebSession session, long clientID, int jurisdictionID, int webUserID) {
            return Read(() => S.Rows("RecurringBilling", "ClientID", clientID).Any() ? UnInvoiced(clientID).Sum(r => (decimal?)r["UnitPrice"] ?? 0) : 0);
        }
        public bool UnInvoicedChargeInLastTwoHours(DataWebSession session, long clientID, int jurisdictionID, int webUserID) {
            return Read(() => UnInvoiced(clientID).Any(r => B(r["Charge"]) && (DateTime)r["UnInvoicedDate"] > DateTime.Now.AddHours(-2)));
        }
        /// <summary>The un-invoiced items of the vehicle's client whose fee is not one of the client's location's fees.</summary>
        private List<JObject> InvalidItems(long vehicleID) {
            long lClientID = (long?)Vehicle(vehicleID)?["ClientID"] ?? 0;
            int iLocationID = (int?)Client(lClientID)?["LocationID"] ?? 0;
            return UnInvoiced(lClientID).Where(r => S.Find("FeeList", "FeeID", (int)r["FeeID"]) is JObject f ? (int)f["LocationID"] != iLocationID : true).ToList();
        }
        /// <summary>True when the vehicle's client has invalid invoice items (InvalidItems).</summary>
        public bool QS_IsValidInvoiceItems(long vehicleID, int serviceID, DataWebSession session) {
            return Read(() => InvalidItems(vehicleID).Any());
        }
        /// <summary>Puts the vehicle's paid-to date back to the earliest one an invalid item moved (its PaidToDTBefore).</summary>
        public void QS_ResetInvoicePayDates(DataWebSession session, long vehicleID, int jurisdictionID) {
            Write(() => {
                DateTime? dtBefore = InvalidItems(vehicleID).Select(r => D(r["PaidToDTBefore"])).Where(d => d != null).Min();
                if (dtBefore != null && Vehicle(vehicleID) is JObject v) v["PaidToDT"] = dtBefore;
            });
        }
        /// <summary>Deletes the invalid items (InvalidItems) of the vehicle's client.</summary>
        public void QS_DeleteBadInvoice(DataWebSession session, long vehicleID, int serviceID, int jurisdictionID) {
            Write(() => InvalidItems(vehicleID).ForEach(r => r.Remove()));
        }
        public cInvoiceHistDR[] GetClientPaymentHistoryLast3Days(DataWebSession session, long clientID, int jurisdictionID) {
            return Read(() => Store.AsList<cInvoiceHistDR>(S.Rows("Invoices", "ClientID", clientID).Where(i => (DateTime?)i["InvoiceDate"] > DateTime.Now.AddDays(-3))
                .Select(i => new JObject { ["TransDT"] = i["InvoiceDate"], ["Trans"] = "Invoice", ["InvoiceNumber"] = i["InvoiceNumber"], ["InvoiceID"] = i["InvoiceID"], ["InvoiceAmt"] = i["InvoiceAmt"], ["PmtAmt"] = i["TotalPayment"] })).ToArray());
        }

        #endregion

        #region Invoices

        /// <summary>Stores the invoice with the next ID and number; the ID as text.</summary>
        public string SaveInvoice(DataWebSession session, string invoiceJSON, int jurisdictionID, int webUserID) {
            JObject oInvoice = JObject.Parse(invoiceJSON);
            return Write(() => {
                long lClientID = (long?)oInvoice["ClientID"] ?? 0;
                oInvoice["InvoiceID"] = S.NextID("Invoices", "InvoiceID");
                oInvoice["InvoiceNumber"] = NextInvoiceNumber((int?)oInvoice["LocationID"] ?? 0);
                oInvoice["InvoiceDate"] = oInvoice["InvoiceDate"] ?? DateTime.Now;
                S.Add("Invoices", oInvoice);
                InvoiceDates(oInvoice);
                foreach (JObject r in UnInvoiced(lClientID)) r["Invoiced"] = true;
                return (string)oInvoice["InvoiceID"];
            });
        }
        /// <summary>A stored invoice moves its vehicle's paid-to (an MMU invoice's: its MMUPaidToDT) and next service dates and its odometer to the invoice's.</summary>
        private void InvoiceDates(JObject oInvoice) {
            if (!(Vehicle((long?)oInvoice["VehicleID"] ?? 0) is JObject v)) return;
            if (oInvoice["PaidToDT"]?.Type == JTokenType.Date) v["PaidToDT"] = D(oInvoice["MMUPaidToDT"]) > DateTime.MinValue ? oInvoice["MMUPaidToDT"] : oInvoice["PaidToDT"];
            if ((int?)oInvoice["Odometer"] > 0) v["Odometer"] = oInvoice["Odometer"];
            if (oInvoice["NextServiceDate"]?.Type == JTokenType.Date && (DateTime)oInvoice["NextServiceDate"] > DateTime.MinValue) v["NextServiceDate"] = oInvoice["NextServiceDate"];
        }
        private long NextInvoiceNumber(int iLocationID) { return S.NextID("Invoices", "InvoiceNumber", iLocationID * 100000L + 1); }
        public string IID_GetNextInvoiceNumber(DataWebSession session, int locationID, int jurisdictionID) { return Read(() => J(NextInvoiceNumber(locationID).ToString())); }
        public string IID_GetInvoiceIncompleteList(DataWebSession session, long vehicleID, int jurisdictionID, bool noComm) {
            return Read(() => J(Store.AsList<cInvoice_ListIncompleteDR>(S.Rows("Invoices", "VehicleID", vehicleID).Where(i => !B(i["Completed"])))));
        }
        /// <summary>The stored invoice's service fields, with its paid-to date and its items (LoadInvoiceDetails).</summary>
        public string IID_GetInvoiceServiceInfo(DataWebSession session, int invoiceID, int jurisdictionID) {
            return Read(() => S.Find("Invoices", "InvoiceID", invoiceID) is JObject i ? J(Store.As<cInvoiceServiceInfoDR>(new JObject(i) { ["PaidToDate"] = i["PaidToDT"], ["FeeTotal"] = i["InvoiceAmt"], ["FeeList"] = LoadInvoiceDetails(session, jurisdictionID, invoiceID) })) : "");
        }
        public string IID_LoadInvoice(DataWebSession session, int invoiceID, int appointmentID, int clientLocationID, long vehicleID, int serviceID, long clientID, int jurisdictionID) {
            // With none stored, a new invoice preset for the appointment (its lines are the client's to add), as the server's cInvoice.LoadInvoice(0, ...).
            return Read(() => (invoiceID > 0 ? S.Find("Invoices", "InvoiceID", invoiceID) : S.Rows("Invoices", "AppointmentID", appointmentID).LastOrDefault(i => (long?)i["VehicleID"] == vehicleID))?.ToString(Formatting.None)
                ?? (invoiceID > 0 ? "" : J(new JObject { ["AppointmentID"] = appointmentID, ["LocationID"] = clientLocationID, ["VehicleID"] = vehicleID, ["ServiceID"] = serviceID, ["ClientID"] = clientID,
                    ["InvoiceDate"] = DateTime.Now, ["PaidToDT"] = Vehicle(vehicleID)?["PaidToDT"], ["Indigent"] = Client(clientID)?["Indigent"], ["ProgramTypeID"] = Client(clientID)?["ProgramTypeID"],
                    ["TaxRates"] = new JArray(S.Rows("InvoiceTax", "LocationID", clientLocationID)) })));
        }
        /// <summary>The invoice's items, as text: their descriptions.</summary>
        public string LoadInvoiceDetails(DataWebSession session, int jurisdictionID, int invoiceID) {
            return Read(() => string.Join(", ", (S.Find("Invoices", "InvoiceID", invoiceID)?["DetailItems"] ?? new JArray()).Select(d => (string)d["Description"])));
        }
        public void IID_UpdateInvoiceSnapshotSerial(DataWebSession session, string serialRemark, int clientSnapshotID, int clientLocationID, int jurisdictionID, int invoiceID) {
            Write(() => { if (S.Find("Invoices", "InvoiceID", invoiceID) is JObject i) i["SerialNumber"] = serialRemark; });
        }
        public int SaveContractorInvoice(DataWebSession session, long clientID, long vehicleID, int locationID, DateTime serviceDT, int serviceID, int webUserID, int jurisdictionID) {
            return Write(() => {
                int iID = (int)S.NextID("ContractorInvoices", "ContractorInvoiceID");
                S.Add("ContractorInvoices", new JObject { ["ContractorInvoiceID"] = iID, ["ClientID"] = clientID, ["VehicleID"] = vehicleID, ["LocationID"] = locationID, ["ServiceDT"] = serviceDT, ["ServiceID"] = serviceID, ["WebUserID"] = webUserID });
                return iID;
            });
        }

        #endregion
    }
}
