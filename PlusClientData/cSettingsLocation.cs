/*
 * Keeps one location's workstation settings as XML: Load reads them from a folder, or starts new
 * ones for the given location, and records the file path that SaveSettingsLoc writes back to.
 * SaveNextClientID hands out negative client IDs and saves the counter each time.
 */
using System;
using System.IO;
using System.Xml.Serialization;

namespace PlusClientData {
    /// <summary>The workstation's settings for one location (terminal, PC and sync times), kept as XML in the location's offline folder.</summary>
    public class cSettingsLocation {
        public const string k_FileName = "SettingsLocation.xml";

        [XmlIgnore] public string FilePath { get; set; }

        public int LocationID { get; set; }
        public int TerminalId { get; set; }
        public int PCID { get; set; }
        public DateTime LastSyncDT { get; set; }
        public DateTime LastStaticUpdateDT { get; set; }
        public DateTime LastLLFUploadDT { get; set; }
        /// <summary>
        /// Offline client IDs count down from -1: the first SaveNextClientID returns -1 and leaves
        /// -2.
        /// </summary>
        public long NextClientID { get; set; } = -1;

        /// <summary>The next offline client ID (counting down from -1), saved at once.</summary>
        public long SaveNextClientID() {
            long lID = NextClientID;
            NextClientID = lID - 1;
            SaveSettingsLoc();
            return lID;
        }

        public void SaveSettingsLoc() {
            // FilePath must be set first, as Load does.
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
            using (var oWriter = new StreamWriter(FilePath, false))
                new XmlSerializer(typeof(cSettingsLocation)).Serialize(oWriter, this);
        }

        public static cSettingsLocation Load(string sDir, int iLocationID) {
            string sPath = Path.Combine(sDir, k_FileName);
            cSettingsLocation oSettings = new cSettingsLocation { LocationID = iLocationID };
            // A saved file replaces the new object, so the file's LocationID wins over
            // iLocationID.
            if (File.Exists(sPath))
                using (var oReader = new StreamReader(sPath))
                    oSettings = (cSettingsLocation)new XmlSerializer(typeof(cSettingsLocation)).Deserialize(oReader);
            // FilePath is not kept in the XML, so it is set after reading.
            oSettings.FilePath = sPath;
            return oSettings;
        }
    }
}
