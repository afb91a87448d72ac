using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;

namespace PlusBusi
{
    /// <summary>What an offline manifest item holds (cManifestItemDR.TransactionType).</summary>
    public enum ManifestItemType
    {
        Client = 1,
        Vehicle = 2,
        Appointment = 3,
        Invoice = 4,
        Case_Invoice = 5,
        Eventlog = 6,
        Unit = 7,
        UnitFirmware = 8,
        Calibration = 9,
        DeviceFailure = 10,
        InstallChange = 11,
        ClientInstall = 12,
        ClientOption = 13,
        Client_Option = 14,
        ClientDemographics = 15,
        ClientEnrollOfflineObj = 16,
        ClientObj = 17,
        VehicleObj = 18,
        ClientOptionObj = 19,
        ClientOffline = 20,
        BusiClient = 21,
        tblClient = 22,
        ClientZ = 23,
        GPSCamera = 24,
        Solution = 25,
        SystemMessage = 26,
        cAppointment = Appointment,
        eDeviceFailure = DeviceFailure,
        eInstallChange = InstallChange,
        eServiceCalibration = Calibration,
        itmUnit = Unit,
    }

    /// <summary>The manifest kinds (cManifestItemDR.TransactionType) of clients, vehicles and appointments, by their older names.</summary>
    public enum ManifestItemEnum
    {
        KA_MANIFEST_Client = ManifestItemType.Client,
        KA_MANIFEST_Vehicle = ManifestItemType.Vehicle,
        KA_MANIFEST_Appointment = ManifestItemType.Appointment,
    }

    /// <summary>
    /// The offline manifest: work done without the back end, kept as one JSON file per item in
    /// the offline folder's manifest folder and listed in its index, until it is sent.
    /// </summary>
    public class cManifestDir : cPlusBusiBase
    {
        private const string k_sManifest = "manifest";
        private const string k_sArchive = "archive2";
        private const string k_sIndex = "index.json";
        private readonly string m_sOfflineDir;

        public cManifestDir(cJurisdictionInfo oJurInfo, string sOfflineDir) : base(oJurInfo, null)
        {
            m_sOfflineDir = sOfflineDir;
        }

        /// <summary>The folder sSubDir of the offline folder (made when missing).</summary>
        public string GetManifestItemPath(string sSubDir)
        {
            string sPath = Path.Combine(m_sOfflineDir, sSubDir);
            Directory.CreateDirectory(sPath);
            return sPath;
        }

        private string ManifestPath(bool bArchive)
        {
            return GetManifestItemPath(bArchive ? k_sArchive : k_sManifest);
        }

        /// <summary>The items waiting to be sent (bArchive: those already sent), oldest first.</summary>
        public List<cManifestItemDR> LoadManifestIndex(bool bArchive = false)
        {
            string sIndex = Path.Combine(ManifestPath(bArchive), k_sIndex);
            return File.Exists(sIndex) ? cObject.FromSerialList<cManifestItemDR>(File.ReadAllText(sIndex)).OrderBy(x => x.TransactionDT).ToList() : new List<cManifestItemDR>();
        }

        public T LoadTransactionObject<T>(cManifestItemDR oItem, bool bArchive = false)
        {
            return cObject.FromSerial<T>(File.ReadAllText(Path.Combine(ManifestPath(bArchive), oItem.TransactionFile)));
        }

        /// <summary>Writes the item's object to its file (replacing it).</summary>
        public void SaveManifestFile(object oItem, string sFile, bool bArchive = false)
        {
            File.WriteAllText(Path.Combine(ManifestPath(bArchive), sFile), cObject.ToJSON(oItem));
        }

        /// <summary>Adds an item of the type to the manifest: its file and its index line.</summary>
        public cManifestItemDR AddManifestItem(ManifestItemType eType, object oItem, bool bArchive = false)
        {
            cManifestItemDR oDR = new cManifestItemDR
            {
                TransactionType = (int)eType,
                TransactionDT = DateTime.Now,
                TransactionFile = eType + "_" + Guid.NewGuid().ToString("N") + ".json",
            };
            SaveManifestFile(oItem, oDR.TransactionFile, bArchive);
            SaveManifestIndex(LoadManifestIndex(bArchive).Concat(new[] { oDR }).ToList(), bArchive);
            return oDR;
        }

        /// <summary>Replaces the index (e.g. without the items sent).</summary>
        public void SaveManifestIndex(List<cManifestItemDR> oItems, bool bArchive = false)
        {
            File.WriteAllText(Path.Combine(ManifestPath(bArchive), k_sIndex), cObject.ToJSON(oItems));
        }
    }
}
