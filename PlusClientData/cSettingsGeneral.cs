using System;
using System.ComponentModel;
using System.IO;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;
using PlusDomain;

namespace PlusClientData {
    /// <summary>The workstation's general settings, kept as XML in the client data folder.</summary>
    public class cSettingsGeneral : INotifyPropertyChanged {
        public const string k_FileName = "SettingsGeneral.xml";

        public event PropertyChangedEventHandler PropertyChanged;

        [XmlIgnore] public string FilePath { get; set; }
        [XmlIgnore] public string DefaultDir { get; set; }

        public LocationID LocationID { get; set; }
        public string HandsetComm { get; set; } = "";
        public string DryGasComm { get; set; } = "";
        private string m_sEventLogDirAppData = "";
        /// <summary>The event log folder; EventLogs under the client data folder when none is set.</summary>
        public string EventLogDirAppData {
            get { return string.IsNullOrEmpty(m_sEventLogDirAppData) && DefaultDir != null ? Path.Combine(DefaultDir, "EventLogs") : m_sEventLogDirAppData; }
            set { m_sEventLogDirAppData = value ?? ""; }
        }

        private string m_sFirmwareDirAppData = "";
        /// <summary>The firmware folder; Firmware under the client data folder when none is set.</summary>
        public string FirmwareDirAppData {
            get { return string.IsNullOrEmpty(m_sFirmwareDirAppData) && DefaultDir != null ? Path.Combine(DefaultDir, "Firmware") : m_sFirmwareDirAppData; }
            set { m_sFirmwareDirAppData = value ?? ""; }
        }
        public bool RemoveLog { get; set; }
        public int SnapshotInterval { get; set; } = 60;
        public bool SnapshotUpdateEnabled { get; set; } = true;
        public int StaticInterval { get; set; } = 1440;
        public bool StaticUpdateEnabled { get; set; } = true;
        public string WebsiteURL { get; set; } = "";
        public bool ShowHelp { get; set; }
        public bool ShowWelcome { get; set; } = true;
        public string Language { get; set; } = "1";
        public bool UseLSAXReplacement { get; set; }
        public int MaxSnapshotRecordCount { get; set; } = 5000;
        public bool TimeSyncDisable { get; set; }
        public DateTime LastLogin { get; set; }
        public DateTime LastDownloadDT { get; set; }
        public DateTime ModDT { get; set; }
        public int SolutionID { get; set; }
        public decimal SolutionValue { get; set; }
        public DateTime SolutionOpenDT { get; set; }
        public DateTime SolutionExpiryDT { get; set; }
        public string SolutionManufacturer { get; set; } = "";
        public string StandardUsed { get; set; } = "";
        public int NextAppointmentID { get; set; } = -1;

        private string m_sLLFDirectory = "";
        /// <summary>The folder of the LLF logs; llf under the event log folder when none is set (where Send LLF reads them).</summary>
        public string LLFDirectory {
            get { return string.IsNullOrEmpty(m_sLLFDirectory) && DefaultDir != null ? Path.Combine(LogDirectory, "llf") : m_sLLFDirectory; }
            set { m_sLLFDirectory = value ?? ""; }
        }

        /// <summary>The event log folder (EventLogDirAppData).</summary>
        [XmlIgnore] public string LogDirectory {
            get { return EventLogDirAppData; }
        }

        private int m_iSolutionBlows;
        public int SolutionBlows {
            get { return m_iSolutionBlows; }
            set { m_iSolutionBlows = value; OnPropertyChanged(); }
        }

        [XmlIgnore] public int LanguageID {
            get { return (int)PlusCommon.cLanguage.GetLanguageID(Language); }
            set { Language = value.ToString(); }
        }

        /// <summary>One more blow on the open solution bottle, saved at once.</summary>
        public void SaveSolutionBlows() {
            SolutionBlows += 1;
            SaveSettingsGen();
        }

        /// <summary>The next offline appointment ID (counting down from -1), saved at once.</summary>
        public int SaveNextAppointmentID() {
            int iID = NextAppointmentID;
            NextAppointmentID = iID - 1;
            SaveSettingsGen();
            return iID;
        }

        public void SaveSettingsGen() {
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
            using (var oWriter = new StreamWriter(FilePath, false))
                new XmlSerializer(typeof(cSettingsGeneral)).Serialize(oWriter, this);
        }

        /// <summary>The settings saved in sDir, or new ones there when none were saved.</summary>
        public static cSettingsGeneral Load(string sDir) {
            string sPath = Path.Combine(sDir, k_FileName);
            cSettingsGeneral oSettings = new cSettingsGeneral();
            if (File.Exists(sPath))
                using (var oReader = new StreamReader(sPath))
                    oSettings = (cSettingsGeneral)new XmlSerializer(typeof(cSettingsGeneral)).Deserialize(oReader);
            oSettings.FilePath = sPath;
            oSettings.DefaultDir = sDir;
            return oSettings;
        }

        public static string GetDefaultPrinterName() {
            return new System.Drawing.Printing.PrinterSettings().PrinterName;
        }

        protected void OnPropertyChanged([CallerMemberName] string sName = null) {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(sName));
        }
    }
}
