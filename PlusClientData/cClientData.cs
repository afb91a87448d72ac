/*
 * Implements the client's data layer as one stateful object. The constructor resolves the data
 * folder, loads the general settings and points the unified repository and the unified service at
 * their roots; paths, logs, web clients, login and offline lookups then all build on that folder
 * and those settings. The web service clients are created lazily and rebuilt once faulted.
 * OnlineCheck sets the online flag, which SetLogin and VerifyTerminalInfo read without checking
 * again. The login's location list decides the jurisdiction, with downloaded static data as the
 * fallback. Offline lookups prefer the newest manifest item over the location snapshot and copy
 * values between types through JSON.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.ServiceModel;
using System.Threading;
using Newtonsoft.Json;
using PlusBusi;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;
using PlusResource;

namespace PlusClientData {
    /// <summary>
    /// The client's data layer. Folders come from the app setting ClientDataDirectory (default: the
    /// user's local application data), the web services from WebServicesURL and Plus2WebServicesURL.
    /// </summary>
    public partial class cClientData : IClientData {
        public delegate void DataWebOnlineStateEventHandler(bool bOnline);
        public delegate void ClientDataMessageEventHandler(int iLevel, string sMessage, string sDetails);

        /// <summary>Raised when the online state changes.</summary>
        public event DataWebOnlineStateEventHandler DataWebOnlineState;
        /// <summary>A message for the user: level 2 a message box, 3 an error dialog.</summary>
        public event ClientDataMessageEventHandler ClientDataMessage;

        /// <summary>
        /// Key names read from the app config. k_Cfg_Plus2WebServicesURL is public and
        /// WS.GetMonitorAppointments reads it too, so renaming it affects both.
        /// </summary>
        public const string k_Cfg_ClientDataDirectory = "ClientDataDirectory";
        public const string k_Cfg_WebServicesURL = "WebServicesURL";
        public const string k_Cfg_Plus2WebServicesURL = "Plus2WebServicesURL";
        public const string k_Cfg_OnlineCheckSeconds = "OnlineCheckSeconds";
        /// <summary>
        /// Per-user cache file name. Login prefixes it with the lower-cased user name, so "Bob"
        /// gives bob_login.dat in the data folder.
        /// </summary>
        private const string k_LoginCache = "login.dat";
        /// <summary>
        /// isLoginValid turns false 12 hours after SetLogin. The login object itself stays in
        /// place.
        /// </summary>
        private const int k_LoginHours = 12;

        private readonly string m_sVersion;
        private readonly string m_sDir;
        private static readonly Mutex m_oLLFMutex = new Mutex();   // one LLF file a day for the whole process, whichever client data writes it
        /// <summary>
        /// Guards appends to ErrorLog.dat. It is an instance field, not static like the LLF mutex,
        /// so it only orders the writes of this object.
        /// </summary>
        private readonly object m_oLogLock = new object();
        /// <summary>
        /// Starts false, so the first successful OnlineCheck counts as a change and raises
        /// DataWebOnlineState.
        /// </summary>
        private bool m_bOnline;
        /// <summary>
        /// Created by OnlineCheckInit. Its callback runs on a thread-pool thread, which is why
        /// SetOnlineState passes its event through RaiseOnCreatingThread.
        /// </summary>
        private Timer m_oOnlineTimer;
        private cResource m_oLangResource;
        /// <summary>
        /// Built lazily by LSWebService. OnlineCheck aborts it and sets it to null when a check
        /// fails, so the next access builds a new channel.
        /// </summary>
        private GalvoNia.LSWebServiceClient m_oWebService;
        private cDataWebService m_oPlus2WebService;
        private GalvoNia.DataWebSession m_oSession;
        private cSecurityLocalLoginDR m_oLoginDR;
        /// <summary>
        /// Time of the last SetLogin, which isLoginValid compares against k_LoginHours.
        /// </summary>
        private DateTime m_dtLogin;
        private cDataStatic m_oDataStatic;
        private cManifestWork m_oManifestWork;
        /// <summary>
        /// Captured at construction: the UI context when the object is made on a UI thread,
        /// otherwise usually null, in which case events run directly on the raising thread.
        /// </summary>
        private readonly SynchronizationContext m_oSyncContext = SynchronizationContext.Current;

        /// <summary>
        /// The order of steps matters. m_sDir must be set before anything builds a path, the
        /// settings must be loaded before WebsiteURL is filled in, and ResetLangResource comes last
        /// because it reads SettingsGeneral.LanguageID.
        /// </summary>
        public cClientData(string sVersion) {
            m_sVersion = sVersion;
            m_oAppConfig = new cConfigInfo(typeof(cClientData).Assembly, cConfigInfo.k_Config_ConfigMode, null);
            string sDir = m_oAppConfig.GetConfigAppSetting(k_Cfg_ClientDataDirectory);
            // The fallback folder is local application data, then the publish name, then the
            // config-mode folder, so each config mode keeps its own data.
            if (string.IsNullOrWhiteSpace(sDir))
                sDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), m_oAppConfig.GetPublishName(), m_oAppConfig.GetConfigModeFolder());
            m_sDir = sDir;
            // Made up front so that cSettingsGeneral.Load and every later file write under m_sDir
            // find the folder.
            Directory.CreateDirectory(m_sDir);
            SettingsGeneral = cSettingsGeneral.Load(m_sDir);
            // Only an empty WebsiteURL is filled in, so a value in the saved settings wins over
            // the app config. Nothing is saved here.
            if (string.IsNullOrWhiteSpace(SettingsGeneral.WebsiteURL))
                SettingsGeneral.WebsiteURL = m_oAppConfig.GetConfigAppSetting("WebsiteURL") ?? "";
            UnifiedLocalRepository.UnifiedLocalRepositoryManager.UnifiedLocalRepositoryRootFolder = GetOfflinePath("unified\\");
            string sWebServices = m_oAppConfig.GetConfigAppSetting(k_Cfg_WebServicesURL);
            // An empty setting leaves the unified service address untouched. A malformed URL
            // throws UriFormatException out of the constructor.
            if (!string.IsNullOrEmpty(sWebServices))
                cDataLocation.SetUnifiedServiceAddress(new Uri(sWebServices));
            ResetLangResource();
        }

        #region Settings, texts and paths

        public cConfigInfo m_oAppConfig { get; }
        public cSettingsGeneral SettingsGeneral { get; }
        public cResource LangResource { get { return m_oLangResource; } }
        /// <summary>
        /// True in the dev config mode, or when the config mode is named Debug in any letter case.
        /// </summary>
        public bool IsDebugMode { get { return m_oAppConfig.isConfigModeDev() || m_oAppConfig.ConfigMode.Equals(ConfigMode.Debug.ToString(), StringComparison.OrdinalIgnoreCase); } }

        public void ResetLangResource() {
            // LangResource returns this cached object, so call this again after changing
            // SettingsGeneral.LanguageID. The region is always "USA".
            m_oLangResource = new cResource((LanguageID)SettingsGeneral.LanguageID, "USA");
        }

        public bool IsConfigDeviceDebugMode() {
            // Only the text "true", in any case, turns it on. A missing or other value gives
            // false.
            return string.Equals(m_oAppConfig.GetConfigAppSetting("DeviceDebugMode"), "true", StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>The program this data layer serves: the service-centre client.</summary>
        public ProgramSource GetExecutingProgram() {
            return ProgramSource.PlusClient;
        }

        public string getWirelessPort() {
            return m_oAppConfig.GetConfigAppSetting("WirelessPort") ?? "";
        }

        /// <summary>The client data folder, ending with a separator.</summary>
        public string GetDir() {
            // TrimEnd strips every trailing separator and one is added back, so a folder ending in
            // two separators comes back with exactly one.
            return m_sDir.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
        }

        /// <summary>sSubPath under the client data folder; a path ending in a separator is a folder, made when missing.</summary>
        public string GetPath(string sSubPath) {
            return SubPath(m_sDir, sSubPath);
        }

        public string GetOfflineDir() {
            // The trailing backslash means every call creates the offline folder when it is
            // missing.
            return GetPath("offline\\");
        }

        public string GetOfflinePath(string sSubPath) {
            return SubPath(GetOfflineDir(), sSubPath);
        }

        /// <summary>The file sName of the location's offline data.</summary>
        public string GetLocationPath(LocationID iLocationID, string sName) {
            // For location 42 and the name snap.json this gives <data>\offline\42\snap.json,
            // creating the 42 folder. sName is not passed through SubPath, so it never creates a
            // folder.
            return Path.Combine(GetOfflinePath(GetLocationIDStr(iLocationID) + "\\"), sName);
        }

        public string GetSSRSDir() {
            // Only a null setting falls back to the SSRS folder under the program's base
            // directory, which is not created. An empty setting is returned as it is.
            return m_oAppConfig.GetConfigAppSetting("SSRSDirectory") ?? Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SSRS");
        }

        public string GetLogPhotosDir() {
            return GetPath("LogPhotos\\");
        }

        public string DebugLogFolder() {
            return GetPath("DebugLogs\\");
        }

        public static string GetLocationIDStr(LocationID iLocationID) {
            // The numeric ID as text names the location's folder under offline. LoadClientVehicles
            // reads these folder names back with int.TryParse.
            return ((int)iLocationID).ToString();
        }

        private static string SubPath(string sRoot, string sSubPath) {
            // Backslashes become the platform separator, so callers can always write "a\\b\\". A
            // null sSubPath counts as empty and gives sRoot itself. By Path.Combine's rules, a
            // rooted sSubPath replaces sRoot.
            string sPath = Path.Combine(sRoot, (sSubPath ?? "").Replace('\\', Path.DirectorySeparatorChar));
            // Only a path ending in a separator is treated as a folder and created. File paths are
            // returned without touching the disk, so their folder must already exist.
            if (sPath.EndsWith(Path.DirectorySeparatorChar.ToString()))
                Directory.CreateDirectory(sPath);
            return sPath;
        }

        /// <summary>Lets the program's embedded browser use the newest engine (the IE emulation key of this program).</summary>
        public void UpdateWebBrowserCompatibility() {
            // Written per user under HKCU and keyed by the executable's file name. When there is
            // no entry assembly, this assembly's file name is used instead.
            using (var oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION"))
                oKey.SetValue(Path.GetFileName((System.Reflection.Assembly.GetEntryAssembly() ?? typeof(cClientData).Assembly).Location), 11001, Microsoft.Win32.RegistryValueKind.DWord);
        }

        #endregion

        #region Logs

        public Thread LLFMutexOwningThread { get; set; }

        public Mutex LLFMutex() {
            return m_oLLFMutex;
        }

        /// <summary>Appends a line to today's LLF log, TalvaTix_dd_MM_yyyy.llf (the date as Send LLF reads it), under the LLF mutex.</summary>
        public void WriteLLF(string sText) {
            // Waits up to five seconds. On timeout the line is dropped without any error. A Mutex
            // can be taken again by its owning thread, so a caller already holding it still gets
            // through, and each release balances one wait.
            if (!m_oLLFMutex.WaitOne(5000)) return;
            try {
                Directory.CreateDirectory(SettingsGeneral.LLFDirectory);
                // The file name carries the day, month and year, so each calendar day has its own
                // file. Each line starts with a year-first timestamp with milliseconds, followed
                // by the version.
                File.AppendAllText(Path.Combine(SettingsGeneral.LLFDirectory, "TalvaTix_" + DateTime.Now.ToString("dd_MM_yyyy") + ".llf"),
                    DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") + " v" + m_sVersion + " " + sText + Environment.NewLine);
            } finally {
                // Releasing in finally frees the mutex even when the write throws. The exception
                // still reaches the caller.
                m_oLLFMutex.ReleaseMutex();
            }
        }

        /// <summary>Writes the exception to ErrorLog.dat; unless bSilent it is also shown (ClientDataMessage level 3).</summary>
        public void LogException(Exception ex, bool bSilent = false) {
            // A null exception is ignored without writing anything.
            if (ex == null) return;
            // The header line holds the type and the message. The details hold the full ToString
            // text, including the stack trace.
            WriteErrorLog(ex.GetType().Name + ": " + ex.Message, ex.ToString());
            if (!bSilent)
                RaiseOnCreatingThread(() => ClientDataMessage?.Invoke(3, ex.Message, ex.ToString()));
        }

        public void LogError(ErrorLogDO oError) {
            // The error object is stored as JSON in ErrorLog.dat and is not shown to the user.
            WriteErrorLog("ErrorLog", JsonConvert.SerializeObject(oError));
        }

        public void LogAuthEvent(string sEvent, string sDetails) {
            // Authentication events go to the LLF log, not to ErrorLog.dat, so they are dropped
            // when the LLF mutex wait times out.
            WriteLLF("AUTH " + sEvent + " " + sDetails);
        }

        private void WriteErrorLog(string sMessage, string sDetails) {
            // GetPath is given a file name without a trailing separator, so no folder is created
            // here. It relies on the constructor having made m_sDir.
            lock (m_oLogLock)
                File.AppendAllText(GetPath("ErrorLog.dat"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + " v" + m_sVersion + " " + sMessage + Environment.NewLine + sDetails + Environment.NewLine);
        }

        #endregion

        #region Web services and online state

        public GalvoNia.ILSWebService LSWebService {
            get {
                // Only a null or Faulted client is rebuilt. OnlineCheck sets the field to null
                // after Abort, so an aborted client is not reused.
                if (m_oWebService == null || m_oWebService.State == CommunicationState.Faulted)
                    m_oWebService = new GalvoNia.LSWebServiceClient(NewBinding(), new EndpointAddress(m_oAppConfig.GetConfigAppSetting(k_Cfg_WebServicesURL)));
                return m_oWebService;
            }
        }

        public cDataWebService Plus2WebService {
            get {
                // Same lazy pattern as LSWebService. Nothing in this class aborts or clears this
                // client after a failed call.
                if (m_oPlus2WebService == null || m_oPlus2WebService.State == CommunicationState.Faulted)
                    m_oPlus2WebService = new cDataWebService(NewBinding(), new EndpointAddress(m_oAppConfig.GetConfigAppSetting(k_Cfg_Plus2WebServicesURL)));
                return m_oPlus2WebService;
            }
        }

        private static BasicHttpBinding NewBinding() {
            // Accepts replies of any size up to int.MaxValue. The two-minute send timeout applies
            // to every client built here, including the GARNOREN one.
            return new BasicHttpBinding { MaxReceivedMessageSize = int.MaxValue, SendTimeout = TimeSpan.FromMinutes(2) };
        }

        public GalvoNia.DataWebSession DataWebSession { get { return m_oSession; } }
        /// <summary>
        /// Both properties return the same session ID. Both are null while no login is set.
        /// </summary>
        public string DataWebSession_legacy { get { return m_oSession?.SessionID; } }
        public string UserSessionID { get { return m_oSession?.SessionID; } }

        /// <summary>Checks the online state again every OnlineCheckSeconds (default 60).</summary>
        public void OnlineCheckInit() {
            int iSeconds;
            // A missing, non-numeric, zero or negative setting gives 60 seconds. The setting "30"
            // gives a check every 30 seconds.
            if (!int.TryParse(m_oAppConfig.GetConfigAppSetting(k_Cfg_OnlineCheckSeconds), out iSeconds) || iSeconds <= 0) iSeconds = 60;
            // The first check runs on the calling thread, so IsOnline is current when this method
            // returns.
            OnlineCheck();
            // The old timer is disposed so that repeated calls do not stack up several timers.
            m_oOnlineTimer?.Dispose();
            // The first tick comes one full period after the synchronous check above, and then it
            // repeats at the same period.
            m_oOnlineTimer = new Timer(o => OnlineCheck(), null, iSeconds * 1000, iSeconds * 1000);
        }

        /// <summary>Asks the back end whether it answers; sets the online state from that.</summary>
        public bool OnlineCheck() {
            bool bOnline;
            try {
                // Any exception counts as offline, including a timeout, which can block the caller
                // for up to the two-minute send timeout.
                LSWebService.OnlineCheck();
                bOnline = true;
            } catch (Exception) {
                // The client is aborted and cleared so the next LSWebService access builds a fresh
                // channel instead of reusing a broken one.
                m_oWebService?.Abort();
                m_oWebService = null;
                bOnline = false;
            }
            SetOnlineState(bOnline);
            return bOnline;
        }

        public bool IsOnline() {
            return m_bOnline;
        }

        public void SetOnlineStateOff() {
            SetOnlineState(false);
        }

        private void SetOnlineState(bool bOnline) {
            // The event fires only on a change. A string of failed checks raises it once.
            bool bChanged = m_bOnline != bOnline;
            m_bOnline = bOnline;
            // bOnline is captured for each call, so a posted handler reports the value of this
            // change even if a later check has already run.
            if (bChanged) RaiseOnCreatingThread(() => DataWebOnlineState?.Invoke(bOnline));
        }

        /// <summary>Events reach the form on the thread that made this object (the timer and the transfers run on others).</summary>
        private void RaiseOnCreatingThread(Action aRaise) {
            // The handler runs directly when there is no captured context or the caller is already
            // on it. Otherwise Post queues it, and the caller does not wait for the handler.
            if (m_oSyncContext == null || SynchronizationContext.Current == m_oSyncContext)
                aRaise();
            else
                m_oSyncContext.Post(o => aRaise(), null);
        }

        #endregion

        #region Login

        public cSecurityLocalLoginDR LoginDR { get { return m_oLoginDR; } }
        /// <summary>
        /// A login set at 08:00 is valid until just before 20:00. It stays false until SetLogin
        /// runs again.
        /// </summary>
        public bool isLoginValid { get { return m_oLoginDR != null && DateTime.Now - m_dtLogin < TimeSpan.FromHours(k_LoginHours); } }

        /// <summary>
        /// Checks the user and password: with the back end while online, else against the last online
        /// login of that user kept on disk. null when refused.
        /// </summary>
        public cSecurityLocalLoginDR Login(string sUserName, string sPassword) {
            // The cache file is per lower-cased user name, so differently cased spellings of one
            // name share a file.
            string sCache = GetPath(sUserName.ToLowerInvariant() + "_" + k_LoginCache);
            // The live check is a network call and may raise DataWebOnlineState before the login
            // result is known.
            if (OnlineCheck()) {
                cSecurityLocalLoginDR oDR = LSWebService.IID_Login(sUserName, sPassword);
                // A refusal from the back end returns null and leaves the cache as it is.
                if (oDR == null) return null;
                // The password is kept encrypted in the returned object and in the cache, so the
                // offline branch can decrypt it and compare.
                oDR.Password = cCrypt.Encrypt(sPassword);
                // The whole login is serialized to JSON, encrypted, and written over the user's
                // previous cache file.
                File.WriteAllText(sCache, cCrypt.Encrypt(JsonConvert.SerializeObject(oDR)));
                return oDR;
            }
            if (!File.Exists(sCache)) return null;
            // When the file exists but cannot be decrypted or parsed, the exception reaches the
            // caller rather than turning into a refusal.
            cSecurityLocalLoginDR oCached = JsonConvert.DeserializeObject<cSecurityLocalLoginDR>(cCrypt.Decrypt(File.ReadAllText(sCache)));
            // The user name is compared ignoring case. The password must match exactly after
            // decryption.
            if (oCached == null || !string.Equals(oCached.UserName, sUserName, StringComparison.OrdinalIgnoreCase) || cCrypt.Decrypt(oCached.Password) != sPassword)
                return null;
            return oCached;
        }

        /// <summary>Makes the login current; null when done, else the reason it cannot be used here.</summary>
        public string SetLogin(cSecurityLocalLoginDR oLoginDR) {
            if (oLoginDR == null || oLoginDR.LocationList == null || oLoginDR.LocationList.Count == 0)
                return "The user has no location.";
            // When the saved location is not in the user's list, the first listed location becomes
            // current and is saved, so GetLocationIDCur below returns it.
            if (!oLoginDR.LocationList.Any(x => x.LocationID == (int)SettingsGeneral.LocationID)) {
                SettingsGeneral.LocationID = (LocationID)oLoginDR.LocationList[0].LocationID;
                SettingsGeneral.SaveSettingsGen();
            }
            m_oLoginDR = oLoginDR;
            m_dtLogin = DateTime.Now;
            // The session captures the location and jurisdiction at this moment. A later change of
            // SettingsGeneral.LocationID does not reach it until SetLogin runs again.
            m_oSession = new GalvoNia.DataWebSession { SessionID = oLoginDR.SessionID, WebUserID = oLoginDR.WebUserID, LocationID = (int)GetLocationIDCur(), JurisdictionID = (int)GetJurisdictionID() };
            // A delegate rather than a client instance, so the session always reaches the current
            // client, even after LSWebService has rebuilt it.
            m_oSession.WebService = () => LSWebService;
            // Reads the stored online flag without a new check. When offline, FWRepo keeps
            // whatever value the login object arrived with.
            if (IsOnline()) {
                try {
                    m_oLoginDR.FWRepo = JsonConvert.DeserializeObject<UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository>(LSWebService.QS_GetFirmwareRepository(oLoginDR.WebUserID, (int)GetJurisdictionID()));
                } catch (Exception ex) {
                    // A failure to fetch the firmware repository is logged silently and does not
                    // refuse the login.
                    LogException(ex, true);
                }
            }
            return null;
        }

        public void SetLoginNull() {
            // Only the login and the session are cleared. m_dtLogin and the cached static and
            // manifest objects stay.
            m_oLoginDR = null;
            m_oSession = null;
        }

        public bool HasToken(SecTokID eToken) {
            // False while nobody is logged in.
            return m_oLoginDR != null && m_oLoginDR.SecTokIDs.Contains((int)eToken);
        }

        /// <summary>Registers this PC with the back end for the current location; keeps the terminal and PC IDs it gives. Offline: the PC ID kept.</summary>
        public cTerminalInfoDR VerifyTerminalInfo() {
            cSettingsLocation oSettings = GetSettingsLocationCur();
            // When offline, only the stored PCID is returned and the other fields keep their
            // defaults. Nothing is saved.
            if (!IsOnline()) return new cTerminalInfoDR { PCID = oSettings.PCID };
            cTerminalInfoDR oInfo = LSWebService.IID_VerifyTerminal(DataWebSession, (int)GetLocationIDCur(), Environment.MachineName, oSettings.PCID);
            // TerminalId and PCID are both set from the PCID that came back, then written to the
            // location's settings file.
            oSettings.TerminalId = oInfo.PCID;
            oSettings.PCID = oInfo.PCID;
            oSettings.SaveSettingsLoc();
            return oInfo;
        }

        #endregion

        #region Location and jurisdiction

        public LocationID GetLocationIDCur() {
            return SettingsGeneral.LocationID;
        }

        public string GetLocationName(LocationID iLocationID) {
            // The login's location list is tried first, then the downloaded static data. The
            // result is "" when neither has the location.
            cLocation_ListWebUserDR oLoc = m_oLoginDR?.LocationList.FirstOrDefault(x => x.LocationID == (int)iLocationID);
            return oLoc != null ? oLoc.Name : GetLocationDR(iLocationID)?.Name ?? "";
        }

        public JurisdictionID GetJurisdictionID() {
            cLocation_ListWebUserDR oLoc = m_oLoginDR?.LocationList.FirstOrDefault(x => x.LocationID == (int)GetLocationIDCur());
            // The login's location list wins. Without a login, the first downloaded Jurisdiction
            // row of the current location is used, and JurisdictionID.NONE when there is none.
            if (oLoc != null) return (JurisdictionID)oLoc.JurisdictionID;
            JurisdictionDO oJur = GetDataStatic().ReadLocation<JurisdictionDO>(GetLocationIDCur(), StaticDataGroup.Jurisdiction).FirstOrDefault();
            return oJur != null ? (JurisdictionID)oJur.JurisdictionID : JurisdictionID.NONE;
        }

        public cJurisdictionInfo GetJurInfo() {
            return new cJurisdictionInfo(GetJurisdictionID(), (LanguageID)SettingsGeneral.LanguageID);
        }

        /// <summary>The current location's jurisdiction as last downloaded.</summary>
        public JurisdictionDO GetJurDO() {
            // Never null: when no downloaded row matches, a new object carrying only the
            // jurisdiction ID is returned.
            return GetDataStatic().ReadLocation<JurisdictionDO>(GetLocationIDCur(), StaticDataGroup.Jurisdiction).FirstOrDefault(x => x.JurisdictionID == (int)GetJurisdictionID())
                ?? new JurisdictionDO { JurisdictionID = (int)GetJurisdictionID() };
        }

        public cLocationDR GetLocationDR(LocationID iLocationID) {
            return GetDataStatic().ReadLocation<cLocationDR>(iLocationID, StaticDataGroup.Location).FirstOrDefault();
        }

        public cSettingsLocation GetSettingsLocation(LocationID iLocationID) {
            // Loads from offline\<id>\ and creates that folder when it is missing.
            return cSettingsLocation.Load(GetOfflinePath(GetLocationIDStr(iLocationID) + "\\"), (int)iLocationID);
        }

        public cSettingsLocation GetSettingsLocationCur() {
            return GetSettingsLocation(GetLocationIDCur());
        }

        public List<cSolutionManufacturerDR> GetSolutionManufacturers() {
            return GetDataStatic().Read<cSolutionManufacturerDR>(StaticDataGroup.SolutionManufacturer);
        }

        public OptionSetting GetOptionSettingById(int iOptionSettingID) {
            // Null when the current location has no option setting with that ID.
            return GetDataStatic().GetOptionSettingsForLocation(GetLocationIDCur()).FirstOrDefault(x => x.OptionSettingID == iOptionSettingID);
        }

        /// <summary>The region rules of the client's conviction state and county (county rules last).</summary>
        public List<RegionRuleDetailDR> GetRegionRules(int iConvictionStateID, int iConvictionCountyID) {
            List<RegionRuleDetailDR> colRules = GetDataStatic().Read<RegionRuleDetailDR>(StaticDataGroup.RegionRule);
            // State rules come first, then county rules. When both IDs are equal, each matching
            // rule appears twice.
            return colRules.Where(x => x.RegionID == iConvictionStateID).Concat(colRules.Where(x => x.RegionID == iConvictionCountyID)).ToList();
        }

        #endregion

        #region Offline data

        public cDataStatic GetDataStatic() {
            // Created once for each cClientData and reused afterwards.
            return m_oDataStatic ?? (m_oDataStatic = new cDataStatic(this));
        }

        public cDataLocation GetDataLocation(LocationID iLocationID) {
            // A new object on every call. Its jurisdiction is the current location's, even when
            // iLocationID names another location.
            return new cDataLocation(this, iLocationID, GetJurisdictionID());
        }

        public cDataLocation GetDataLocation(LocationID iLocationID, JurisdictionID iJurisdictionID) {
            // NONE means the current location's jurisdiction.
            return new cDataLocation(this, iLocationID, iJurisdictionID == JurisdictionID.NONE ? GetJurisdictionID() : iJurisdictionID);
        }

        public cManifestWork GetManifestWork() {
            // Created once for each cClientData and reused afterwards.
            return m_oManifestWork ?? (m_oManifestWork = new cManifestWork(this));
        }

        /// <summary>The client as kept offline: the newest one in the manifest, else built from the location's snapshot.</summary>
        public cClient GetClientLocal(long lClientID, LocationID iLocationID) {
            // The manifest is tried first, so a client changed offline wins over the downloaded
            // snapshot.
            cClient oClient = GetManifestWork().LoadLatest<cClient>(ManifestItemType.Client, x => Convert.ToInt64(x.ClientID) == lClientID);
            if (oClient != null) return oClient;
            // Snapshot rows are JSON objects. A row whose ClientID is missing or null matches no
            // ID.
            Newtonsoft.Json.Linq.JObject oSnap = GetDataLocation(iLocationID).LoadSnapshotRows().FirstOrDefault(x => (long?)x["ClientID"] == lClientID);
            // The matching snapshot row is copied into a fresh cClient made for the current
            // jurisdiction.
            return oSnap == null ? null : CopyInto(oSnap, cPlusBusiBase.Create<cClient>(GetJurInfo()));
        }

        /// <summary>The vehicle's item at the current location: its client's conviction state (0 when the vehicle or client is not kept offline).</summary>
        public cVehicleItemDR GetVehicleLocal(long lVehicleID) {
            cVehicle oVehicle = GetVehicleLocal(lVehicleID, GetLocationIDCur());
            cClient oClient = oVehicle == null ? null : GetClientLocal(Convert.ToInt64(oVehicle.ClientID), GetLocationIDCur());
            // 0 when the vehicle or its client is not found, or when the client has no conviction
            // state.
            return new cVehicleItemDR { ConvictionStateID = (int?)oClient?.ConvictionStateID ?? 0 };
        }

        public cVehicle GetVehicleLocal(long lVehicleID, LocationID iLocationID) {
            cVehicle oVehicle = GetManifestWork().LoadLatest<cVehicle>(ManifestItemType.Vehicle, x => Convert.ToInt64(x.VehicleID) == lVehicleID);
            if (oVehicle != null) return oVehicle;
            Newtonsoft.Json.Linq.JObject oSnap = GetDataLocation(iLocationID).LoadSnapshotRows().FirstOrDefault(x => (long?)x["VehicleID"] == lVehicleID);
            return oSnap == null ? null : CopyInto(oSnap, cPlusBusiBase.Create<cVehicle>(GetJurInfo()));
        }

        /// <summary>The client's options as kept offline (the manifest's newest, else the location's), made as BRIDEVEL_DeviceCommon's class so callers of either name take them.</summary>
        public LSA_DeviceCommon.cClientOptionDR GetClientOptionLocal(long lClientID, LocationID iLocationID) {
            // The manifest's newest item is tried first, then the location's static data. The
            // result is null when neither has the client.
            return GetManifestWork().LoadLatest<BRIDEVEL_DeviceCommon.cClientOptionDR>(ManifestItemType.ClientOption, x => x.ClientID == lClientID)
                ?? GetDataStatic().ReadLocation<BRIDEVEL_DeviceCommon.cClientOptionDR>(iLocationID, StaticDataGroup.ClientOption).FirstOrDefault(x => x.ClientID == lClientID);
        }

        /// <summary>The client's vehicles of the location's snapshot (bAllLocations: of every location kept offline) and of the manifest.</summary>
        public List<cTupleLong> LoadClientVehicles(long lClientID, LocationID iLocationID, bool bAllLocations) {
            // With bAllLocations, every numeric subfolder of offline counts as a location. Folders
            // such as unified fail int.TryParse and are skipped.
            IEnumerable<LocationID> colLocations = bAllLocations
                ? Directory.GetDirectories(GetOfflineDir()).Select(Path.GetFileName).Where(x => int.TryParse(x, out int i)).Select(x => (LocationID)int.Parse(x))
                : new[] { iLocationID };
            // Snapshot vehicles come first and are not deduplicated among themselves. Manifest
            // vehicles are appended only when their ID is not listed yet, so a vehicle found in
            // both keeps its snapshot text.
            var colList = colLocations.SelectMany(x => GetDataLocation(x).GetSnapshotsForClient(lClientID))
                .Select(x => new cTupleLong(x.VehicleID, GetDataStatic().GetVehicleText(x.VehYear, (VehicleMakeID)x.VehicleMakeID, x.Model, null))).ToList();
            foreach (cVehicle oVehicle in GetManifestWork().LoadAll<cVehicle>(ManifestItemType.Vehicle, x => Convert.ToInt64(x.ClientID) == lClientID))
                if (!colList.Any(x => x.ID == Convert.ToInt64(oVehicle.VehicleID)))
                    colList.Add(new cTupleLong(Convert.ToInt64(oVehicle.VehicleID), GetDataStatic().GetVehicleText(Convert.ToInt32(oVehicle.VehYear), (VehicleMakeID)Convert.ToInt32(oVehicle.VehicleMakeID), oVehicle.Model, null)));
            return colList;
        }

        public int GetClientVehicleCount(long lClientID, LocationID iLocationID) {
            return LoadClientVehicles(lClientID, iLocationID, false).Count;
        }

        /// <summary>An ID for a vehicle made offline: the client's ID times 100 plus one more than its vehicles.</summary>
        public long GetNewVehicleID(long lClientID, int iLocationID) {
            // Counts only this location's snapshot and manifest vehicles. A client with two
            // vehicles gets lClientID × k_ClientVehicleMagic + 3.
            return lClientID * VehicleDO.k_ClientVehicleMagic + LoadClientVehicles(lClientID, (LocationID)iLocationID, false).Count + 1;
        }

        /// <summary>The vehicle the client's installed unit is in, from the location's snapshot; 0 when none.</summary>
        public long GetVehicleIDForInstall(long lClientID, cDataLocation oDataLocation) {
            // Takes the first snapshot of the client that has a non-empty serial.
            cOfflineSnapshotDR oSnap = oDataLocation.GetSnapshotsForClient(lClientID).FirstOrDefault(x => !string.IsNullOrEmpty(x.Serial));
            return oSnap == null ? 0 : oSnap.VehicleID;
        }

        /// <summary>The snapshot of the vehicle the unit is in; an empty one (ClientID 0) when no vehicle holds it.</summary>
        public cOfflineSnapshotDR GetVehicleSnapshotBySerial(string sSerialNumber, LocationID iLocationID) {
            // The serial is matched ignoring case. An empty object instead of null lets callers
            // read its fields directly.
            return GetDataLocation(iLocationID).LoadSnapshotsList().FirstOrDefault(x => string.Equals(x.Serial, sSerialNumber, StringComparison.OrdinalIgnoreCase)) ?? new cOfflineSnapshotDR();
        }

        /// <summary>The snapshot of a vehicle made offline: its client and vehicle from the manifest; an empty one (VehicleID 0) when the manifest has no such vehicle.</summary>
        public cOfflineSnapshotDR GetVehicleSnapshotFromManifest(long lVehicleID) {
            cOfflineSnapshotDR oSnap = new cOfflineSnapshotDR();
            cVehicle oVehicle = GetManifestWork().LoadLatest<cVehicle>(ManifestItemType.Vehicle, x => Convert.ToInt64(x.VehicleID) == lVehicleID);
            if (oVehicle == null) return oSnap;
            cClient oClient = GetManifestWork().LoadLatest<cClient>(ManifestItemType.Client, x => Convert.ToInt64(x.ClientID) == Convert.ToInt64(oVehicle.ClientID));
            // The client is copied first and the vehicle second, so a field both share ends up
            // with the vehicle's value.
            if (oClient != null) CopyInto(oClient, oSnap);
            return CopyInto(oVehicle, oSnap);
        }

        public List<cOfflineAppointmentSnapshotDR> GetAppointmentList(LocationID iLocationID, long lVehicleID) {
            // Only this vehicle's appointments, oldest BeginDT first.
            return GetDataLocation(iLocationID).LoadAppointmentSnapshot().Where(x => x.VehicleID == lVehicleID).OrderBy(x => x.BeginDT).ToList();
        }

        /// <summary>The client's appointments of the last year from the back end.</summary>
        public List<cAppointmentDR> GetClientAppointmentListForLastYear(long lClientID, int iTestCenterLocationID) {
            DateTime dtFrom = DateTime.Now.AddYears(-1);
            // Fetches all of the client's appointments and keeps those whose BeginDT falls within
            // a year before now. It needs a login, because m_oLoginDR is read directly.
            return LSWebService.GetClientAppointments(DataWebSession, (int)GetJurisdictionID(), lClientID, m_oLoginDR.WebUserID).Where(x => x.BeginDT >= dtFrom).ToList();
        }

        /// <summary>Gives the appointment another service: in the appointment snapshot and, for sending, in the manifest.</summary>
        public void UpdateAppointmentService(long lVehicleID, LocationID iLocationID, int iAppointmentID, ServiceID iServiceID) {
            cDataLocation oDL = GetDataLocation(iLocationID);
            // The manifest copy is tried first, so an appointment already changed offline is
            // changed again rather than its snapshot.
            cAppointment oAppointment = GetManifestWork().LoadLatest<cAppointment>(ManifestItemType.Appointment, x => x.AppointmentID == iAppointmentID);
            if (oAppointment == null) {
                cOfflineAppointmentSnapshotDR oSnap = oDL.LoadAppointmentSnapshot().FirstOrDefault(x => x.AppointmentID == iAppointmentID && x.VehicleID == lVehicleID);
                // When neither the manifest nor the snapshot has the appointment, nothing changes
                // and no error is given.
                if (oSnap == null) return;
                oAppointment = CopyInto(oSnap, cPlusBusiBase.Create<cAppointment>(GetJurInfo()));
            }
            oAppointment.ServiceID = (int)iServiceID;
            // The changed appointment is written through the location's data object.
            oDL.CreateAppointment(oAppointment);
        }

        /// <summary>Marks the client's appointments of today as kept.</summary>
        public void CheckInToClientAppointment(long lClientID) {
            // Sends an empty ID list with the "client" scope and the current time. It needs the
            // back end and the login's session.
            LSWebService.MarkAppointmentsKeptForDate(DataWebSession, (int)GetJurisdictionID(), "client", lClientID, new List<int>(), DateTime.Now);
        }

        /// <summary>An install needs a vehicle without another unit in it.</summary>
        public void Val_Check_VehicleInstall(long lClientID, ServiceID iServiceID, long lVehicleID, LocationID iLocationID, string sSerialNumber, List<cValidationError> colErrors) {
            // Services other than an install are not checked.
            if (iServiceID != ServiceID.Install) return;
            cOfflineSnapshotDR oSnap = GetDataLocation(iLocationID).GetSnapshotForVehicle(lVehicleID, sSerialNumber);
            // An error only when the vehicle already holds a different serial. The same unit, or a
            // vehicle with no unit, passes.
            if (oSnap != null && !string.IsNullOrEmpty(oSnap.Serial) && !string.Equals(oSnap.Serial, sSerialNumber, StringComparison.OrdinalIgnoreCase))
                colErrors.Add(new cValidationError("VehicleID", "Unit " + oSnap.Serial + " is installed in this vehicle."));
        }

        /// <summary>The driver's licence must not be another client's at the location.</summary>
        public void LocalDLValidate(LocationID iLocationID, cClient oClient, List<cValidationError> colErrors) {
            // A blank licence is not checked.
            if (string.IsNullOrWhiteSpace(oClient.DLNum)) return;
            // A null ClientID counts as 0, so for a new client every snapshot holding the licence
            // is treated as another client's.
            long lClientID = Convert.ToInt64(oClient.ClientID ?? 0);
            if (GetDataLocation(iLocationID).LoadSnapshotsList().Any(x => x.ClientID != lClientID && string.Equals(x.DLNum, oClient.DLNum, StringComparison.OrdinalIgnoreCase)))
                colErrors.Add(new cValidationError("DLNum", "Driver's licence " + oClient.DLNum + " belongs to another client."));
        }

        /// <summary>The licence must be one the location's clients hold (Ontario checks the licence before a log download).</summary>
        public void GetOntarioLicenseStatus(string sDLNum, List<cValidationError> colErrors, bool bStateSpecificFail, EventLogServiceID iServiceType) {
            // Adds an error when the licence is blank or when no snapshot of the current location
            // holds it, matching ignoring case.
            if (string.IsNullOrWhiteSpace(sDLNum) || !GetDataLocation(GetLocationIDCur()).LoadSnapshotsList().Any(x => string.Equals(x.DLNum, sDLNum, StringComparison.OrdinalIgnoreCase)))
                colErrors.Add(new cValidationError("DLNum", "Driver's licence " + sDLNum + " is not on file."));
        }

        /// <summary>Copies the same-named values of oFrom into oTo.</summary>
        internal static T CopyInto<T>(object oFrom, T oTo) {
            // Ignoring loops and marking every error as handled means values that fail to convert
            // are skipped instead of thrown, which can leave a partial copy.
            var oSettings = new JsonSerializerSettings { ReferenceLoopHandling = ReferenceLoopHandling.Ignore, Error = (s, e) => e.ErrorContext.Handled = true };
            // Round-trips through JSON: oFrom is serialized, then oTo is filled in place by
            // property name and returned. Properties that oTo lacks are dropped.
            JsonConvert.PopulateObject(JsonConvert.SerializeObject(oFrom, oSettings), oTo, oSettings);
            return oTo;
        }

        #endregion
    }
}
