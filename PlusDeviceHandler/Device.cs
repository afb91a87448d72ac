/*
 * Subclasses supply the link, serials, firmware, event log and option transfer through the
 * abstract members, while most virtual members default to "not supported": false, 0, "", null, an
 * empty dictionary or a no-op. Progress and results leave through events, each raised by a
 * protected On method; status lines and failures both pass through DeviceStatusMessage. State
 * shared by callers is the client-data object from construction, the settable service context,
 * RegionRules for the rule lookups, and the static m_oMessageBoxArgs that holds the last prompt
 * across all instances. Option blocks are turned into label-keyed dictionaries and back by
 * reflection on [UnifiedOption] attributes, with scaling and time-unit conversion. Static helpers
 * cover altitude adjustment, JSON options files and a USB cable loopback test.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Newtonsoft.Json;
using LSA_DeviceCommon;
using PlusDataTransfer;
using PlusDomain;

namespace PlusDeviceHandler
{
    /// <summary>
    /// A connected interlock, whatever its family (FC100 and FC200 on the serial link, FC250 on the L250
    /// protocol): its parts and serials, the client data it holds, and the service operations on it. Progress
    /// and results are reported through the events.
    /// </summary>
    public abstract partial class Device
    {
        /// <summary>
        /// Set only by the constructor; the base class only stores it, for subclasses to use.
        /// </summary>
        protected PlusClientData.IClientData m_oClientData;

        /// <summary>The prompt fRetry shows for ShowMessageBox, with the answer written back into it.</summary>
        public static MessageBoxArgs m_oMessageBoxArgs = new MessageBoxArgs();

        /// <summary>
        /// Protected because the class is abstract; a null oClientData is stored as it is.
        /// </summary>
        protected Device(PlusClientData.IClientData oClientData)
        {
            m_oClientData = oClientData;
        }

        #region Events
        public event ProgressChangedEventHandler UpdateProgress;
        public event EventHandler<StatusMessageEventArgs> StatusMessage;
        public event EventHandler<DeviceFailureArgs> DeviceFailure;
        public event EventHandler<LogDownloadArgs> LogDownload;
        public event EventHandler<CalibrateResultArgs> CalibrateResult;
        public event EventHandler<MessageBoxArgs> ShowMessageBox;
        public event EventHandler<FirmwareVersionReadArgs> FirmwareVersionRead;
        public event EventHandler<CountDownTimeArgs> CountDownTime;
        public event EventHandler<PhotoLogArgs> PhotoLogCount;
        public event EventHandler<EventLogArgs> EventLogCount;
        public event EventHandler<OptionsUploadArgs> OptionsUploadCount;
        public event EventHandler<OptionsDownloadArgs> OptionsDownloadCount;
        public event EventHandler<FirmwareUpdateArgs> FirmwareUpdateCount;
        public event EventHandler<InfoDownloadArgs> InfoDownloadCount;
        public event EventHandler<ForceSwapoutArgs> ForceSwapout;
        public event EventHandler<DebugPrintArgs> DebugPrint;
        public event EventHandler LaunchPicture;
        public event EventHandler Peak;
        public event EventHandler CalibrateBlow;

        /// <summary>
        /// The raisers are protected virtual because a field-like event can be invoked only from
        /// the class that declares it, so subclasses raise events through these or override them to
        /// intercept. ?.Invoke reads the delegate once, so with no subscriber, or one removed at
        /// the same moment, nothing happens and nothing throws.
        /// </summary>
        protected virtual void OnUpdateProgress(ProgressChangedEventArgs e) { UpdateProgress?.Invoke(this, e); }
        protected virtual void OnStatusMessage(StatusMessageEventArgs e) { StatusMessage?.Invoke(this, e); }
        protected virtual void OnDeviceFailure(DeviceFailureArgs e) { DeviceFailure?.Invoke(this, e); }
        protected virtual void OnLogDownload(LogDownloadArgs e) { LogDownload?.Invoke(this, e); }
        protected virtual void OnCalibrateResult(CalibrateResultArgs e) { CalibrateResult?.Invoke(this, e); }
        /// <summary>
        /// The args are stored in the static field before the event is raised, so a handler writing
        /// its answer into e leaves that answer readable from m_oMessageBoxArgs after the call;
        /// being static, the field holds the most recent prompt of any Device instance.
        /// </summary>
        protected virtual void OnShowMessageBox(MessageBoxArgs e) { m_oMessageBoxArgs = e; ShowMessageBox?.Invoke(this, e); }
        protected virtual void OnFirmwareVersionRead(FirmwareVersionReadArgs e) { FirmwareVersionRead?.Invoke(this, e); }
        protected virtual void OnCountDownTime(CountDownTimeArgs e) { CountDownTime?.Invoke(this, e); }
        protected virtual void OnPhotoLogCount(PhotoLogArgs e) { PhotoLogCount?.Invoke(this, e); }
        protected virtual void OnEventLogCount(EventLogArgs e) { EventLogCount?.Invoke(this, e); }
        protected virtual void OnOptionsUploadCount(OptionsUploadArgs e) { OptionsUploadCount?.Invoke(this, e); }
        protected virtual void OnOptionsDownloadCount(OptionsDownloadArgs e) { OptionsDownloadCount?.Invoke(this, e); }
        protected virtual void OnFirmwareUpdateCount(FirmwareUpdateArgs e) { FirmwareUpdateCount?.Invoke(this, e); }
        protected virtual void OnDebugPrint(DebugPrintArgs e) { DebugPrint?.Invoke(this, e); }
        protected virtual void OnPeak() { Peak?.Invoke(this, EventArgs.Empty); }
        protected virtual void OnCalibrateBlow() { CalibrateBlow?.Invoke(this, EventArgs.Empty); }

        /// <summary>A line for the technician (StatusMessage); bReplaceLastLine overwrites the last one.</summary>
        public virtual void DeviceStatusMessage(string sMessage, bool bReplaceLastLine = false)
        {
            // Virtual, so an override changes every status line, including those sent through
            // DeviceStatus and NotifyDeviceFailure, since both route here.
            OnStatusMessage(new StatusMessageEventArgs { sMessage = sMessage, bReplaceLastLine = bReplaceLastLine });
        }

        /// <summary>
        /// Forwards unchanged, so any override of DeviceStatusMessage also governs this entry.
        /// </summary>
        public void DeviceStatus(string sMessage, bool bReplaceLastLine = false)
        {
            DeviceStatusMessage(sMessage, bReplaceLastLine);
        }

        /// <summary>Reports a failed part: DeviceFailure with the message and the serial of the part.</summary>
        protected virtual void NotifyDeviceFailure(string msg, string det = null, string serial = null)
        {
            // The failure is shown as a status line first, then raised as DeviceFailure.
            DeviceStatusMessage(msg);
            // With no serial given, the failure is charged to the handset through the subclass's
            // HandsetSerialNumber getter; an empty string is not null and passes through as the
            // serial.
            OnDeviceFailure(new DeviceFailureArgs { message = msg, detail = det, FailedDeviceSerial = serial ?? HandsetSerialNumber });
        }

        /// <summary>
        /// Carries no detail and no serial, so the failure always names the handset serial.
        /// </summary>
        public void SetDeviceFailureMessage(string sMessage)
        {
            NotifyDeviceFailure(sMessage);
        }
        #endregion

        #region Unit and link state
        public abstract BRIDEVEL_DeviceCommon.eDeviceType DeviceType { get; }
        public virtual UnitTypeID UnitType { get { return UnitTypeID.Handset; } }
        /// <summary>
        /// Only a subclass can change this flag; the base class never sets it.
        /// </summary>
        public virtual bool IsConnected { get; protected set; }

        public abstract bool HandsetConnected { get; }
        public abstract bool RelayConnected { get; }
        public abstract bool CameraConnected { get; }
        public virtual bool SamplerBoardConnected { get { return false; } }
        public virtual bool HmbConnected { get { return false; } }
        public virtual bool CellAppConnected { get { return false; } }
        /// <summary>
        /// True only for a handset with neither relay nor camera; the sampler board, HMB and cell
        /// app flags are not considered. For example, handset plus camera gives false.
        /// </summary>
        public bool OnlyHandsetConnected { get { return HandsetConnected && !RelayConnected && !CameraConnected; } }
        /// <summary>
        /// Follows HmbConnected, so it is false unless a subclass reports an HMB.
        /// </summary>
        public virtual bool IsHmu() { return HmbConnected; }

        /// <summary>The part's serial; setting it writes the serial into the part (after a memory reset, a swap).</summary>
        public abstract string HandsetSerialNumber { get; set; }
        public abstract string RelaySerialNumber { get; set; }
        public abstract string CameraSerialNumber { get; set; }
        public virtual string MMUBaseSerialNumber { get { return ""; } }
        public virtual string PAMV3SamplerBoardSerialNumber { get { return ""; } }
        /// <summary>
        /// Uses the sampler board serial when one is connected, otherwise the MMU base serial; both
        /// base getters return "", so the result is "" unless a subclass overrides them.
        /// </summary>
        public string PAMSerialNumber { get { return SamplerBoardConnected ? PAMV3SamplerBoardSerialNumber : MMUBaseSerialNumber; } }

        public abstract int HandsetFirmwareVersion { get; }
        public virtual int RelayFirmwareVersion { get { return 0; } }
        public virtual int CameraFirmwareversion { get { return 0; } }
        public virtual int MMUBaseFirmwareVersion { get { return 0; } }
        public virtual int PAMV3SamplerBoardFirmwareVersion { get { return 0; } }
        /// <summary>
        /// Decimal text of the integer firmware version, so an unsupported relay or camera reads
        /// "0".
        /// </summary>
        public virtual string HandsetVersion { get { return HandsetFirmwareVersion.ToString(); } }
        public virtual string RelayVersion { get { return RelayFirmwareVersion.ToString(); } }
        public virtual string CameraVersion { get { return CameraFirmwareversion.ToString(); } }

        /// <summary>
        /// Each revision lookup defaults to the unknown revision value until a subclass overrides
        /// it.
        /// </summary>
        public virtual int GetHandsetFirmwareRevisionID() { return (int)eFirmwareRevisionID.FW_VERSOIN_UNKNOWN; }
        public virtual int GetRelayFirmwareRevisionID() { return (int)eFirmwareRevisionID.FW_VERSOIN_UNKNOWN; }
        public virtual int GetCameraFirmwareRevisionID() { return (int)eFirmwareRevisionID.FW_VERSOIN_UNKNOWN; }
        public virtual int GetPAMv3ControllerFirmwareRevisionID() { return (int)eFirmwareRevisionID.FW_VERSOIN_UNKNOWN; }

        /// <summary>The unit's clock.</summary>
        public abstract DateTime DeviceTime { get; }
        /// <summary>The next service date held in the unit.</summary>
        public abstract DateTime ServiceDate { get; }
        /// <summary>
        /// DateTime.MinValue stands for "no calibration date available".
        /// </summary>
        public virtual DateTime LastCalibrationDate { get { return DateTime.MinValue; } }
        /// <summary>When this service's log was taken (the time of the last download).</summary>
        public DateTime LogServiceDate { get; protected set; } = DateTime.Now;

        // Client data held in the unit.
        public long ClientID { get; set; }
        /// <summary>
        /// Plain auto-properties: setting them stores the value only and writes nothing to the
        /// unit.
        /// </summary>
        public long VehicleID { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public int Odometer { get; set; }

        // Location and service context set by the forms.
        public int LocationID { get; set; }
        public int ClientLocationId { get; set; }
        public int UnifiedOptionId { get; set; }
        public int Elevation { get; set; }
        public int RegionID { get; set; }
        /// <summary>
        /// Starts as an empty list, so GetRule returns null rather than throwing; it may also be
        /// set to null, which GetRule handles too.
        /// </summary>
        public List<RegionRuleDetailDR> RegionRules { get; set; } = new List<RegionRuleDetailDR>();
        public bool Simulate { get; set; }
        public bool HandsetOnlyState { get; set; }
        /// <summary>
        /// Defaults to true, so photos are wanted unless a form turns this off.
        /// </summary>
        public bool DownloadPhotos { get; set; } = true;
        public bool CameraRequired { get; set; }
        public bool CancelService { get; set; }
        /// <summary>
        /// These four are virtual auto-properties: the base only stores the value, and a subclass
        /// may override them to act on the unit.
        /// </summary>
        public virtual bool CameraMustBeSwapped { get; set; }
        public virtual bool ForceRecall { get; set; }
        public virtual bool HumEnable { get; set; }
        public virtual bool CameraPower { get; set; }
        /// <summary>
        /// The base reports no compensation need; only an override changes it.
        /// </summary>
        public virtual bool FuelCellRequiresCompensation { get { return false; } }
        #endregion

        #region Capabilities
        /// <summary>
        /// Every capability defaults to false, and the matching operation's base version likewise
        /// returns false or does nothing, so a subclass overrides both for what it supports.
        /// </summary>
        public virtual bool SupportsKeypad { get { return false; } }
        public virtual bool SupportsLightBar { get { return false; } }
        public virtual bool SupportsBypassSwitch { get { return false; } }
        public virtual bool SupportsCellHeaterTest { get { return false; } }
        public virtual bool SupportsBackupBatteryTest { get { return false; } }
        public virtual bool SupportsFirmwareUpdate { get { return false; } }
        public virtual bool SupportsTemperatureSettings { get { return false; } }
        public virtual bool SupportsIgnitionModes { get { return false; } }
        public virtual bool SupportsAlternatorModes { get { return false; } }
        public virtual bool SupportsCLST { get { return false; } }
        public virtual bool SupportsEVCable { get { return false; } }
        public virtual bool SupportsEventlogCaching { get { return false; } }
        public virtual bool SupportsDryGas { get { return false; } }
        public virtual bool SupportsWireless { get { return false; } }
        #endregion

        #region Connection
        /// <summary>Opens the link on sPort (the unit's serial, when given, must match) and reads what is connected.</summary>
        public abstract bool Connect(string sPort, string sSerial, bool bSimulate, bool bShowStatus, bool bWarmup, bool bVMS = false);
        /// <summary>
        /// Each subclass closes its own link here.
        /// </summary>
        public abstract void Disconnect();
        /// <summary>
        /// Connects with an empty port and serial, no simulation, status shown and no warmup; what
        /// an empty port selects is up to the subclass's Connect.
        /// </summary>
        public virtual bool ConnectForBuild(bool bVMS = false) { return Connect("", "", false, true, false, bVMS); }
        /// <summary>
        /// A no-op unless a subclass overrides it.
        /// </summary>
        public virtual void PowerDown() { }
        /// <summary>Powers the unit down before a service run; the link stays open for the steps that follow (their status polls wake it).</summary>
        public void PowerDownUnit() { PowerDown(); }
        #endregion

        #region Service operations
        public abstract bool SyncClock();
        /// <summary>
        /// Forwards to SyncClock with the same result.
        /// </summary>
        public bool SyncTime() { return SyncClock(); }
        public abstract bool SetServiceDate(DateTime dtServiceDate);
        /// <summary>
        /// aErrors defaults to null, so a caller that wants the error texts must pass its own list.
        /// </summary>
        public abstract bool SelfTest(bool bShowStatus = true, List<string> aErrors = null);
        public abstract eCalibrationResult Calibrate(SerDeviceComm.cCalibrationProperties oCal);
        public abstract eCalibrationResult StabilityTest(SerDeviceComm.cCalibrationProperties oCal);

        /// <summary>
        /// Downloads the event log into sFileName (an encrypted cEventLogSerializable), optionally clearing it
        /// from the unit afterwards.
        /// </summary>
        public abstract cDownloadEventLogResult DownloadEventLog(EventLogServiceID eServiceID, bool bClearFromDevice, ref string sFileName,
            bool bServicePreviewMode, bool bShowStatus, bool bIncludeHeader, bool bAppend, object oProgress,
            bool bCameraAttached, bool bPhotosRequired, bool bShowLastImage);

        /// <summary>Reads the unit's log into oEventLog and oEventLogFile without writing a file.</summary>
        public abstract eEventLogDownloadResult GetEventLog(ref cEventLogSerializable oEventLog, ref cEventlogFileDR oEventLogFile,
            bool bClearFromDevice, bool bShowStatus, bool bIncludeHeader, bool bPhotosRequired);

        public abstract bool ClearEventLog();
        public abstract bool ClearClientInfo();
        /// <summary>
        /// By default this clears only the client information, through ClearClientInfo.
        /// </summary>
        public virtual bool ClearDeviceInfo() { return ClearClientInfo(); }
        /// <summary>
        /// Both default to doing nothing; ResetGrace reports false, meaning no reset took place.
        /// </summary>
        public virtual void ResetMemory() { }
        public virtual bool ResetGrace() { return false; }

        public abstract cClientOptionDR DownloadClientOptions();
        public abstract cDeviceOptionDR DownloadDeviceOptions();
        public abstract bool UploadClientOptions(cClientOptionDR oClientOptions);
        /// <summary>
        /// oDeviceOptions may be omitted; what a null block means is up to the subclass.
        /// </summary>
        public abstract bool UploadDeviceOptions(cDeviceOptionDR oDeviceOptions = null);
        /// <summary>
        /// Reads from the unit on every call; the result is not cached.
        /// </summary>
        public cClientOptionDR GetClientOptions() { return DownloadClientOptions(); }
        /// <summary>
        /// Keys are kept sorted; the base returns an empty dictionary, not null.
        /// </summary>
        public virtual SortedDictionary<string, object> GetDeviceOptions() { return new SortedDictionary<string, object>(); }

        /// <summary>
        /// Relay option transfers report false unless overridden, while VerifyBlowWaitSettings
        /// passes (true) by default and leaves its argument unchanged.
        /// </summary>
        public virtual bool UploadRelayOptions(cDeviceOptionDR oDeviceSettings, cClientOptionDR oClientSettings, string sRelaySerial) { return false; }
        public virtual bool UploadRelayOptionsFirmwareUpdate(cDeviceOptionDR oDeviceSettings, cClientOptionDR oClientSettings, string sRelaySerial) { return false; }
        public virtual bool DownloadRelayOptions(ref cDeviceOptionDR oDeviceOptions, ref cClientOptionDR oClientOptions) { return false; }
        public virtual bool VerifyBlowWaitSettings(ref string sBlowWaitSetting) { return true; }

        /// <summary>
        /// The base has no firmware to offer, so it answers NotApplicable without looking at the
        /// repository.
        /// </summary>
        public virtual eFirmwareUpdateResult CheckForFirmwareUpdateFromRepository(UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository oRepository) { return eFirmwareUpdateResult.NotApplicable; }
        public virtual bool ForceFWUpdate(UnitTypeID unitType) { return false; }
        #endregion

        #region Tests and outputs
        /// <summary>
        /// Each test and output below defaults to false, 0, "", null or a no-op until a subclass
        /// implements it, so a false result may mean either a failure or no support.
        /// </summary>
        public virtual bool Speaker(bool bSpeakerState) { return false; }
        public virtual bool RelaySpeaker(bool bSpeakerState) { return false; }
        public virtual bool Display(bool bDisplayState) { return false; }
        public virtual void CellHeater(bool bHeaterState) { }
        public virtual void SimulatorTest(bool bDryGasEnable) { }
        public virtual void AlcoholTest() { }
        public virtual bool Fc250SpeakerTest(bool runHs, bool runCam, bool runRel) { return false; }
        public virtual bool HandsetCLST(int iTest, int iDetail) { return false; }
        public virtual bool RTUSetLed(SerDeviceComm.eLedTypes typeIn, SerDeviceComm.eLedStates state) { return false; }
        public virtual bool SetCameraLED(SerDeviceComm.eLedTypes type, SerDeviceComm.eLedStates state) { return false; }
        public virtual bool TakePicture() { return false; }
        /// <summary>A camera that sends its images over the cell network.</summary>
        public virtual bool IsWirelessCamera() { return false; }
        /// <summary>The unit's software flex field as names and values (empty when the unit has none).</summary>
        public virtual SortedDictionary<string, object> ViewFlexField() { return new SortedDictionary<string, object>(); }
        /// <summary>Writes the firmware image file sFile into the handset / relay / camera; true when it took it.</summary>
        public virtual bool UpdateHandsetFirmware(string sFile) { return false; }
        public virtual bool UpdateRelayFirmware(string sFile) { return false; }
        public virtual bool UpdateCameraFirmware(string sFile) { return false; }
        public virtual Image GetPicture() { return null; }
        /// <summary>
        /// Passes (true) by default, unlike the operations around it.
        /// </summary>
        public virtual bool VerifyTempSettings() { return true; }
        /// <summary>
        /// The three InsertEvent overloads are independent virtuals; overriding one does not change
        /// the others.
        /// </summary>
        public virtual bool InsertEvent(EventLogCodeID eventID) { return false; }
        public virtual bool InsertEvent(EventLogCodeID eventID, DateTime eventTime) { return false; }
        public virtual bool InsertEvent(EventLogCodeID eventID, DateTime eventTime, int eventValue) { return false; }
        public virtual bool CramAllEvents() { return false; }
        public virtual bool CramFullEvents(int numEvents) { return false; }
        public virtual bool CramPhotos(int iImagesRequested) { return false; }
        public virtual bool ImageInformation(ref cEventlogFileDR oPlusEventLog) { return false; }
        public virtual bool SendCommand(string sCmd) { return false; }
        public virtual string GetResponse() { return ""; }
        public virtual bool UnOverride() { return false; }
        public virtual void SetServiceRan(bool bValue) { }

        // Relay outputs and inputs (the relay of the older family; the 250 relay is not switched from here).
        public virtual bool HornRelay { get; set; }
        /// <summary>
        /// The base only stores the relay state; no hardware is switched unless a subclass
        /// overrides these.
        /// </summary>
        public virtual bool IgnitionRelay { get; set; }
        public virtual bool LightRelay { get; set; }
        /// <summary>
        /// The inputs and readings default to false or 0 when no subclass reports them.
        /// </summary>
        public virtual bool IgnitionSwitch { get { return false; } }
        public virtual bool AlternatorSwitch { get { return false; } }
        public virtual bool BypassSwitch { get { return false; } }
        public virtual bool Tachometer { get { return false; } }
        public virtual int Flow { get { return 0; } }
        public virtual double CarBatteryVoltage { get { return 0; } }
        public virtual double BackupBatteryVoltage { get { return 0; } }
        public virtual int Baseline { get { return 0; } }
        public virtual int Rise { get { return 0; } }
        #endregion

        #region Region rules
        /// <summary>The detail of a region rule, null when the region has no such rule.</summary>
        public RegionRuleDetailDR GetRule(eRegionRuleID eRule)
        {
            // A linear scan that matches the rule's int ID against the enum's value and returns
            // the first match, so with a duplicate ID the earlier entry wins. Example: rules with
            // IDs 3 and 7 and an eRule whose value is 7 return the second entry; a null
            // RegionRules yields null through ?.
            return RegionRules?.FirstOrDefault(r => r.RegionRuleID == (int)eRule);
        }

        /// <summary>The region rule by its id (its Value is the setting), null when the region has no such rule.</summary>
        public object GetRuleFromID(eRegionRuleID eRule)
        {
            // The same object as GetRule returns, typed as object, so a caller casts it back to
            // read Value.
            return GetRule(eRule);
        }
        #endregion

        #region Option dictionaries
        /// <summary>
        /// Sets each [UnifiedOption] property of the block from the option of its label: durations in the
        /// attribute's unit, values times the attribute's scale, enums by number. Options not in the
        /// dictionary, or not convertible, leave the property as it was. A null block (a part not on the
        /// unit, e.g. the handset of an MMU) is built new from the options.
        /// </summary>
        protected T DeviceOptionsFromDictionary<T>(IDictionary<string, object> dict, T block)
        {
            // A missing block is built with the public parameterless constructor, which T must
            // have; this step is outside the try, so a failure here is not swallowed. When null is
            // passed in, the caller must use the return value.
            if (block == null)
                block = (T)Activator.CreateInstance(typeof(T));
            // GetType() is the runtime type, so the properties of a derived block are included as
            // well as those of T.
            foreach (System.Reflection.PropertyInfo p in block.GetType().GetProperties())
            {
                UnifiedOptionAttribute a = (UnifiedOptionAttribute)Attribute.GetCustomAttribute(p, typeof(UnifiedOptionAttribute));
                object value;
                // A property is skipped when it has no attribute, has no setter, or its label is
                // missing from dict or maps to null; dict must not be null once an attributed
                // property is reached.
                if (a == null || !p.CanWrite || !dict.TryGetValue(a.Label, out value) || value == null)
                    continue;
                // Conversion and set errors are swallowed one property at a time, so one bad
                // option leaves only that property unchanged and the rest still load.
                try
                {
                    p.SetValue(block, ToDeviceValue(value, p.PropertyType, a));
                }
                catch (Exception) { }
            }
            // For a reference type this is the same object passed in, now changed in place.
            return block;
        }

        /// <summary>Adds each [UnifiedOption] property of the block to the dictionary under its label, as the option's value type (a null block, a part not on the unit, adds none).</summary>
        protected void DeviceOptionsToDictionary<T>(T block, ref IDictionary<string, object> dict)
        {
            // A null block adds nothing and leaves dict as it was.
            if (block == null)
                return;
            foreach (System.Reflection.PropertyInfo p in block.GetType().GetProperties())
            {
                UnifiedOptionAttribute a = (UnifiedOptionAttribute)Attribute.GetCustomAttribute(p, typeof(UnifiedOptionAttribute));
                if (a == null || !p.CanRead)
                    continue;
                try
                {
                    // The indexer overwrites an existing entry, so if two properties share a label
                    // the later one wins; a failed conversion leaves that key as it was.
                    dict[a.Label] = ToOptionValue(p.GetValue(block), a);
                }
                catch (Exception) { }
            }
        }

        /// <summary>
        /// Expresses a span as a count in the attribute's unit; any unit other than minutes, hours
        /// or days counts seconds. Example: 90 minutes in Hours gives 1.5.
        /// </summary>
        private static double Units(TimeSpan ts, DbStorageUnitType unit)
        {
            switch (unit)
            {
                case DbStorageUnitType.Minutes: return ts.TotalMinutes;
                case DbStorageUnitType.Hours: return ts.TotalHours;
                case DbStorageUnitType.Days: return ts.TotalDays;
                default: return ts.TotalSeconds;
            }
        }

        /// <summary>
        /// The inverse of Units, again defaulting to seconds. Example: 2.5 in Minutes gives
        /// 00:02:30.
        /// </summary>
        private static TimeSpan FromUnits(double n, DbStorageUnitType unit)
        {
            switch (unit)
            {
                case DbStorageUnitType.Minutes: return TimeSpan.FromMinutes(n);
                case DbStorageUnitType.Hours: return TimeSpan.FromHours(n);
                case DbStorageUnitType.Days: return TimeSpan.FromDays(n);
                default: return TimeSpan.FromSeconds(n);
            }
        }

        /// <summary>
        /// Converts an option value to a property's type. The order matters: text becomes a
        /// TimeSpan first, the unit's date type is handled before any scaling, and spans become
        /// numbers before the numeric path scales them.
        /// </summary>
        private static object ToDeviceValue(object value, Type type, UnifiedOptionAttribute a)
        {
            System.Globalization.CultureInfo inv = System.Globalization.CultureInfo.InvariantCulture;
            // Invariant parsing, so "01:30:00" becomes 1 h 30 min on any machine culture; text
            // that does not parse throws, and the caller swallows it.
            if (value is string s && a.ValueType == typeof(TimeSpan))
                value = TimeSpan.Parse(s, inv);
            if (type == typeof(L250_DLL.Protocol.DateTime250))
            {
                if (value is TimeSpan ts)
                    return new L250_DLL.Protocol.DateTime250(0, 0, (byte)ts.Days, (byte)ts.Hours, (byte)ts.Minutes, (byte)ts.Seconds);
                // A DateTime is used as it is; anything else is parsed from its text with the
                // invariant culture.
                DateTime dt = value is DateTime d ? d : DateTime.Parse(value.ToString(), inv);
                return new L250_DLL.Protocol.DateTime250().FromSystemDateTime(dt);
            }
            if (value is TimeSpan span)
                value = Units(span, a.UnitType);
            if (type.IsEnum)
                return value is string e ? Enum.Parse(type, e) : Enum.ToObject(type, Convert.ToInt64(value, inv));
            if (type == typeof(bool))
                return Convert.ToBoolean(value, inv);
            if (type == typeof(string))
                return value.ToString();
            // Example: 0.08 with Scale 1000 becomes 80. Integer targets are rounded with
            // Math.Round's default to-even rule, so 2.5 becomes 2; a result outside the target's
            // range throws OverflowException, which the caller swallows.
            double n = Convert.ToDouble(value, inv) * a.Scale;
            if (type != typeof(float) && type != typeof(double) && type != typeof(decimal))
                n = Math.Round(n);
            return Convert.ChangeType(n, type, inv);
        }

        /// <summary>
        /// The inverse of ToDeviceValue, giving the option's own value type.
        /// </summary>
        private static object ToOptionValue(object value, UnifiedOptionAttribute a)
        {
            if (value is L250_DLL.Protocol.DateTime250 dt)
                return a.ValueType == typeof(TimeSpan) ? (object)new TimeSpan(dt.day, dt.hour, dt.minute, dt.second) : dt.ToSystemDateTime();
            if (value is Enum)
                return Convert.ToInt32(value);
            if (value is bool || value is string)
                return value;
            // Divides by Scale; a Scale of 0 gives infinity, and the Int32 conversion below then
            // throws, which the caller swallows.
            double n = Convert.ToDouble(value) / a.Scale;
            if (a.ValueType == typeof(TimeSpan))
                return FromUnits(n, a.UnitType);
            if (a.ValueType == typeof(double) || a.ValueType == typeof(float) || a.ValueType == typeof(decimal))
                return n;
            // Other option types are rounded to even and made Int32; for example, 80 with Scale
            // 1000 gives 0.08, which becomes 0.
            return Convert.ToInt32(Math.Round(n));
        }
        #endregion

        #region Shared helpers
        /// <summary>
        /// The solution value a simulator/dry gas reads at this elevation (feet): the alcohol partial pressure
        /// falls with the air pressure, (1 - 6.8756e-6 * ft) ^ 5.2559 of sea level.
        /// </summary>
        public static decimal getAltitudeAdjustedSolutionValue(int iElevationFeet, decimal dSolutionValue)
        {
            // Example: at 5000 ft the base is 1 - 0.034378 = 0.965622, and raised to 5.2559 it
            // gives about 0.832, so 0.082 becomes 0.0682 after rounding. An elevation of 0 gives a
            // ratio of 1; a negative elevation gives more than 1; above about 145,440 ft the base
            // is negative, Math.Pow returns NaN, and the decimal cast throws.
            double ratio = Math.Pow(1 - 6.8756e-6 * iElevationFeet, 5.2559);
            // Rounded to four places with decimal's default to-even rule.
            return Math.Round(dSolutionValue * (decimal)ratio, 4);
        }

        /// <summary>Writes the options of a unit and client to an options file (JSON).</summary>
        public static bool BuildOptionsFile(string sFile, cDeviceOptionDR oDevice, cClientOptionDR oClient)
        {
            try
            {
                // Writes a two-element JSON array, device block first, that LoadOptionsFile
                // depends on; an existing file is overwritten, and null blocks are written as JSON
                // null.
                File.WriteAllText(sFile, JsonConvert.SerializeObject(new object[] { oDevice, oClient }, Formatting.Indented));
                return true;
            }
            catch (Exception)
            {
                // Any failure, whether path, IO or serialization, is reported only as false.
                return false;
            }
        }

        /// <summary>Reads an options file that BuildOptionsFile wrote.</summary>
        public bool LoadOptionsFile(string sFile, ref cDeviceOptionDR oDevice, ref cClientOptionDR oClient)
        {
            try
            {
                Newtonsoft.Json.Linq.JArray a = Newtonsoft.Json.Linq.JArray.Parse(File.ReadAllText(sFile));
                // Element 0 is the device block and element 1 the client block, the order
                // BuildOptionsFile writes; if the second conversion fails, oDevice has already
                // been replaced while false is returned.
                oDevice = a[0].ToObject<BRIDEVEL_DeviceCommon.cDeviceOptionDR>();
                oClient = a[1].ToObject<BRIDEVEL_DeviceCommon.cClientOptionDR>();
                return true;
            }
            catch (Exception)
            {
                // A missing file, bad JSON or an array with fewer than two elements all end here.
                return false;
            }
        }

        /// <summary>
        /// Checks the handset cable: with its ends joined, what goes out on the first USB serial adapter must
        /// come back. Shows and returns the result.
        /// </summary>
        public static bool CableLoopbackTest()
        {
            // Works through the FTDI D2XX driver and tests only the first device the driver lists.
            FTD2XX_NET.FTDI ftdi = new FTD2XX_NET.FTDI();
            uint count = 0;
            bool ok = false;
            // With no device, or a failed driver call, ok stays false and the failure message is
            // still shown.
            if (ftdi.GetNumberOfDevices(ref count) == FTD2XX_NET.FTDI.FT_STATUS.FT_OK && count > 0)
            {
                FTD2XX_NET.FTDI.FT_DEVICE_INFO_NODE[] list = new FTD2XX_NET.FTDI.FT_DEVICE_INFO_NODE[count];
                if (ftdi.GetDeviceList(list) == FTD2XX_NET.FTDI.FT_STATUS.FT_OK && ftdi.OpenBySerialNumber(list[0].SerialNumber) == FTD2XX_NET.FTDI.FT_STATUS.FT_OK)
                {
                    byte[] pattern = { 0x55, 0xAA, 0x0F, 0xF0 };
                    uint n = 0;
                    // Both buffers are purged so that stale bytes are not mistaken for the echo.
                    ftdi.Purge(FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_RX | FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_TX);
                    ftdi.Write(pattern, pattern.Length, ref n);
                    // A fixed half-second wait gives the bytes time to travel through the cable
                    // and back before the single read.
                    Thread.Sleep(500);
                    byte[] echo = new byte[pattern.Length];
                    ftdi.Read(echo, (uint)echo.Length, ref n);
                    // n now holds the bytes read, so the test passes only when all four come back,
                    // equal and in order; three echoed bytes count as a failure.
                    ok = n == pattern.Length && echo.SequenceEqual(pattern);
                    // Close is reached only after the device opened.
                    ftdi.Close();
                }
            }
            // MessageBox.Show is modal, so the caller blocks until the technician dismisses it;
            // the result is then also returned.
            MessageBox.Show(ok ? "Cable loopback test passed." : "Cable loopback test failed.", "Cable Test");
            return ok;
        }
        #endregion
    }
}
