using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Newtonsoft.Json;
using PlusBusi;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;

namespace PlusClientData {
    /// <summary>
    /// The client's offline manifest: work saved while the back end is away (or for sending later),
    /// completed into batches in the offline pending folder and sent to the back end, which answers
    /// the IDs it gave to what was made offline.
    /// </summary>
    public class cManifestWork : cManifestDir {
        private const string k_Pending = "pending\\";
        private readonly cClientData m_oClientData;

        /// <summary>One manifest item as sent: its type, time, web user and object.</summary>
        public class cManifestSendItem {
            public int TransactionType { get; set; }
            public DateTime TransactionDT { get; set; }
            public int WebUserID { get; set; }
            public string Data { get; set; }
        }

        public cManifestWork(cClientData oClientData) : base(oClientData.GetJurInfo(), oClientData.GetOfflineDir()) {
            m_oClientData = oClientData;
        }

        /// <summary>Adds the object to the manifest; the web user who made it goes with it when sent. The item's file name.</summary>
        public string SaveManifestObject(ManifestItemType eType, object oItem, int iWebUserID = 0) {
            if (iWebUserID == 0 && m_oClientData.LoginDR != null) iWebUserID = m_oClientData.LoginDR.WebUserID;
            cManifestItemDR oDR = AddManifestItem(eType, oItem);
            File.WriteAllText(UserFile(oDR), iWebUserID.ToString());
            return oDR.TransactionFile;
        }

        /// <summary>The item's object, of the class its type holds.</summary>
        public object LoadTransactionObject(cManifestItemDR oItem) {
            string sJSON = File.ReadAllText(Path.Combine(GetManifestItemPath("manifest"), oItem.TransactionFile));
            return JsonConvert.DeserializeObject(sJSON, ItemClass((ManifestItemType)oItem.TransactionType));
        }

        private static Type ItemClass(ManifestItemType eType) {
            switch (eType) {
                case ManifestItemType.Client: return typeof(cClient);
                case ManifestItemType.Vehicle: return typeof(cVehicle);
                case ManifestItemType.Appointment: return typeof(cAppointment);
                case ManifestItemType.Invoice: return typeof(cInvoice);
                case ManifestItemType.Calibration: return typeof(cCalibrationDR);
                case ManifestItemType.DeviceFailure: return typeof(cDeviceFailureDR);
                case ManifestItemType.InstallChange: return typeof(cInstallChangeDR);
                case ManifestItemType.ClientOption: return typeof(BRIDEVEL_DeviceCommon.cClientOptionDR);
                case ManifestItemType.Eventlog: return typeof(cEventLogDR);
                case ManifestItemType.Unit: return typeof(cUnit);
                case ManifestItemType.Solution: return typeof(cSolution);
                default: return typeof(object);
            }
        }

        /// <summary>The newest object of the type in the manifest that fits.</summary>
        internal T LoadLatest<T>(ManifestItemType eType, Func<T, bool> fMatch) where T : class {
            return LoadAll(eType, fMatch).LastOrDefault();
        }

        internal List<T> LoadAll<T>(ManifestItemType eType, Func<T, bool> fMatch) where T : class {
            return LoadManifestIndex().Where(x => x.TransactionType == (int)eType).Select(x => LoadTransactionObject(x) as T).Where(x => x != null && fMatch(x)).ToList();
        }

        private string UserFile(cManifestItemDR oDR) {
            return Path.Combine(GetManifestItemPath("manifest"), oDR.TransactionFile + ".user");
        }

        /// <summary>
        /// While online: makes the manifest a pending batch (the manifest starts empty again) and sends
        /// every pending batch. The IDs the back end gave to what was made offline (offline ID, new ID);
        /// null while offline.
        /// </summary>
        public List<cTuple<int, int>> CompleteManifestAndSync() {
            if (!m_oClientData.IsOnline()) return null;
            List<cManifestItemDR> colItems = LoadManifestIndex();
            if (colItems.Count > 0) {
                string sDir = GetManifestItemPath("manifest");
                var colSend = colItems.Select(x => new cManifestSendItem {
                    TransactionType = x.TransactionType, TransactionDT = x.TransactionDT,
                    WebUserID = File.Exists(UserFile(x)) ? int.Parse(File.ReadAllText(UserFile(x))) : 0,
                    Data = File.ReadAllText(Path.Combine(sDir, x.TransactionFile)) }).ToList();
                File.WriteAllText(Path.Combine(m_oClientData.GetOfflinePath(k_Pending), DateTime.Now.ToString("yyyyMMddHHmmssfff") + ".json"), JsonConvert.SerializeObject(colSend));
                foreach (cManifestItemDR oItem in colItems) {
                    FileUtil.FileDelete(UserFile(oItem));
                    FileUtil.FileReplace(Path.Combine(sDir, oItem.TransactionFile), Path.Combine(GetManifestItemPath("archive2"), oItem.TransactionFile), true);
                }
                SaveManifestIndex(new List<cManifestItemDR>());
            }
            return UploadPendingManifests();
        }

        /// <summary>Sends the pending batches, oldest first, while online; a sent batch is kept in archive2. The IDs given.</summary>
        public List<cTuple<int, int>> UploadPendingManifests() {
            var colMapping = new List<cTuple<int, int>>();
            if (!m_oClientData.IsOnline()) return colMapping;
            foreach (string sFile in Directory.GetFiles(m_oClientData.GetOfflinePath(k_Pending), "*.json").OrderBy(x => x)) {
                try {
                    string sAnswer = m_oClientData.LSWebService.IID_SyncManifest(m_oClientData.DataWebSession, File.ReadAllText(sFile), (int)m_oClientData.GetJurisdictionID());
                    colMapping.AddRange(JsonConvert.DeserializeObject<List<cTuple<int, int>>>(sAnswer));
                    FileUtil.FileReplace(sFile, Path.Combine(GetManifestItemPath("archive2"), "sent_" + Path.GetFileName(sFile)), true);
                } catch (Exception ex) {
                    m_oClientData.LogException(ex, true);
                    m_oClientData.SetOnlineStateOff();
                    break;
                }
            }
            return colMapping;
        }

        /// <summary>
        /// Queues for upload the event logs left in the event log folder (an hour old or more); not while
        /// a service form is open, which may still be writing one.
        /// </summary>
        public void UploadOrphanFiles(cFileTransferQueue oQueue, bool bServiceOpen) {
            string sDir = m_oClientData.SettingsGeneral.LogDirectory;
            if (bServiceOpen || !Directory.Exists(sDir)) return;
            foreach (string sFile in Directory.GetFiles(sDir).Where(x => File.GetLastWriteTime(x) < DateTime.Now.AddHours(-1)))
                oQueue.UploadFile(sFile, FileArea.EventLogError, cClientData.GetLocationIDStr(m_oClientData.GetLocationIDCur()), true, Path.Combine(sDir, "archive"));
        }
    }
}
