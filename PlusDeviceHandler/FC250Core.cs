/*
 * Adapts an L250 link object to the Device base class for the FC250 family of parts. The
 * properties read each part's connection flag, serial and firmware version from the link's
 * per-part info records, and the service operations call the link and report back through the base
 * class's events (status, progress, calibration result, log download, firmware version). Log
 * download, calibration and firmware upload all work the same way: they attach lambdas that
 * capture the link's completion result, start the operation, then poll WaitFor, and finally detach
 * the handlers. WaitFor sleeps and pumps the Windows message loop until the result arrives, the
 * service is cancelled or fifteen minutes pass. When a sampler board is connected, it becomes the
 * device for dates, clock, service date and log (TestDevice), while the serial prefers the
 * handset. The constructor hooks the link's WriteLLF event and, when a log directory is
 * configured, starts a background worker with a daily file path.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using LSA_DeviceCommon;
using L250_DLL;
using PlusCommon;
using PlusDomain;
using static L250_DLL.Protocol;
using static UnifiedBusiness.FirmwareRevision;

namespace PlusDeviceHandler
{
    /// <summary>
    /// The FC250 family (handset, relay, camera, RTU, PAMv3 controller and sampler) on the L250 link: the handler's
    /// state, the link and part properties, and the service operations (connect, clock, service date, event log,
    /// options, calibration and stability test, firmware).
    /// </summary>
    public partial class FC250 : Device
    {
        /// <summary>
        /// WaitFor's poll interval in milliseconds: each pass sleeps this long and then pumps
        /// messages, so a result set by a link event is noticed within about a tenth of a second.
        /// </summary>
        private const int SLEEP_TIME = 100;
        /// <summary>
        /// 15 * 60 * 1000 = 900,000 ms, fifteen minutes. This is WaitFor's ceiling for each log
        /// download, calibration or firmware upload wait; once it passes, the wait returns false
        /// just as it does on cancel.
        /// </summary>
        private const int OPERATION_TIMEOUT_MS = 15 * 60 * 1000;

        /// <summary>
        /// The link that every part property and operation goes through. Its info records
        /// (handsetInfo, relayInfo, cameraInfo and the others) supply the Connected, serial and
        /// firmware properties, so those reflect whatever the link last recorded.
        /// </summary>
        public L250 m_oDevice;
        /// <summary>The last downloaded event log (header and events), as it was written to disk.</summary>
        public cEventLogSerializable m_oEventLogCache;
        /// <summary>
        /// Read by NewestRevision and CheckForFirmwareUpdateHelper through ?., so while it is null
        /// the first finds no revision and the second throws.
        /// </summary>
        private FirmwareRevisionRepository m_oFirmwareRepository;
        /// <summary>
        /// Starts as an empty FlexField rather than null.
        /// </summary>
        private Utils.FlexField m_oFlexFieldCache = new Utils.FlexField();
        private string m_sLastSerial = string.Empty;
        /// <summary>
        /// Set from the constructor's port scan when scanPorts is true, and cleared by Disconnect.
        /// </summary>
        private bool m_isConnected;
        private bool m_bServiceWasRun;
        private bool m_bClearCameraLog;
        private bool m_bHandsetOnlyMode;
        private Form m_oParentForm;
        private int? m_iFwVersionOnConnect;
        private int? m_iFWUpdateTimeZone;
        private int m_iPAMV3BaseFwVersionOnConnect;
        private int m_iPAMV3SamplerFwVersionOnConnect;

        /// <summary>
        /// One pending link log line with its format flag, compared by value so two entries with
        /// the same text and flag are equal.
        /// </summary>
        private class LLFEntry
        {
            public string sMessage;
            public bool bFormat;
            /// <summary>
            /// Equal only to another LLFEntry whose message and format flag both match; any other
            /// object type is never equal.
            /// </summary>
            public override bool Equals(object obj) { return obj is LLFEntry o && o.sMessage == sMessage && o.bFormat == bFormat; }
            /// <summary>
            /// Hashes the message alone, which agrees with Equals because equal entries share their
            /// message. A null message hashes like the empty string, so it does not throw.
            /// </summary>
            public override int GetHashCode() { return (sMessage ?? "").GetHashCode(); }
        }
        private readonly List<LLFEntry> m_oBufferedLLF = new List<LLFEntry>();
        private BackgroundWorker m_oLLFwriterWorker;
        private string m_sLogFilePath;

        /// <summary>
        /// No port scan: the handler starts with m_isConnected false until something connects it.
        /// </summary>
        public FC250(PlusClientData.IClientData oClientData) : this(oClientData, false) { }

        /// <summary>scanPorts: look for a unit on every USB adapter now (the handler is then connected when one answers).</summary>
        public FC250(PlusClientData.IClientData oClientData, bool scanPorts) : base(oClientData)
        {
            // The link is created and set to debug logging, and its WriteLLF event is hooked
            // before any other call, so its log lines from the first operation onward reach the
            // handler.
            m_oDevice = new L250();
            m_oDevice.SetLogLevel(L250.LogLevel.DEBUG);
            m_oDevice.WriteLLF += WriteLLFHandler;
            // With no client data, no general settings or an empty directory, no file path is set
            // and no worker is started, so m_sLogFilePath stays null.
            string llfDir = oClientData?.SettingsGeneral?.LLFDirectory;
            if (!string.IsNullOrEmpty(llfDir))
            {
                // CreateDirectory does nothing when the directory already exists, so
                // reconstructing the handler on the same day is harmless.
                Directory.CreateDirectory(llfDir);
                // The date is formatted with the invariant culture as day_month_year, so the name
                // does not change with the machine's regional settings. The path is fixed here, so
                // a handler that lives past midnight keeps writing under the earlier day's name.
                m_sLogFilePath = Path.Combine(llfDir, "TalvaTix_" + DateTime.Now.ToString("dd_MM_yyyy", System.Globalization.CultureInfo.InvariantCulture) + ".llf");   // the client's one daily LLF file (PlusClientData WriteLLF, same mutex): fMain's upload names it by its date alone
                // WorkerSupportsCancellation lets CancelAsync request a stop. RunWorkerAsync
                // starts DoWork at once on a thread-pool thread.
                m_oLLFwriterWorker = new BackgroundWorker { WorkerSupportsCancellation = true };
                m_oLLFwriterWorker.DoWork += m_oLLFwriterWorker_DoWork;
                m_oLLFwriterWorker.RunWorkerAsync();
            }
            // The scan's answer becomes the handler's connected state; without a scan the handler
            // stays unconnected.
            if (scanPorts)
                m_isConnected = Any250DeviceConnected();
        }

        #region Parts and link
        /// <summary>
        /// Always FC250, whichever parts are attached.
        /// </summary>
        public override BRIDEVEL_DeviceCommon.eDeviceType DeviceType { get { return BRIDEVEL_DeviceCommon.eDeviceType.FC250; } }

        /// <summary>
        /// Each Connected property returns the isConnected flag from the link's info record for
        /// that part.
        /// </summary>
        public override bool HandsetConnected { get { return m_oDevice.handsetInfo.isConnected; } }
        public override bool RelayConnected { get { return m_oDevice.relayInfo.isConnected; } }
        public override bool CameraConnected { get { return m_oDevice.cameraInfo.isConnected; } }
        public override bool SamplerBoardConnected { get { return m_oDevice.pamV3SamplerInfo.isConnected; } }
        public override bool HmbConnected { get { return m_oDevice.pamV3ControllerInfo.isConnected; } }
        public override bool CellAppConnected { get { return m_oDevice.cellAppInfo.isConnected; } }
        public bool RTUConnected { get { return m_oDevice.rtuInfo.isConnected; } }
        public bool vmsRelayConnected { get { return m_oDevice.vmsInfo.isConnected; } }
        public bool ISAMConnected { get { return m_oDevice.isamInfo.isConnected; } }
        /// <summary>
        /// A unit counts as an HMU when either the PAMv3 controller or the PAMv3 sampler board is
        /// present.
        /// </summary>
        public override bool IsHmu() { return HmbConnected || SamplerBoardConnected; }

        /// <summary>The part's serial; a part not connected reads as serial -1 ("00000-1"), the value the forms test for.</summary>
        private string SerialOf(L250.DeviceInfo info) { return formatSerial(info.isConnected ? info.serial : -1); }
        /// <summary>The handset's serial; an MMU without a handset (PAMv3 base and sampler) answers with its sampler's, which takes the tests and keeps the log.</summary>
        public override string HandsetSerialNumber { get { return SerialOf(HandsetConnected || !SamplerBoardConnected ? m_oDevice.handsetInfo : m_oDevice.pamV3SamplerInfo); } set { SetPartSerial(L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, m_oDevice.handsetInfo, value); } }
        /// <summary>
        /// Relay and camera serials go through SetPartSerial, so a setter call writes to the part
        /// only when the digits differ from what it reports.
        /// </summary>
        public override string RelaySerialNumber { get { return SerialOf(m_oDevice.relayInfo); } set { SetPartSerial(L250_DLL.Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, m_oDevice.relayInfo, value); } }
        public override string CameraSerialNumber { get { return SerialOf(m_oDevice.cameraInfo); } set { SetPartSerial(L250_DLL.Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE, m_oDevice.cameraInfo, value); } }

        /// <summary>
        /// Writes sSerial (its digits, e.g. "0250777") into the part's factory block when it differs from the one the
        /// part reports; a part not connected, or a serial without digits, is left as it is.
        /// </summary>
        private void SetPartSerial(L250_DLL.Protocol.DeviceType device, L250.DeviceInfo info, string sSerial)
        {
            // Keeps only the digits, for example "R-0250777" becomes "0250777", which parses to
            // 250777; leading zeros are dropped by the parse.
            string digits = new string((sSerial ?? "").Where(char.IsDigit).ToArray());
            uint serial;
            // There are four early exits: the part is absent, the text has no digits, the digits
            // exceed uint's 4,294,967,295 (an eleven-digit serial, say), or they equal the part's
            // current serial cast to uint.
            if (!info.isConnected || digits.Length == 0 || !uint.TryParse(digits, out serial) || serial == (uint)info.serial)
                return;
            // As with every link call here, a result above zero counts as success. Success is only
            // written to the link log, while failure is shown to the user with the text as given.
            if (m_oDevice.SetFactorySerial(device, serial) > 0)
                WriteLLF("DBG - " + device + " serial set to " + serial, true);
            else
                DeviceStatus("Failed to set the " + device + " serial to " + sSerial);
        }
        /// <summary>
        /// Reports the PAMv3 controller's serial when one is present, else the cell app's. An
        /// absent cell app gives the not-connected -1 form.
        /// </summary>
        public override string MMUBaseSerialNumber { get { return HmbConnected ? SerialOf(m_oDevice.pamV3ControllerInfo) : SerialOf(m_oDevice.cellAppInfo); } }
        public override string PAMV3SamplerBoardSerialNumber { get { return SerialOf(m_oDevice.pamV3SamplerInfo); } }

        /// <summary>
        /// These are the raw firmware integers from the info records; the *Version strings below
        /// format them with formatFwRevision.
        /// </summary>
        public override int HandsetFirmwareVersion { get { return m_oDevice.handsetInfo.firmwareVersion; } }
        public override int RelayFirmwareVersion { get { return m_oDevice.relayInfo.firmwareVersion; } }
        public override int CameraFirmwareversion { get { return m_oDevice.cameraInfo.firmwareVersion; } }
        public override int MMUBaseFirmwareVersion { get { return m_oDevice.pamV3ControllerInfo.firmwareVersion; } }
        public override int PAMV3SamplerBoardFirmwareVersion { get { return m_oDevice.pamV3SamplerInfo.firmwareVersion; } }
        public override string HandsetVersion { get { return formatFwRevision(HandsetFirmwareVersion); } }
        public override string RelayVersion { get { return formatFwRevision(RelayFirmwareVersion); } }
        public override string CameraVersion { get { return formatFwRevision(CameraFirmwareversion); } }

        /// <summary>A part in its bootloader reports the bootloader's version.</summary>
        public bool IsHandsetBootloader { get { return m_oDevice.handsetInfo.isBootloader; } }
        public bool IsRelayBootloader { get { return m_oDevice.relayInfo.isBootloader; } }
        public bool IsCameraBootloader { get { return m_oDevice.cameraInfo.isBootloader; } }
        public bool IsMmuBootloader { get { return m_oDevice.pamV3ControllerInfo.isBootloader; } }
        /// <summary>
        /// The boot version is the reported firmware version only while the part sits in its
        /// bootloader, and 0 otherwise.
        /// </summary>
        public int HandsetBootVersion { get { return IsHandsetBootloader ? HandsetFirmwareVersion : 0; } }
        public int RelayBootVersion { get { return IsRelayBootloader ? RelayFirmwareVersion : 0; } }
        public int CameraBootVersion { get { return IsCameraBootloader ? CameraFirmwareversion : 0; } }

        /// <summary>
        /// Each ID comes from the FirmwareRevision lookup (imported with using static) for the
        /// part's current raw version, cast to int.
        /// </summary>
        public override int GetHandsetFirmwareRevisionID() { return (int)LookupHandsetFwRevisionID(HandsetFirmwareVersion); }
        public override int GetRelayFirmwareRevisionID() { return (int)LookupRelayFwRevisionID(RelayFirmwareVersion); }
        public override int GetCameraFirmwareRevisionID() { return (int)LookupCameraFwRevisionID(CameraFirmwareversion); }
        public override int GetPAMv3ControllerFirmwareRevisionID() { return (int)LookupPAMv3ControllerFwRevisionID(MMUBaseFirmwareVersion); }

        private L250_DLL.Protocol.DeviceType TestDevice
        {
            // Picks the sampler whenever a sampler board is connected, even if a handset is also
            // present. HandsetSerialNumber works the other way and prefers the handset, so the
            // dated device and the reported serial can belong to different parts.
            get { return SamplerBoardConnected ? L250_DLL.Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE : L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE; }
        }

        public override DateTime DeviceTime
        {
            // Each read sends its own GetDates request. No answer (null) gives DateTime.MinValue,
            // which callers can test for. ServiceDate below does the same.
            get { Dates d = m_oDevice.GetDates(TestDevice); return d == null ? DateTime.MinValue : d.currentDate.ToSystemDateTime(); }
        }

        public override DateTime ServiceDate
        {
            get { Dates d = m_oDevice.GetDates(TestDevice); return d == null ? DateTime.MinValue : d.serviceDate.ToSystemDateTime(); }
        }

        public override DateTime LastCalibrationDate
        {
            // Calibration info is requested without naming a device; a null reply gives
            // DateTime.MinValue.
            get { L250_DLL.Protocol.Calibration c = m_oDevice.GetCalibrationInfo(); return c == null ? DateTime.MinValue : c.calDate.ToSystemDateTime(); }
        }

        /// <summary>
        /// Dry gas needs handset firmware 1070 or later, or any sampler board: 1069 without a
        /// sampler gives false, and 1070 gives true.
        /// </summary>
        public override bool SupportsDryGas { get { return HandsetFirmwareVersion >= 1070 || SamplerBoardConnected; } }
        public override bool SupportsWireless { get { return IsWirelessCamera(); } }

        /// <summary>A camera that sends its images over the cell network (wireless camera system type).</summary>
        public override bool IsWirelessCamera()
        {
            // Checking for the camera first means no options request is sent when there is no
            // camera.
            if (!CameraConnected)
                return false;
            HandsetOptions hs = m_oDevice.GetHandsetOptions();
            // Unreadable options (null) count as not wireless.
            return hs != null && hs.L250_systemType == SystemType.WIRELESS_CAMERA;
        }

        /// <summary>The system type the connected parts make up (the fee group's camera requirement is met by the parts present).</summary>
        private SystemType GetSystemType(int iClientFeeGroupID)
        {
            // The order decides mixed units: any PAMv3 part wins over RTU and camera, and RTU wins
            // over camera. For example, an RTU with a camera gives CAMERA_AND_RTU, and a camera
            // alone gives WIRELESS_CAMERA or CAMERA depending on the handset's system type.
            if (SamplerBoardConnected || HmbConnected)
                return SystemType.PAM_V2;
            if (RTUConnected)
                return CameraConnected ? SystemType.CAMERA_AND_RTU : SystemType.RTU_ONLY;
            if (CameraConnected)
                return IsWirelessCamera() ? SystemType.WIRELESS_CAMERA : SystemType.CAMERA;
            return SystemType.NO_CAMERA;
        }

        /// <summary>Tells a wireless camera to open its server session again.</summary>
        private void RestartWdmsConnection()
        {
            m_oDevice.L250PlayTone(0, 0, 0, L250_DLL.Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE);
        }

        public override bool Connect(string sPort, string sSerial, bool bSimulate, bool bShowStatus, bool bWarmup, bool bVMS = false)
        {
            // Simulate is set before ConnectForBuild, which receives only bVMS. If it fails, false
            // is returned with no vehicle, client or name read.
            Simulate = bSimulate;
            if (!ConnectForBuild(bVMS))
                return false;
            // The flex field is refreshed only after a successful link connection.
            RefreshFlexField();
            // The unit keeps the vehicle it is installed in (handset, else PAMv3 options); a vehicle's ID is its client's * 100 + n.
            ulong lVehicle = (HandsetConnected ? m_oDevice.GetHandsetOptions()?.vehicleId
                : SamplerBoardConnected ? m_oDevice.GetPAMV3Options(L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE)?.vehicleId : null) ?? 0;
            // The vehicle comes from the handset's options, or for a handset-less MMU from the MMU
            // base's PAMv3 options. Missing options, or neither part present, give 0.
            VehicleID = (long)lVehicle;
            // This is integer division: with a factor of 100, vehicle 12345 gives client 123.
            // Vehicle 0 gives client 0, and then no client lookup is made.
            ClientID = VehicleID / VehicleDO.k_ClientVehicleMagic;
            // The handset keeps no name: the client's is the one the client data keeps for the location.
            PlusBusi.cClient oClient = ClientID > 0 ? m_oClientData?.GetClientLocal(ClientID, m_oClientData.GetLocationIDCur()) : null;
            // With no client found, or no client data, both names become null.
            FirstName = oClient?.FirstName;
            LastName = oClient?.LastName;
            return true;
        }

        public override void Disconnect()
        {
            // The link is disconnected first, then the flag is cleared, so the flag reads false
            // even when the link's own disconnect does nothing.
            m_oDevice.Disconnect();
            m_isConnected = false;
        }

        public override void PowerDown()
        {
            m_oDevice.PowerDown();
        }

        public override bool HandsetCLST(int iTest, int iDetail)
        {
            // The test number is passed as uint along with the detail value, and a link result
            // above zero means the test was accepted.
            return m_oDevice.HandsetClst((uint)iTest, iDetail) > 0;
        }
        #endregion

        #region Clock and service date
        public override bool SyncClock()
        {
            // The clock is set on TestDevice. With a sampler board, the MMU base is set too, and
            // &= evaluates that second call even when the first failed, so both must succeed for
            // true. DateTime.Now is read separately for each call.
            bool ok = m_oDevice.SetCurrentTime(DateTime.Now, TestDevice) > 0;
            if (SamplerBoardConnected)
                ok &= m_oDevice.SetCurrentTime(DateTime.Now, L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE) > 0;
            // The outcome is always shown to the user, whatever bShowStatus-style settings other
            // calls use.
            DeviceStatus(ok ? "Clock synchronized." : "Clock synchronization failed.");
            return ok;
        }

        public override bool SetServiceDate(DateTime dtServiceDate)
        {
            // LogServiceDate is stamped only when the unit accepts the date.
            bool ok = m_oDevice.SetServiceDate(dtServiceDate, TestDevice) > 0;
            if (ok)
                LogServiceDate = DateTime.Now;
            return ok;
        }
        #endregion

        #region Event log
        public override cDownloadEventLogResult DownloadEventLog(EventLogServiceID eServiceID, bool bClearFromDevice, ref string sFileName,
            bool bServicePreviewMode, bool bShowStatus, bool bIncludeHeader, bool bAppend, object oProgress,
            bool bCameraAttached, bool bPhotosRequired, bool bShowLastImage)
        {
            // Fresh objects are filled by GetEventLog; they reach the disk and the cache only on
            // Success, and any other result returns with sFileName unchanged.
            cEventLogSerializable log = new cEventLogSerializable();
            cEventlogFileDR file = new cEventlogFileDR();
            cDownloadEventLogResult result = new cDownloadEventLogResult();
            // The device is cleared only when the caller asks and this is not a preview. Photos
            // are read only when they are required and a camera is attached.
            result.result = GetEventLog(ref log, ref file, bClearFromDevice && !bServicePreviewMode, bShowStatus, bIncludeHeader, bPhotosRequired && bCameraAttached);
            if (result.result != eEventLogDownloadResult.Success)
                return result;
            log.ServiceType = eServiceID;
            // An empty name or an existing directory means a name is generated. An empty name uses
            // cLSAX.EventLogDirectory, or the temp path when that is null. The file becomes
            // <handset serial>_<yyyyMMddHHmmss>.ev2 in that directory.
            if (string.IsNullOrEmpty(sFileName) || Directory.Exists(sFileName))
            {
                string dir = string.IsNullOrEmpty(sFileName) ? (cLSAX.EventLogDirectory ?? Path.GetTempPath()) : sFileName;
                Directory.CreateDirectory(dir);
                sFileName = Path.Combine(dir, HandsetSerialNumber + "_" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".ev2");
            }
            // The log object keeps only the bare file name; the full path goes back to the caller
            // through the ref parameter and result.sFileName.
            log.FileName = Path.GetFileName(sFileName);
            // The file is written encrypted to the full path. The cache below is updated only
            // after this write returns.
            cEventLogSerializable.EncryptEventlog(log, sFileName);
            m_oEventLogCache = log;
            result.sFileName = sFileName;
            // Listeners get the path, the last-image flag and the number of events written.
            OnLogDownload(new LogDownloadArgs { sFile = sFileName, bShowLastImage = bShowLastImage, iCount = log.Events.Count });
            return result;
        }

        /// <summary>Reads the handset's log (and, with bPhotosRequired, its photos) into oEventLog and oEventLogFile.</summary>
        public override eEventLogDownloadResult GetEventLog(ref cEventLogSerializable oEventLog, ref cEventlogFileDR oEventLogFile,
            bool bClearFromDevice, bool bShowStatus, bool bIncludeHeader, bool bPhotosRequired)
        {
            // This stays null until the link's result event fires; WaitFor polls it.
            L250.LogDownloadResults? done = null;
            // Progress is forwarded under a fixed name with isRunning true; the finally block
            // sends the closing 100% with isRunning false.
            L250.LogDownloadProgressUpdate progCB = (sender, e) => OnUpdateProgress(new ProgressChangedEventArgs(e.ProgressPercentage, new ServiceProgressState { name = "Downloading Event Log", isRunning = true }));
            L250.LogDownloadResultHandler resultCB = (sender, e) => done = e.result;
            // The handlers are attached before the start request so a quick result is not missed.
            // The finally block detaches them on every path, including the early returns.
            m_oDevice.LogDownloadProgress += progCB;
            m_oDevice.LogDownloadResult += resultCB;
            try
            {
                if (bShowStatus)
                    DeviceStatus("Downloading event log...");
                // A start result of zero or less fails at once, without waiting.
                if (m_oDevice.StartLogDownload(TestDevice) <= 0)
                    return eEventLogDownloadResult.Failed;
                // A timeout or a cancel also gives Failed; no stop request is sent to the link.
                if (!WaitFor(() => done.HasValue))
                    return eEventLogDownloadResult.Failed;
            }
            finally
            {
                m_oDevice.LogDownloadProgress -= progCB;
                m_oDevice.LogDownloadResult -= resultCB;
                // The final progress of 100 with isRunning false is sent even after a failure, so
                // progress displays always close.
                OnUpdateProgress(new ProgressChangedEventArgs(100, new ServiceProgressState { name = "Downloading Event Log", isRunning = false }));
            }
            // PARTIAL maps to Partial and CANCEL to Cancelled; any other result that is not
            // SUCCESS maps to Failed. In all three cases no events are read and nothing is copied.
            if (done != L250.LogDownloadResults.SUCCESS)
                return done == L250.LogDownloadResults.PARTIAL ? eEventLogDownloadResult.Partial : done == L250.LogDownloadResults.CANCEL ? eEventLogDownloadResult.Cancelled : eEventLogDownloadResult.Failed;

            // Events are fetched only after the link reports a complete download.
            List<Event> events = m_oDevice.GetEventLog();
            // Without photos, an empty list keeps the image match below from finding anything.
            List<L250.Image250> photos = bPhotosRequired ? GetImages() : new List<L250.Image250>();
            oEventLog.HandsetSerialNumber = HandsetSerialNumber;
            oEventLog.RelaySerialNumber = RelaySerialNumber;
            oEventLog.HandsetFirmwareVersion = HandsetVersion;
            oEventLog.ClientID = ClientID;
            oEventLog.VehicleID = VehicleID;
            oEventLog.ClientFirstName = FirstName;
            oEventLog.ClientLastName = LastName;
            oEventLog.Odometer = Odometer;
            // With no client data the location is 0.
            oEventLog.LocationID = (int)(m_oClientData?.GetLocationIDCur() ?? 0);
            // The service stamp is the PC's current time with its local offset.
            oEventLog.ServiceDate = DateTimeOffset.Now;
            // Each unit event becomes one item: its code and details, its time treated as UTC
            // (offset zero), and its name as the description. Its image is the first photo whose
            // reference number matches, deserialized, or the default when none matches.
            oEventLog.Events = events.Select(e => new SerializableEventLogDetailItem
            {
                EventCode = (int)e.eventId,
                EventValue = e.details,
                EventDate = new DateTimeOffset(e.dateTime.ToSystemDateTime(), TimeSpan.Zero),
                EventDescription = e.eventId.ToString(),
                EventImage = photos.Where(p => p.imageEvent.referenceNumber == e.referenceNumber).Select(deserializeImage).FirstOrDefault()
            }).ToList();
            // The file record repeats the log's serial, firmware, client, vehicle and location so
            // both outputs agree, and adds the camera serial and download time.
            oEventLogFile.SerialNumber = oEventLog.HandsetSerialNumber;
            oEventLogFile.RelayNumber = oEventLog.RelaySerialNumber;
            oEventLogFile.CameraSerial = CameraSerialNumber;
            oEventLogFile.FirmwareVersion = oEventLog.HandsetFirmwareVersion;
            oEventLogFile.ClientID = ClientID;
            oEventLogFile.VehicleID = VehicleID;
            oEventLogFile.LocationID = oEventLog.LocationID;
            oEventLogFile.LogDownloadDT = DateTime.Now;
            // A ref parameter cannot be captured by a lambda in C#, so the record is copied to a
            // local for NewDetail inside Select.
            cEventlogFileDR oFile = oEventLogFile;
            // Each detail gets the same DateTime in all three time fields, with its type equal to
            // its code; the offset is dropped, leaving the UTC clock value.
            oEventLogFile.EventLogDetails = oEventLog.Events.Select(e =>
            {
                cEventlogFileDetailDR d = oFile.NewDetail();
                d.EventCode = e.EventCode;
                d.EventType = e.EventCode;
                d.EventValue = e.EventValue;
                d.EventTime = e.EventDate.DateTime;
                d.EventDate = e.EventDate.DateTime;
                d.EventDt = e.EventDate.DateTime;
                return d;
            }).ToList();
            // Both counts carry the number of events downloaded.
            OnEventLogCount(new EventLogArgs { iCount = events.Count, iEvent = events.Count });
            LogServiceDate = DateTime.Now;
            // The clear comes last, after every copy is made. Success is returned whatever
            // ClearEventLog answers.
            if (bClearFromDevice)
                ClearEventLog();
            return eEventLogDownloadResult.Success;
        }

        public override bool ClearEventLog()
        {
            // The clear is sent with PRO_NULL_DEVICE and true rather than TestDevice; a result
            // above zero counts as cleared.
            return m_oDevice.ClearLog(L250_DLL.Protocol.DeviceType.PRO_NULL_DEVICE, true) > 0;
        }

        /// <summary>Pumps the UI while waiting; false on timeout or CancelService.</summary>
        private bool WaitFor(Func<bool> done)
        {
            // The deadline is fixed once, fifteen minutes from the call.
            DateTime end = DateTime.Now.AddMilliseconds(OPERATION_TIMEOUT_MS);
            // Done is tested before anything else, so a result that is already set returns true
            // without sleeping.
            while (!done())
            {
                // Cancel and the deadline are checked on each pass before sleeping, so a cancel is
                // noticed within one sleep interval.
                if (CancelService || DateTime.Now > end)
                    return false;
                Thread.Sleep(SLEEP_TIME);
                // DoEvents lets the UI thread handle paint and input while it waits, which keeps
                // forms responsive during long link operations.
                Application.DoEvents();
            }
            return true;
        }
        #endregion

        #region Calibration
        /// <summary>
        /// This stays MinValue until a calibration is started through this handler, after which it
        /// holds that start time.
        /// </summary>
        private DateTime m_dtCalibrationInit = DateTime.MinValue;

        /// <summary>
        /// When the last calibration was started: by this handler in this session, otherwise the date of the
        /// calibration the handset holds (it keeps no separate start date).
        /// </summary>
        public DateTime LastCalibrationInitDate
        {
            get { return m_dtCalibrationInit != DateTime.MinValue ? m_dtCalibrationInit : LastCalibrationDate; }
        }

        public override eCalibrationResult Calibrate(SerDeviceComm.cCalibrationProperties oCal)
        {
            // The calibration and the stability test share RunTest and differ only in the test
            // type passed.
            return RunTest(L250.TestType.CALIBRATION, oCal);
        }

        public override eCalibrationResult StabilityTest(SerDeviceComm.cCalibrationProperties oCal)
        {
            return RunTest(L250.TestType.STABILITY, oCal);
        }

        /// <summary>
        /// Runs the test on the handset (dry gas when the properties say so) and judges the reading against the
        /// (altitude adjusted) solution within the tolerance; CalibrateResult reports it.
        /// </summary>
        private eCalibrationResult RunTest(L250.TestType type, SerDeviceComm.cCalibrationProperties oCal)
        {
            // The blow and completion arguments are captured here by the lambdas below; complete
            // is what WaitFor waits on.
            L250.CalibrationCompleteArgs complete = null;
            L250.CalBlowCompleteArgs blow = null;
            L250.CalBlowCompleteHandler blowCB = (s, e) => blow = e;
            L250.CalibrationCompleteHandler completeCB = (s, e) => complete = e;
            // All four handlers are attached before StartCalibration and detached in the finally
            // block, including after a failed start or a timeout.
            m_oDevice.CalBlowGas += CalBlowGasHandler;
            m_oDevice.CalTimeUntilTest += CalTimeUntilTestHandler;
            m_oDevice.CalBlowComplete += blowCB;
            m_oDevice.CalibrationComplete += completeCB;
            try
            {
                DeviceStatus(type == L250.TestType.CALIBRATION ? "Calibrating..." : "Stability test...");
                // The start time is recorded before the start request, so a failed start still
                // sets LastCalibrationInitDate.
                if (type == L250.TestType.CALIBRATION)
                    m_dtCalibrationInit = DateTime.Now;
                // DryGasEnable picks dry gas or wet bath. A start result of zero or less is a
                // communication error.
                if (m_oDevice.StartCalibration(type, oCal.DryGasEnable ? L250.AlcoholType.DRY_GAS : L250.AlcoholType.WET_BATH) <= 0)
                    return eCalibrationResult.CalibrationFail_CommunicationError;
                // On a timeout or a cancel, the test is stopped on the unit and the result is
                // Aborted; no CalibrateResult is raised.
                if (!WaitFor(() => complete != null))
                {
                    m_oDevice.StopCalibration();
                    return eCalibrationResult.Aborted;
                }
            }
            finally
            {
                m_oDevice.CalBlowGas -= CalBlowGasHandler;
                m_oDevice.CalTimeUntilTest -= CalTimeUntilTestHandler;
                m_oDevice.CalBlowComplete -= blowCB;
                m_oDevice.CalibrationComplete -= completeCB;
            }
            // Complete is non-null here because WaitFor returned true. A cancelled test, or a blow
            // the unit marked aborted, gives Aborted without a CalibrateResult.
            if (complete.result == L250.CalibrationResults.CANCELLED || (blow != null && blow.testAborted))
                return eCalibrationResult.Aborted;
            // The type is one of four: calibration or stability, crossed with dry or wet.
            CalibrationTypeID calType = type == L250.TestType.CALIBRATION
                ? (oCal.DryGasEnable ? CalibrationTypeID.CALBLOW_DRY : CalibrationTypeID.CALBLOW_WET)
                : (oCal.DryGasEnable ? CalibrationTypeID.STABILITY_DRY : CalibrationTypeID.STABILITY_WET);
            bool unitPassed = complete.result == L250.CalibrationResults.SUCCESS;
            // CalibrateResult is raised even when the unit failed the test, with IsPass false.
            // With no blow event, the reading is 0.
            decimal brac = CalibrationResult((int)calType, blow == null ? (ushort)0 : blow.fc.brac, oCal, unitPassed);
            if (!unitPassed)
                return eCalibrationResult.Failure;
            // For example, with a solution of 0.080 and a tolerance of 0.005, a reading of 0.083
            // passes. A reading of 0.090 gives Failure for a calibration and UNSTABLE for a
            // stability test.
            return BracPasses(brac, oCal) ? eCalibrationResult.Success : (type == L250.TestType.STABILITY ? eCalibrationResult.UNSTABLE : eCalibrationResult.Failure);
        }

        private static bool BracPasses(decimal brac, SerDeviceComm.cCalibrationProperties oCal)
        {
            // The altitude-adjusted value is used when it is non-zero, otherwise the plain
            // solution.
            decimal expected = oCal.AdjustedSolution != 0 ? oCal.AdjustedSolution : oCal.Solution;
            // With no solution given (the maintenance calibrations pass empty properties) the unit's own result stands.
            return expected == 0 || Math.Abs(brac - expected) <= oCal.Tolerance;
        }

        /// <summary>
        /// The reading in g/210L (the unit reports thousandths), reported through CalibrateResult with its calibration
        /// type (0 outside a calibration); it passes when the unit passed it and it is within the tolerance.
        /// </summary>
        private decimal CalibrationResult(int iTestType, ushort rawBrac, SerDeviceComm.cCalibrationProperties oCal, bool bUnitPassed = true)
        {
            // The raw value is in thousandths: 82 becomes 0.082.
            decimal brac = rawBrac / 1000m;
            // Status is read once for the temperature and gain. A null reply reports 0 for both.
            Protocol.HandsetStatus status = m_oDevice.GetHandsetStatus(false);
            OnCalibrateResult(new CalibrateResultArgs
            {
                iTestType = iTestType,
                dBrValue = brac,
                dSolutionValue = oCal.Solution,
                dTestTemp = status == null ? 0 : (decimal)status.fcCaseTemp,
                GainFC = status == null ? 0 : status.fcGainSetting,
                IsPass = bUnitPassed && BracPasses(brac, oCal),
                FailedDeviceSerial = HandsetSerialNumber
            });
            return brac;
        }

        private void CalBlowGasHandler(object sender, L250.CalBlowDryGasArgs e)
        {
            // The prompt depends on whether the unit wants a manual blow; the CalibrateBlow event
            // is raised either way.
            DeviceStatus(e.manualBlowRequired ? "Blow the solution into the handset now." : "Dry gas released.");
            OnCalibrateBlow();
        }

        private void CalTimeUntilTestHandler(object sender, L250.CalTimeUntilTestArgs e)
        {
            // The seconds until the test are passed on as an int countdown.
            OnCountDownTime(new CountDownTimeArgs { iCount = (int)e.timeUntilTest });
        }

        private void DebugPrintMessage(string sMessage)
        {
            OnDebugPrint(new DebugPrintArgs { sMessage = sMessage });
        }

        private void ClearHandsetFailures()
        {
            m_oDevice.ClearHandsetFailures();
        }

        public void NotifyCalibrationFail(eCalibrationResult result)
        {
            // Only the failure notice is raised, with the result's enum name.
            NotifyDeviceFailure("Calibration failed: " + result.ToString());
        }
        #endregion

        #region Client and options
        /// <summary>Clears the vehicle and jurisdiction from the unit: the handset's options, or a PAMv3 MMU's options (no handset).</summary>
        public override bool ClearClientInfo()
        {
            // A handset, or no sampler board, means the options path. A handset-less MMU gets
            // empty service args, which write blank client info.
            return HandsetConnected || !SamplerBoardConnected ? QS_ClearClientInfoFromOptions() : MMU_WriteClientInfo(new MMUServiceArgs());
        }

        public override cClientOptionDR DownloadClientOptions()
        {
            // Unreadable handset options give null, not an empty option set.
            HandsetOptions hs = m_oDevice.GetHandsetOptions();
            if (hs == null)
                return null;
            cClientOptionDR c = new BRIDEVEL_DeviceCommon.cClientOptionDR();
            c.ClientID = ClientID;
            c.Hum = (short)hs.humEnabled;
            c.Horn = hs.hornEnabled;
            c.RunningRetest = hs.runningRetestEnabled;
            c.ImmobileEnable = hs.immobilizationEnabled;
            c.ImmobileDT = UnitDate(hs.immobilizationEndTime);
            // The volume is scaled by ten and rounded: 1.2 becomes 12. Math.Round's default rounds
            // halves to even, so 1.25 gives 12.
            c.FlowAmount = (short)Math.Round(hs.minBreathSampleVolume * 10);
            // Override and bypass are one setting: 1 means override, 2 bypass, 3 both, and 0 or
            // any other value neither.
            int ob = (int)hs.overrideBypassSetting;
            c.EmergencyOverride = (ob == 1 || ob == 3) ? 1 : 0;
            c.EmergencyBypass = (ob == 2 || ob == 3) ? 1 : 0;
            c.RestrictEnable = hs.restrictedEnabled;
            // A zero-minute drive allowance reads as -1.
            c.RestrictAllowDriveTime = hs.restrictedServiceSetting.minute == 0 ? -1 : hs.restrictedServiceSetting.minute;
            // The A days come from the first day set and the B days from the second; any non-zero
            // byte counts as a restricted day.
            c.RestrictSundayA = hs.restrictedDaysSun1 != 0; c.RestrictMondayA = hs.restrictedDaysMon1 != 0; c.RestrictTuesdayA = hs.restrictedDaysTue1 != 0;
            c.RestrictWednesdayA = hs.restrictedDaysWed1 != 0; c.RestrictThursdayA = hs.restrictedDaysThu1 != 0; c.RestrictFridayA = hs.restrictedDaysFri1 != 0;
            c.RestrictSaturdayA = hs.restrictedDaysSat1 != 0; c.RestrictSundayB = hs.restrictedDaysSun2 != 0; c.RestrictMondayB = hs.restrictedDaysMon2 != 0;
            c.RestrictTuesdayB = hs.restrictedDaysTue2 != 0; c.RestrictWednesdayB = hs.restrictedDaysWed2 != 0; c.RestrictThursdayB = hs.restrictedDaysThu2 != 0;
            c.RestrictFridayB = hs.restrictedDaysFri2 != 0; c.RestrictSaturdayB = hs.restrictedDaysSat2 != 0;
            c.RestrictStartTimeA1 = UnitDate(hs.restrictedOnTime1); c.RestrictEndTimeA1 = UnitDate(hs.restrictedOffTime1);
            c.RestrictStartTimeA2 = UnitDate(hs.restrictedOnTime2); c.RestrictEndTimeA2 = UnitDate(hs.restrictedOffTime2);
            c.RestrictStartTimeA3 = UnitDate(hs.restrictedOnTime3); c.RestrictEndTimeA3 = UnitDate(hs.restrictedOffTime3);
            // The B windows take the unit's on/off slots 5 to 7, while the A windows take slots 1
            // to 3.
            c.RestrictStartTimeB1 = UnitDate(hs.restrictedOnTime5); c.RestrictEndTimeB1 = UnitDate(hs.restrictedOffTime5);
            c.RestrictStartTimeB2 = UnitDate(hs.restrictedOnTime6); c.RestrictEndTimeB2 = UnitDate(hs.restrictedOffTime6);
            c.RestrictStartTimeB3 = UnitDate(hs.restrictedOnTime7); c.RestrictEndTimeB3 = UnitDate(hs.restrictedOffTime7);
            c.DisplayPassBrac = hs.dispPassBrac; c.DisplayWarnBrac = hs.dispWarnBrac; c.DisplayFailBrac = hs.dispFailBrac;
            // The unit's program and random tests (its PAM block) as MMU_SetOptions writes them: a blank slot is a disabled test.
            var pamV3 = SamplerBoardConnected ? m_oDevice.GetPAMV3Options() : null;
            var pamV2 = SamplerBoardConnected ? null : m_oDevice.GetPAMV2Options();
            // With neither block available, there are six empty program slots, and each becomes a
            // disabled entry below.
            ProgramTestTime[] tests = (pamV3 != null ? pamV3.programTests : pamV2?.programTests) ?? new ProgramTestTime[6];
            // Null slots and slots whose fields are all zero are dropped; the rest are enabled.
            // Start and end are hours and minutes added to the unset-date base: 7 hours 30 minutes
            // gives 07:30 on that date.
            c.RandomTestTimes = ((pamV3 != null ? pamV3.randomTests : pamV2?.randomTests) ?? new Protocol.RandomTestTime[0])
                .Where(t => t != null && t.startHour + t.startMinute + t.endHour + t.endMinute + t.window + t.dayMask > 0)
                .Select(t => new RandomTestTimeDO { Enable = true, StartTime = UnitDate(new DateTime250()).AddHours(t.startHour).AddMinutes(t.startMinute),
                    EndTime = UnitDate(new DateTime250()).AddHours(t.endHour).AddMinutes(t.endMinute), Window = t.window, Days = t.dayMask, NoPrompt = t.noPrompt }).ToList();
            // A null slot becomes an all-zero slot, so it is kept but disabled. ProgramTime and
            // StartTime get the same hour and minute on the base date.
            c.ProgramTestTimes = tests.Select(t => t ?? new ProgramTestTime()).Select(t => new { t, dt = UnitDate(new DateTime250()).AddHours(t.hour).AddMinutes(t.minute) }).Select(x => new cProgramTestTime
            {
                Enable = x.t.hour + x.t.minute + x.t.window + x.t.dayMask > 0,
                ProgramTime = x.dt,
                StartTime = x.dt,
                Window = x.t.window,
                Days = x.t.dayMask
            }).ToList();
            return c;
        }

        /// <summary>A date the unit stores; one it holds unset (zero) is 1 January 2000, the date the upload's DST rules give for none.</summary>
        private static DateTime UnitDate(DateTime250 d)
        {
            // DateTime.MinValue is year 1, and adding 1999 years gives year 2000, which is how an
            // unset unit date maps.
            DateTime dt = d.ToSystemDateTime();
            return dt == DateTime.MinValue ? DateTime.MinValue.AddYears(1999) : dt;
        }

        public override cDeviceOptionDR DownloadDeviceOptions()
        {
            HandsetOptions hs = m_oDevice.GetHandsetOptions();
            if (hs == null)
                return null;
            // The handset block's options by what they stand for: levels in BrAC, periods in seconds, minutes (60) or
            // days (Day); a violation count of 255 is one the unit keeps off.
            const int Day = 86400;
            // These limits are single bytes, and only 255 marks the violation off; any other value
            // leaves it on with that count.
            const byte Off = 255;
            return new BRIDEVEL_DeviceCommon.cDeviceOptionDR
            {
                RunRise = (decimal)hs.engineRunRiseVolt,
                RunLevel = (decimal)hs.run12VoltAltLevel,
                MaxRunLevel = (decimal)hs.engineRunMaxVolt,
                EngineRun = (int)hs.L250_runMethod,
                MinTachFreq = (int)hs.minTachFreq,
                Settings = { DstEnabled = hs.dstEnabled, DstStart = UnitDate(hs.dstStartCurrent), DstEnd = UnitDate(hs.dstEndCurrent),
                    Tone_Time = (int)hs.rrtSanctionToneSec, Horn_Time = (int)hs.rrtSanctionHornBlowsSec, Violation_Time = (int)hs.rrtSanctionHornViolationSec,
                    High_BrAC_Violation = hs.highBracEnabled, Lockout_Violation = hs.lockoutViolationEnabled, Stall_Protect_Time = (int)hs.stallProtectSec,
                    Valid_Test_Confirmation_OnOff = hs.vtcStartEnable, Valid_Retest_Confirmation_OnOff = hs.vtcRetestEnable,
                    Valid_Test_Confirmation = hs.vtcStartWaitTime, Valid_Retest_Confirmation = hs.vtcRetestWaitTime,
                    Blow_Wait_Time = (int)hs.blowWaitSec, Start_Wait_Time = (int)hs.startupWaitSec,
                    Warn_Level = hs.warnLevel / 10000m, Fail_Level = hs.failLevel / 10000m, Retest_Fail_Level = hs.failLevelRrt / 10000m, High_Brac_Level = hs.highBacLevel / 10000m,
                    Startup_LoudToneTime = (int)hs.startSanctionToneSec, Startup_HornBlowTime = (int)hs.startSanctionHornBlowsSec, Startup_LogViolationTime = (int)hs.startSanctionHornViolationSec,
                    First_Retest_Low = Span(hs.firstRunningRetestLow, 60), First_Retest_High = Span(hs.firstRunningRetestHigh, 60),
                    Second_Retest_Low = Span(hs.secondRunningRetestLow, 60), Second_Retest_High = Span(hs.secondRunningRetestHigh, 60),
                    Subsequent_Retest_Low = Span(hs.thirdRunningRetestLow, 60), Subsequent_Retest_High = Span(hs.thirdRunningRetestHigh, 60),
                    Repeated_Retest = hs.repeatedRetest, Louder_Tone_In = (int)hs.rrtSanctionToneSec, Horn_Blows_In = (int)hs.rrtSanctionHornBlowsSec,
                    Violation_Recorded_In = (int)hs.rrtSanctionHornViolationSec, Violation_Recorded_After = hs.maxRetestAttempts,
                    High_Brac_Lockout = hs.highBracLockoutEnabled, High_Brac_Lockout_Time = Span(hs.highBacLockoutDateSetting, 60), Max_High_Brac_Temp_Lockout = hs.maxLockoutHighBacs, Max_Lockout_vio = hs.maxLockouts,
                    Max_Attempts = hs.maxStartupAttempts, Max_Aborts = hs.maxAborts, Wait_Time_After_Max_Aborts = (int)hs.mabtWaitAbortsTimeSec,
                    Wait_Time_After_Initial_Abort = hs.abortIntervalSec, Wait_Time_After_Initial_Fail = hs.initialFailWaitSec,
                    Wait_Time_After_Retest_Fail = hs.retestFailWaitSec, Retest_Wait_Time = hs.initialFailWaitSec,
                    First_Lockout_Time_Fail = Span(hs.periodLockout1, 60), Second_Lockout_Time_Fail = Span(hs.periodLockout2, 60),
                    Third_Lockout_Time_Fail = Span(hs.periodLockout3, 60), Subsequent_Lockout_Time_Fail = Span(hs.periodLockout4, 60),
                    HighBracCountIL = hs.maxTimedHighBracFails, HighBracTimeIL = hs.timedHighBracFailsMin, Fail_Brac_Count = hs.maxTimedFails, Fail_Brac_Time = hs.timedFailsMin,
                    Violation_Reset_Counter = hs.maxVio, Grace_Period_After_Vio = Span(hs.gracePeriodViolation, Day),
                    Max_High_Brac_OnOff = hs.maxVioHighBac != Off, Max_High_Brac = hs.maxVioHighBac, Max_High_Brac_Grace = Span(hs.gracePeriodHighBac, Day), Max_High_Brac_Applied = hs.vioHighBacCountToOverall,
                    Max_Startup_Violation_OnOff = hs.maxVioStart != Off, Max_Startup_Violation = hs.maxVioStart, Max_Startup_Grace = Span(hs.gracePeriodStart, Day), Max_Startup_Applied = hs.vioStartCountToOverall,
                    Retest_Failed_Vio_OnOff = hs.maxVioRrtFailed != Off, Retest_Failed_Vio = hs.maxVioRrtFailed, Retest_Failed_Grace = Span(hs.gracePeriodRrtFailed, Day), Retest_Failed_Applied = hs.vioRrtFailedCountToOverall,
                    Retest_Refused_Vio_OnOff = hs.maxVioRrtRefused != Off, Retest_Refused_Vio = hs.maxVioRrtRefused, Retest_Refused_Grace = Span(hs.gracePeriodRrtRefused, Day), Retest_Refused_Applied = hs.vioRrtRefusedCountToOverall,
                    Max_Running_Retest_OnOff = hs.maxVioRunningRetest != Off, Max_Running_Retest = hs.maxVioRunningRetest, Max_Retest_Grace = Span(hs.gracePeriodRunningRetest, Day), Max_Retest_Applied = hs.vioRunningRetestCountToOverall,
                    Max_Lockout_Vio_OnOff = hs.maxVioLockout != Off, Max_Lockout_vio_Early_Recall = hs.maxVioLockout, Max_Lockout_Grace = Span(hs.gracePeriodLockout, Day), Max_Lockout_Applied = hs.vioLockoutCountToOverall,
                    Max_Disconnects_OnOff = hs.maxVioRelayDisconnect != Off, Max_Disconnects = hs.maxVioRelayDisconnect, Max_Disconnects_Grace = Span(hs.gracePeriodRelayDisconnect, Day), Max_Disconnects_Applied = hs.vioRelayDisconnectCountToOverall,
                    Too_Many_Fails_OnOff = hs.maxVioFails != Off, Too_Many_Fails = hs.maxVioFails, Too_Many_Fails_Grace = Span(hs.gracePeriodFails, Day), Too_Many_Fails_Applied = hs.vioFailsCountToOverall,
                    Max_Subsequent_Lockouts_OnOff = hs.maxVio2ndAttempts != Off, Max_Subsequent_Lockouts = hs.maxVio2ndAttempts, Max_Subsequent_Lockouts_Grace = Span(hs.gracePeriodViolation2ndAttempts, Day), Max_Subsequent_Lockouts_Applied = hs.vio2ndAttemptsCountToOverall,
                    Startup_Test_Refused_OnOff = hs.maxVioStartRefused != Off, Startup_Test_Refused = hs.maxVioStartRefused, Startup_Test_Refused_Grace = Span(hs.gracePeriodStartRefused, Day), Startup_Test_Refused_Applied = hs.vioStartRefusedCountToOverall,
                    Startup_Test_Failed_OnOff = hs.maxVioStartFailed != Off, Startup_Test_Failed = hs.maxVioStartFailed, Startup_Test_Failed_Grace = Span(hs.gracePeriodStartFailed, Day), Startup_Test_Failed_Applied = hs.vioStartFailedCountToOverall,
                    Camera_Power_Disconnect_Vio_OnOff = hs.maxVioCameraDisconnect != Off, Camera_Power_Disconnect_Vio = hs.maxVioCameraDisconnect, Camera_Power_Disconnect_Grace = Span(hs.gracePeriodCameraDisconnect, Day), Camera_Power_Disconnect_Applied = hs.vioCameraDisconnectCountToOverall,
                    Refused_Program_Test_Vio_OnOff = hs.maxVioProgramTestRefused != Off, Refused_Program_Test_Vio = hs.maxVioProgramTestRefused, Refused_Program_Test_Grace = Span(hs.gracePeriodProgramTestRefused, Day), Refused_Program_Test_Applied = hs.vioProgramTestRefusedCountToOverall,
                    Failed_Program_Test_Vio_OnOff = hs.maxVioProgramTestFailed != Off, Failed_Program_Test_Vio = hs.maxVioProgramTestFailed, Failed_Program_Test_Grace = Span(hs.gracePeriodProgramTestFailed, Day), Failed_Program_Test_Applied = hs.vioProgramTestFailedCountToOverall,
                    Refused_Random_Test_Vio_OnOff = hs.maxVioRandomTestRefused != Off, Refused_Random_Test_Vio = hs.maxVioRandomTestRefused, Refused_Random_Test_Grace = Span(hs.gracePeriodRandomTestRefused, Day), Refused_Random_Test_Applied = hs.vioRandomTestRefusedCountToOverall,
                    Failed_Random_Test_Vio_OnOff = hs.maxVioRandomTestFailed != Off, Failed_Random_Test_Vio = hs.maxVioRandomTestFailed, Failed_Random_Test_Grace = Span(hs.gracePeriodRandomTestFailed, Day), Failed_Random_Test_Applied = hs.vioRandomTestFailedCountToOverall,
                    Retest_EngineOff_OnOff = hs.maxVioRrtEngineOff != Off, Retest_EngineOff_Vio = hs.maxVioRrtEngineOff, Retest_EngineOff_Grace = Span(hs.gracePeriodRrtEngineOff, Day), Retest_EngineOff_Applied = hs.vioRrtEngineOffCountToOverall,
                    Timed_Fail_OnOff = hs.maxVioTimedFail != Off, Timed_Fail_Violations = hs.maxVioTimedFail, Timed_Fail_Grace = Span(hs.gracePeriodTimedFail, Day), Timed_Fail_Applied = hs.vioTimedFailCountToOverall,
                    Timed_High_Brac_OnOff = hs.maxVioTimedHighBracFail != Off, Timed_High_Brac_Violations = hs.maxVioTimedHighBracFail, Timed_High_Brac_Grace = Span(hs.gracePeriodTimedHighBracFail, Day), Timed_High_Brac_Applied = hs.vioTimedHighBracFailCountToOverall,
                    Grace_Period_Before_Serv = Span(hs.periodServiceReminder, Day), Grace_Period_After_Serv = Span(hs.gracePeriodServiceDate, Day),
                    Grace_Period_After_Device_Mal = Span(hs.gracePeriodFailure, Day), Grace_Period_After_Event_Log_Full = Span(hs.gracePeriodEventLogFull, Day),
                    Retest_Violation_EngineOff = hs.rrtEngineOffViolation, BrAC_Fail_Horn_Enable = hs.bracFailHornEnable, Brac_Fail_Engine_Off_Horn_Off = hs.bracFailEngineOffHornOff,
                    Count_Aborts_As_Attempts = hs.countAbortsAsAttempts, Lockout_After_Retest_Enable = hs.lockoutAfterRetestEnabled, No_ReAttempts_Until_Retest = hs.noReattemptsUntilRetest,
                    Speaker = hs.audioLevel != 0, MaxHandsetDisconnectTime = (int)hs.maxHandsetDisconnectTime }
            };
        }

        /// <summary>A period the unit keeps as days, hours, minutes and seconds, in units of iSeconds seconds.</summary>
        private static int Span(DateTime250 d, int iSeconds)
        {
            // The four fields make a TimeSpan whose seconds are divided by iSeconds and rounded.
            // For example, 1 day 2 hours with 60 gives 1560 minutes. With Day, 36 hours is 1.5 and
            // rounds to 2, while 12 hours is 0.5 and rounds to 0 (halves go to even).
            return (int)Math.Round(new TimeSpan(d.day, d.hour, d.minute, d.second).TotalSeconds / iSeconds);
        }

        public override bool UploadClientOptions(cClientOptionDR oClientOptions)
        {
            // Client and device uploads share UploadOptions; the side not supplied is passed as
            // null.
            return UploadOptions(oClientOptions, null);
        }

        public override bool UploadDeviceOptions(cDeviceOptionDR oDeviceOptions = null)
        {
            return UploadOptions(null, oDeviceOptions);
        }

        /// <summary>Builds the unit's options from its own option set with the client / device options over it, and writes them.</summary>
        private bool UploadOptions(cClientOptionDR oClient, cDeviceOptionDR oDevice)
        {
            // The current handset options, camera options (through the handset) and engineering
            // block are read first. Missing handset options or engineering fail the upload before
            // anything is written; camera options may be null.
            HandsetOptions hs = m_oDevice.GetHandsetOptions();
            CameraOptions cam = m_oDevice.GetCameraOptions(L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE);
            Engineering eng = m_oDevice.GetHandsetEngineering();
            if (hs == null || eng == null)
                return false;
            // The MMU block starts fresh. PAMv3 options are read only from a unit with a sampler
            // board.
            MmuOptions mmu = new MmuOptions();
            PamV3Options pam = SamplerBoardConnected ? m_oDevice.GetPAMV3Options(L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE) : null;
            // The handset's stored vehicle is kept; only when it is zero does the handler's
            // VehicleID take its place.
            long vehicle = hs.vehicleId != 0 ? (long)hs.vehicleId : VehicleID;
            SortedDictionary<string, object> dict = GetOptionsDictionaryFromOptions(hs, cam, eng);
            // With ref mmu this resolves to the MmuOptions overload. A false result stops the
            // upload before any write.
            if (!buildOptions(ref hs, ref cam, ref eng, ref mmu, hs.L250_systemType, hs.jurisdictionId, vehicle, oClient, oDevice, null, dict))
                return false;
            // Progress goes to 50% before the write and 100% after it, whether or not the write
            // succeeded.
            OnOptionsUploadCount(new OptionsUploadArgs { iPercentComplete = 50 });
            bool ok = SetAllOptions(ref hs, ref cam, ref eng, ref pam);
            OnOptionsUploadCount(new OptionsUploadArgs { iPercentComplete = 100 });
            return ok;
        }

        public override SortedDictionary<string, object> GetDeviceOptions()
        {
            return GetOptionsDictionary();
        }

        /// <summary>The PAMv3 block gets the same options, DST and test times as the PAMv2 build gives the handset.</summary>
        private bool buildOptions(ref HandsetOptions hsOptions, ref CameraOptions camOptions, ref Engineering engOptions, ref PamV3Options pamV3Options, SystemType sysType, int jurID, long lVehicleID, cClientOptionDR oldClientOptions, cDeviceOptionDR oldDeviceOptions, List<cProgramTestTime> oTestTimes, SortedDictionary<string, object> OptionsDict = null)
        {
            // The handset, camera and engineering options are built first through the MmuOptions
            // overload into a scratch MMU block, whose test times and port are copied below.
            MmuOptions mmu = new MmuOptions();
            if (!buildOptions(ref hsOptions, ref camOptions, ref engOptions, ref mmu, sysType, jurID, lVehicleID, oldClientOptions, oldDeviceOptions, oTestTimes, OptionsDict))
                return false;
            // With no PAMv3 block to fill, the result of the plain build stands.
            if (pamV3Options == null)
                return true;
            // The given dictionary is used, or when it is null, every option stored for the
            // current option ID and client location, applied onto the existing PAMv3 block.
            pamV3Options = DeviceOptionsFromDictionary(OptionsDict ?? UnifiedLocalRepository.Options.GetAllOptions(UnifiedOptionId, ClientLocationId), pamV3Options);
            pamV3Options.programTests = mmu.programTests;
            pamV3Options.randomTests = mmu.randomTests;
            pamV3Options.serverPort = mmu.serverPort;
            // Vehicle, jurisdiction, time zone, DST, hum, breath volume and override come from the
            // handset options just built, so the two blocks agree.
            pamV3Options.vehicleId = hsOptions.vehicleId;
            pamV3Options.jurisdictionId = hsOptions.jurisdictionId;
            pamV3Options.timeZone = hsOptions.timeZone;
            pamV3Options.dstEnabled = hsOptions.dstEnabled;
            pamV3Options.dstStartCurrent = hsOptions.dstStartCurrent;
            pamV3Options.dstEndCurrent = hsOptions.dstEndCurrent;
            pamV3Options.dstStartNext = hsOptions.dstStartNext;
            pamV3Options.dstEndNext = hsOptions.dstEndNext;
            pamV3Options.humEnabled = hsOptions.humEnabled;
            pamV3Options.minBreathSampleVolume = hsOptions.minBreathSampleVolume;
            pamV3Options.overrideBypassSetting = hsOptions.overrideBypassSetting;
            return true;
        }
        #endregion

        #region Self test
        /// <summary>True when no connected part reports a failure; the failures found are listed in aErrors.</summary>
        public override bool SelfTest(bool bShowStatus = true, List<string> aErrors = null)
        {
            List<string> errors = new List<string>();
            // An MMU's sampler board is its test device (it has no handset).
            HandsetStatus hs = SamplerBoardConnected ? m_oDevice.GetPamv3SamplerStatus(true) : m_oDevice.GetHandsetStatus(true);
            // A missing reply from a present handset or sampler is one error. A reply reporting a
            // failure is another. With neither part present and no reply, nothing is added.
            if ((HandsetConnected || SamplerBoardConnected) && hs == null)
                errors.Add("Handset did not report its status.");
            else if (hs != null && hs.failurePresent)
                errors.Add("Handset failure present.");
            if (RelayConnected)
            {
                RelayStatus rs = m_oDevice.GetRelayStatus(true);
                // For the relay and camera, a missing status counts the same as a reported
                // failure.
                if (rs == null || rs.failurePresent)
                    errors.Add("Relay failure present.");
            }
            if (CameraConnected)
            {
                CameraStatus cs = m_oDevice.GetCameraStatus(true);
                if (cs == null || cs.failurePresent)
                    errors.Add("Camera failure present.");
            }
            // Errors are appended only when the caller passed a list; the result does not depend
            // on it.
            aErrors?.AddRange(errors);
            if (bShowStatus)
                DeviceStatus(errors.Count == 0 ? "Self test passed." : "Self test failed: " + string.Join(" ", errors));
            return errors.Count == 0;
        }
        #endregion

        #region Firmware
        /// <summary>
        /// Brings each connected part (handset, relay, camera) to the repository's revision for it: a part whose
        /// version differs from the newest revision (or one marked ForceUpdate) is updated from its file.
        /// </summary>
        public override eFirmwareUpdateResult CheckForFirmwareUpdateFromRepository(FirmwareRevisionRepository oRepository)
        {
            // A null repository returns None before the handler's repository is replaced.
            if (oRepository == null)
                return eFirmwareUpdateResult.None;
            SetFirmwareRepository(oRepository);
            bool any = false, failed = false, handset = false;
            // The parts are checked in a fixed order: handset, relay, then camera. A failure on
            // one does not stop the others.
            foreach (UnitTypeID unit in new[] { UnitTypeID.Handset, UnitTypeID.Relay, UnitTypeID.Camera })
            {
                FirmwareRevisionItem item = NewestRevision(unit);
                int current = unit == UnitTypeID.Handset ? HandsetFirmwareVersion : unit == UnitTypeID.Relay ? RelayFirmwareVersion : CameraFirmwareversion;
                bool connected = unit == UnitTypeID.Handset ? HandsetConnected : unit == UnitTypeID.Relay ? RelayConnected : CameraConnected;
                // The part's integer version is compared as text with the revision's
                // DeviceDisplayDescription: 1070 matches "1070", and a match is skipped. Absent
                // parts and missing revisions are also skipped.
                if (!connected || item == null || item.DeviceDisplayDescription == current.ToString())
                    continue;
                // Any is set once an update is attempted; a handset counts toward reconnect only
                // when its update succeeds.
                any = true;
                if (UpdatePart(unit, item))
                    handset |= unit == UnitTypeID.Handset;
                else
                    failed = true;
            }
            // The outcomes rank as follows: nothing attempted gives NoUpdatesFound, any failed
            // part gives Failed even if the handset succeeded, an updated handset gives
            // aReconnectNeeded, and otherwise Success.
            if (!any)
                return eFirmwareUpdateResult.NoUpdatesFound;
            if (failed)
                return eFirmwareUpdateResult.Failed;
            return handset ? eFirmwareUpdateResult.aReconnectNeeded : eFirmwareUpdateResult.Success;
        }

        /// <summary>Writes the repository's newest firmware into the part whatever it runs now.</summary>
        public override bool ForceFWUpdate(UnitTypeID unitType)
        {
            FirmwareRevisionItem item = NewestRevision(unitType);
            // No revision, including no repository, gives false without touching the part.
            return item != null && UpdatePart(unitType, item);
        }

        /// <summary>Updates the part to the newest repository firmware of the given major version (version / 10).</summary>
        private eFirmwareUpdateResult CheckForFirmwareUpdateHelper(int iUnitTypeID, L250.DeviceInfo info, string sMessage, int iMajorVersion)
        {
            // Only revisions with a numeric description in the same tens band match: 1073 / 10 =
            // 107, so major 107 takes 1070 to 1079 and the highest wins. int.Parse cannot throw
            // here because the filter has already parsed the value.
            FirmwareRevisionItem item = m_oFirmwareRepository?.FirmwareRevisionItems
                .Where(x => x.UnitTypeID == iUnitTypeID && int.TryParse(x.DeviceDisplayDescription, out int v) && v / 10 == iMajorVersion)
                .OrderByDescending(x => int.Parse(x.DeviceDisplayDescription))
                .FirstOrDefault();
            // No match, including a null repository, throws instead of returning a result.
            if (item == null)
                throw new InvalidOperationException("No firmware of major version " + iMajorVersion + " for unit type " + iUnitTypeID);
            DeviceStatus(sMessage);
            // The integer type is mapped back to a part through RelayUnitType and CameraUnitType;
            // anything else is treated as the handset.
            UnitTypeID unit = iUnitTypeID == (int)RelayUnitType ? UnitTypeID.Relay : iUnitTypeID == (int)CameraUnitType ? UnitTypeID.Camera : UnitTypeID.Handset;
            return UpdatePart(unit, item) ? eFirmwareUpdateResult.Success : eFirmwareUpdateResult.Failed;
        }

        private FirmwareRevisionItem NewestRevision(UnitTypeID unit)
        {
            // The part is turned into the repository's type ID, with the handset as the fallback.
            UnitTypeID typeID = unit == UnitTypeID.Relay ? RelayUnitType : unit == UnitTypeID.Camera ? CameraUnitType : HandsetUnitType;
            return m_oFirmwareRepository?.FirmwareRevisionItems
                .Where(x => x.UnitTypeID == (int)typeID)
                .OrderByDescending(x => x.ForceUpdate)
                .ThenByDescending(x => { int v; return int.TryParse(x.DeviceDisplayDescription, out v) ? v : 0; })
                .FirstOrDefault();
        }

        private bool UpdatePart(UnitTypeID unit, FirmwareRevisionItem item)
        {
            // The file is looked up under the firmware folder in the settings, or relative to the
            // working directory when that setting is null.
            string path = Path.Combine(m_oClientData?.SettingsGeneral?.FirmwareDirAppData ?? "", item.FileName ?? "");
            bool ok = UpdatePartFromFile(unit, path, item.DeviceDisplayDescription);
            // The version-read event is raised only on success and always carries the handset's
            // serial, even for a relay or camera update.
            if (ok)
                OnFirmwareVersionRead(new FirmwareVersionReadArgs { UnitID = (int)unit, Serial = HandsetSerialNumber, FirmwareRevisionID = item.FirmwareRevisionID });
            return ok;
        }

        /// <summary>
        /// Each direct update requires the part to be connected and shows the file name as its
        /// label. A null path fails inside UpdatePartFromFile.
        /// </summary>
        public override bool UpdateHandsetFirmware(string sFile) { return HandsetConnected && UpdatePartFromFile(UnitTypeID.Handset, sFile, Path.GetFileName(sFile ?? "")); }
        public override bool UpdateRelayFirmware(string sFile) { return RelayConnected && UpdatePartFromFile(UnitTypeID.Relay, sFile, Path.GetFileName(sFile ?? "")); }
        public override bool UpdateCameraFirmware(string sFile) { return CameraConnected && UpdatePartFromFile(UnitTypeID.Camera, sFile, Path.GetFileName(sFile ?? "")); }

        /// <summary>Sends the image file to the part (handset directly, relay and camera through the handset) and waits for its result.</summary>
        private bool UpdatePartFromFile(UnitTypeID unit, string path, string sLabel)
        {
            // A missing path or file is shown to the user and fails before the link is called.
            if (string.IsNullOrEmpty(path) || !File.Exists(path))
            {
                DeviceStatus("Firmware file not found: " + path);
                return false;
            }
            // The whole image is read into memory and passed by ref to the start call.
            byte[] image = File.ReadAllBytes(path);
            L250.FwUploadResults? result = null;
            // The handset reports through FwUploadResult with progress events. The relay and
            // camera report only through RemoteFwUploadResult, so they raise no percentage events.
            L250.FwUploadResultHandler resultCB = (s, e) => result = e.result;
            L250.FwUpdateProgressUpdate progCB = (s, e) => OnFirmwareUpdateCount(new FirmwareUpdateArgs { iPercentComplete = e.ProgressPercentage });
            L250.RemoteFwUploadResultHandler remoteCB = (s, e) => result = e.result;
            int started;
            DeviceStatus("Updating " + unit + " firmware to " + sLabel + "...");
            if (unit == UnitTypeID.Handset)
            {
                m_oDevice.FwUploadResult += resultCB;
                m_oDevice.FwUpdateProgress += progCB;
                started = m_oDevice.StartFirmwareUpload(L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, ref image);
            }
            else
            {
                m_oDevice.RemoteFwUploadResult += remoteCB;
                started = m_oDevice.StartRemoteFirmwareUpload(unit == UnitTypeID.Relay ? L250_DLL.Protocol.DeviceType.PRO_FC250_RELAY_DEVICE : L250_DLL.Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE, ref image);
            }
            // A failed start skips the wait. A timeout or a cancel gives false, and only SUCCESS
            // counts as a completed update.
            bool ok = started > 0 && WaitFor(() => result.HasValue) && result == L250.FwUploadResults.SUCCESS;
            // All three handlers are detached, whichever path attached them.
            m_oDevice.FwUploadResult -= resultCB;
            m_oDevice.FwUpdateProgress -= progCB;
            m_oDevice.RemoteFwUploadResult -= remoteCB;
            // The outcome is shown for every attempt that reached the link.
            DeviceStatus(unit + " firmware update " + (ok ? "complete." : "failed."));
            return ok;
        }
        #endregion
    }

    /// <summary>The link log's line encoding: lines are kept encrypted with the program's key (PlusCommon.cCrypt).</summary>
    internal static class LLFEncode
    {
        /// <summary>
        /// Each line is encrypted on its own, with cCrypt.Encrypt.
        /// </summary>
        public static string Encode(string sLine, string sKeyName)
        {
            return cCrypt.Encrypt(sLine);
        }
    }
}
