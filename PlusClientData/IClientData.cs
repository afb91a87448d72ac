/*
 * Declares the data-layer contract that cClientData implements. Helpers such as RemoteAccess take
 * this interface instead of the class and reach the jurisdiction and LSWebService through it. The
 * members cover configuration and paths, logging, online state, login and terminal registration,
 * location and jurisdiction lookups, the offline stores, and offline client, vehicle and
 * appointment queries with validation. DataWebSession and LoginDR stay null until SetLogin accepts
 * a login, so Login and then SetLogin must run before any member that reads the session or the
 * login.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using PlusBusi;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;
using PlusResource;

namespace PlusClientData {
    /// <summary>The client's data layer: settings, paths, logs, login, online state, web services and the offline data.</summary>
    public partial interface IClientData {
        cResource LangResource { get; }
        cConfigInfo m_oAppConfig { get; }
        cSettingsGeneral SettingsGeneral { get; }
        cSecurityLocalLoginDR LoginDR { get; }
        bool isLoginValid { get; }
        GalvoNia.DataWebSession DataWebSession { get; }
        string DataWebSession_legacy { get; }
        string UserSessionID { get; }
        GalvoNia.ILSWebService LSWebService { get; }
        cDataWebService Plus2WebService { get; }
        bool IsDebugMode { get; }
        /// <summary>
        /// In cClientData this is a plain settable property: setting it neither takes nor releases
        /// the mutex returned by LLFMutex.
        /// </summary>
        Thread LLFMutexOwningThread { get; set; }

        /// <summary>
        /// Returns one static Mutex shared by every cClientData in the process. WriteLLF waits up
        /// to five seconds for it and drops its line on timeout, so a caller that holds it for long
        /// can delay log lines or lose them.
        /// </summary>
        Mutex LLFMutex();
        void WriteLLF(string sText);
        void LogException(Exception ex, bool bSilent = false);
        void LogError(ErrorLogDO oError);
        void LogAuthEvent(string sEvent, string sDetails);
        string DebugLogFolder();

        string GetDir();
        string GetPath(string sSubPath);
        string GetOfflineDir();
        string GetOfflinePath(string sSubPath);
        string GetLocationPath(LocationID iLocationID, string sName);
        string GetSSRSDir();
        string GetLogPhotosDir();
        string getWirelessPort();
        bool IsConfigDeviceDebugMode();
        ProgramSource GetExecutingProgram();
        void UpdateWebBrowserCompatibility();
        void ResetLangResource();

        void OnlineCheckInit();
        /// <summary>
        /// Makes a web call and raises DataWebOnlineState when the state changes.
        /// </summary>
        bool OnlineCheck();
        /// <summary>
        /// Only returns the result stored by the last check, so it costs nothing but may be up to
        /// one timer period old.
        /// </summary>
        bool IsOnline();
        void SetOnlineStateOff();

        /// <summary>
        /// A refused login comes back as null, not as an exception. A non-null result only becomes
        /// current after SetLogin.
        /// </summary>
        cSecurityLocalLoginDR Login(string sUserName, string sPassword);
        string SetLogin(cSecurityLocalLoginDR oLoginDR);
        void SetLoginNull();
        bool HasToken(SecTokID eToken);
        cTerminalInfoDR VerifyTerminalInfo();

        LocationID GetLocationIDCur();
        string GetLocationName(LocationID iLocationID);
        JurisdictionID GetJurisdictionID();
        cJurisdictionInfo GetJurInfo();
        JurisdictionDO GetJurDO();
        cLocationDR GetLocationDR(LocationID iLocationID);
        cSettingsLocation GetSettingsLocation(LocationID iLocationID);
        cSettingsLocation GetSettingsLocationCur();
        List<cSolutionManufacturerDR> GetSolutionManufacturers();
        OptionSetting GetOptionSettingById(int iOptionSettingID);
        List<RegionRuleDetailDR> GetRegionRules(int iConvictionStateID, int iConvictionCountyID);

        cDataStatic GetDataStatic();
        cDataLocation GetDataLocation(LocationID iLocationID);
        cDataLocation GetDataLocation(LocationID iLocationID, JurisdictionID iJurisdictionID);
        cManifestWork GetManifestWork();

        cClient GetClientLocal(long lClientID, LocationID iLocationID);
        cVehicleItemDR GetVehicleLocal(long lVehicleID);
        cVehicle GetVehicleLocal(long lVehicleID, LocationID iLocationID);
        LSA_DeviceCommon.cClientOptionDR GetClientOptionLocal(long lClientID, LocationID iLocationID);
        List<cTupleLong> LoadClientVehicles(long lClientID, LocationID iLocationID, bool bAllLocations);
        int GetClientVehicleCount(long lClientID, LocationID iLocationID);
        long GetNewVehicleID(long lClientID, int iLocationID);
        long GetVehicleIDForInstall(long lClientID, cDataLocation oDataLocation);
        cOfflineSnapshotDR GetVehicleSnapshotBySerial(string sSerialNumber, LocationID iLocationID);
        cOfflineSnapshotDR GetVehicleSnapshotFromManifest(long lVehicleID);
        List<cOfflineAppointmentSnapshotDR> GetAppointmentList(LocationID iLocationID, long lVehicleID);
        List<cAppointmentDR> GetClientAppointmentListForLastYear(long lClientID, int iTestCenterLocationID);
        void UpdateAppointmentService(long lVehicleID, LocationID iLocationID, int iAppointmentID, ServiceID iServiceID);
        void CheckInToClientAppointment(long lClientID);
        /// <summary>
        /// Reports a problem by adding to colErrors rather than by a return value. Only
        /// ServiceID.Install is checked.
        /// </summary>
        void Val_Check_VehicleInstall(long lClientID, ServiceID iServiceID, long lVehicleID, LocationID iLocationID, string sSerialNumber, List<cValidationError> colErrors);
        void LocalDLValidate(LocationID iLocationID, cClient oClient, List<cValidationError> colErrors);
        void GetOntarioLicenseStatus(string sDLNum, List<cValidationError> colErrors, bool bStateSpecificFail, EventLogServiceID iServiceType);
    }
}
