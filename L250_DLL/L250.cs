/*
 * Wraps an FTDI-connected device link in one class that raises events to its host, keeps the
 * latest record received for each packet type, and answers status and state queries from those
 * records. Each event has a protected raise helper that calls the subscribers with this object as
 * sender. The fields hold the per-device info objects, the threads and timers, and state for
 * firmware, bootloader, remote firmware and wave-file uploads driven by BackgroundWorkers. They
 * also hold image and event-log download state and the cached protocol records. Status getters can
 * first wait for, or ask the device for, a fresh packet, then return a new object built from the
 * cached record. The handset-state queries read the PAM V3 sampler's status instead of the
 * handset's whenever pamV3SamplerInfo reports it connected.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Timers;
namespace L250_DLL
{
    public partial class L250
    {
        #region EVENTS
        public event WriteLLFHandler WriteLLF;

        /// <summary>
        /// Puts "L250_DLL - " in front of the message before raising, so log lines from this
        /// library can be told apart. The args object itself is changed, so raising the same
        /// instance twice adds the prefix twice.
        /// </summary>
        protected void OnWriteLLF(WriteLLFArgs e)
        {
            e.sMessage = "L250_DLL - " + e.sMessage;
            // The delegate is copied to a local before the null test. If the last subscriber
            // detaches between the test and the call, the local still holds the old list, so the
            // invoke cannot hit null. Every raise helper below follows the same pattern.
            WriteLLFHandler handler = WriteLLF;
            if (handler != null) handler(this, e);
        }

        public event LogDownloadResultHandler LogDownloadResult;

        protected void OnLogDownloadResult(LogDownloadArgs e)
        {
            LogDownloadResultHandler handler = LogDownloadResult;
            if (handler != null) handler(this, e);
        }

        public event ClientImageReadyHandler ClientImageReady;

        protected void OnClientImageReady(EventArgs e)
        {
            ClientImageReadyHandler handler = ClientImageReady;
            if (handler != null) handler(this, e);
        }

        public event FwUploadResultHandler FwUploadResult;

        protected void OnFwUploadResult(FwUploadArgs e)
        {
            FwUploadResultHandler handler = FwUploadResult;
            if (handler != null) handler(this, e);
        }

        public event BootUploadResultHandler BootUploadResult;

        protected void OnBootUploadResult(BootUploadArgs e)
        {
            BootUploadResultHandler handler = BootUploadResult;
            if (handler != null) handler(this, e);
        }

        public event RemoteFwUploadResultHandler RemoteFwUploadResult;

        protected void OnRemoteFwUploadResult(FwUploadArgs e)
        {
            RemoteFwUploadResultHandler handler = RemoteFwUploadResult;
            if (handler != null) handler(this, e);
        }

        public event WaveFileUploadResultHandler WaveFileUploadResult;

        protected void OnWaveFileUploadResult(WaveFileUploadArgs e)
        {
            WaveFileUploadResultHandler handler = WaveFileUploadResult;
            if (handler != null) handler(this, e);
        }

        public event CalBlowGasHandler CalBlowGas;

        protected void OnCalBlowGas(CalBlowDryGasArgs e)
        {
            CalBlowGasHandler handler = CalBlowGas;
            if (handler != null) handler(this, e);
        }

        public event CalBlowCompleteHandler CalBlowComplete;

        protected void OnCalBlowComplete(CalBlowCompleteArgs e)
        {
            CalBlowCompleteHandler handler = CalBlowComplete;
            if (handler != null) handler(this, e);
        }

        public event CalibrationCompleteHandler CalibrationComplete;

        protected void OnCalibrationComplete(CalibrationCompleteArgs e)
        {
            CalibrationCompleteHandler handler = CalibrationComplete;
            if (handler != null) handler(this, e);
        }

        public event CalTimeUntilTestHandler CalTimeUntilTest;

        protected void OnCalTimeUntilTest(CalTimeUntilTestArgs e)
        {
            CalTimeUntilTestHandler handler = CalTimeUntilTest;
            if (handler != null) handler(this, e);
        }

        public event LogDownloadProgressUpdate LogDownloadProgress;

        /// <summary>
        /// The signature matches ProgressChangedEventHandler, so it can be attached straight to a
        /// BackgroundWorker's ProgressChanged. The incoming sender is dropped and this object is
        /// passed instead, so subscribers always see the L250 as the source. The four progress
        /// helpers below work the same way.
        /// </summary>
        protected void OnLogDownloadProgress(object sender, System.ComponentModel.ProgressChangedEventArgs e)
        {
            LogDownloadProgressUpdate handler = LogDownloadProgress;
            if (handler != null) handler(this, e);
        }

        public event BootUpdateProgressUpdate BootUpdateProgress;

        protected void OnBootUpdateProgress(object sender, System.ComponentModel.ProgressChangedEventArgs e)
        {
            BootUpdateProgressUpdate handler = BootUpdateProgress;
            if (handler != null) handler(this, e);
        }

        public event FwUpdateProgressUpdate FwUpdateProgress;

        protected void OnFwUpdateProgress(object sender, System.ComponentModel.ProgressChangedEventArgs e)
        {
            FwUpdateProgressUpdate handler = FwUpdateProgress;
            if (handler != null) handler(this, e);
        }

        public event RemoteFwUploadProgressUpdate RemoteFwUploadProgress;

        protected void OnRemoteFwUploadProgress(object sender, System.ComponentModel.ProgressChangedEventArgs e)
        {
            RemoteFwUploadProgressUpdate handler = RemoteFwUploadProgress;
            if (handler != null) handler(this, e);
        }

        public event WaveFileUploadProgressUpdate WaveFileUploadProgress;

        protected void OnWaveFileUploadProgress(object sender, System.ComponentModel.ProgressChangedEventArgs e)
        {
            WaveFileUploadProgressUpdate handler = WaveFileUploadProgress;
            if (handler != null) handler(this, e);
        }

        public event RawDataReceivedHandler RawDataReceived;

        /// <summary>
        /// Forwards the buffer, the count and the rx flag unchanged, with this object as sender.
        /// </summary>
        protected void OnRawDataReceived(byte[] data, int length, bool rx)
        {
            RawDataReceivedHandler handler = RawDataReceived;
            if (handler != null) handler(this, data, length, rx);
        }

        /// <summary>
        /// Subscribed to m_pktMonitor.DesiredPacketRx in the constructor. Setting the
        /// AutoResetEvent releases one waiting thread, and the event then drops back to unsignaled
        /// on its own.
        /// </summary>
        private void DesiredPacketRxHandler(object sender, RecievePacketMonitor.PacketRxArgs e)
        {
            m_desiredPktRx.Set();
        }


        #endregion

        #region Properties
        /// <summary>
        /// Auto-property, false until a caller sets it.
        /// </summary>
        public bool RawDataEnabled { get; set; }
        #endregion

        #region Device Info
        /// <summary>
        /// Filled once in the constructor from the executing assembly and a fixed protocol string.
        /// </summary>
        public string version;
        public DateTime buildDate;
        public string targetProtocolVersion;

        /// <summary>
        /// One DeviceInfo per device kind, all created in the constructor.
        /// pamV3SamplerInfo.isConnected decides whether the handset-state queries read the
        /// handset's or the sampler's cached status.
        /// </summary>
        public DeviceInfo handsetInfo;
        public DeviceInfo relayInfo;
        public DeviceInfo cameraInfo;
        public DeviceInfo rtuInfo;
        public DeviceInfo pamV3SamplerInfo;
        public DeviceInfo pamV3ControllerInfo;
        public DeviceInfo cellAppInfo;
        public DeviceInfo vmsInfo;
        public DeviceInfo isamInfo;

        public PacketStats packetStats;
        #endregion

        #region Threads
        Thread m_thrdReadData = null;
        Thread m_thrdPcMaster = null;
        EventWaitHandle ftdiHandler = null;

        System.Timers.Timer connectingTimer = null;
        System.Timers.Timer holdOffMastering = null;
        System.Timers.Timer disconnectCheck = null;
        System.Timers.Timer keepAliveTimer = null;

        #endregion


        #region Instances

        /// <summary>
        /// Each L250 instance owns its own FTDI device object, created with the instance.
        /// </summary>
        FTD2XX_NET.FTDI m_ftdiDevice = new FTD2XX_NET.FTDI();
        bool m_ftdiConnected = false;

        private const int DATA_BUFFER_SIZE = 10000;

        /// <summary>
        /// Private and readonly, so only code in this class can lock on it, and the lock object
        /// cannot be swapped while a lock is held.
        /// </summary>
        private readonly object _writeLock = new object();

        private bool m_forceShutdown;
        private bool m_continueProcessing;
        private bool m_deviceDetected = false;
        private bool m_continueMaster = false;
        private bool m_holdOffMastering;
        private Queue<Protocol.GenericPkt> m_outBoundPackets = new Queue<Protocol.GenericPkt>();

        /// <summary>
        /// Records which packet types have arrived. The status getters ask it through
        /// DesiredPacketRecieved before handing out a cached record, and its DesiredPacketRx event
        /// is wired to DesiredPacketRxHandler in the constructor.
        /// </summary>
        private RecievePacketMonitor m_pktMonitor = new RecievePacketMonitor();
        /// <summary>
        /// Starts unsignaled. DesiredPacketRxHandler is what signals it.
        /// </summary>
        private AutoResetEvent m_desiredPktRx = new AutoResetEvent(false);
        private AutoResetEvent m_vmsPacketQueuedEvent = new AutoResetEvent(false);

        /// <summary>
        /// The firmware, bootloader, remote firmware and wave-file groups below share one shape: a
        /// BackgroundWorker, a target device, the data to send (plus a start address for the binary
        /// images) and a progress count.
        /// </summary>
        private System.ComponentModel.BackgroundWorker bwFwUpdate = null;
        private Protocol.DeviceType m_fwUpdateDevice;
        private byte[] m_binaryImage = null;
        private uint m_binaryStartAddress = 0;
        private int m_fwUpdateProgress = 0;

        private System.ComponentModel.BackgroundWorker bwBootUpdate = null;
        private Protocol.DeviceType m_bootUpdateDevice;
        private byte[] m_bootBinaryImage = null;
        private uint m_bootBinaryStartAddress = 0;
        private int m_bootUpdateProgress = 0;

        private System.ComponentModel.BackgroundWorker bwRemoteFwUpload = null;
        private Protocol.DeviceType m_remoteFwUploadDevice;
        private byte[] m_remoteBinaryImage = null;
        private uint m_remoteBinaryStartAddress = 0;
        private int m_RemotefwUploadProgress = 0;

        private System.ComponentModel.BackgroundWorker bwWaveFileUpload = null;
        private byte[] m_waveFile = null;
        private int m_waveFileUploadProgress = 0;
        private string m_waveFileName;
        private Protocol.DeviceType m_waveFileUploadDevice;

        /// <summary>
        /// Images collected during a photo download, plus a temporary image, its index and counters
        /// for images received against images requested.
        /// </summary>
        private List<Image250> m_imageList = new List<Image250>();
        private int m_tempImageIndex;
        private Image250 m_tempImage;
        private int m_numImageRx;
        private int m_numImagesRequested;
        private bool m_cancelPhotoDownload;
        private bool m_streamClientImage;
        private bool m_downloadingClientImage;
        private bool m_ackEachPacket;

        private Protocol.DeviceType m_lastPhotoDevice;
        private bool m_downloadingPhotoLog;
        private int m_imagePktCount;
        private ushort m_photoStartIndex;


        /// <summary>
        /// Event-log download state: the worker, the collected events, counts received and
        /// requested, an in-progress flag and the target device.
        /// </summary>
        private System.ComponentModel.BackgroundWorker bwLogDownloadMonitor = null;
        private List<Protocol.Event> m_eventList = new List<Protocol.Event>();
        private int m_numEventsRx;
        private int m_numEventsRequested;
        private bool m_downloadingEventLog;
        private Protocol.DeviceType m_logTargetDevice;

        /// <summary>
        /// GetPamv3SamplerStatus reads m_comparePkt's preamble source device right after
        /// WaitForRxPacket succeeds, to see which device sent the MMU status packet.
        /// </summary>
        private Protocol.GenericPkt m_rxPkt = new Protocol.GenericPkt();
        private Protocol.GenericPkt m_buildPkt = new Protocol.GenericPkt();
        private Protocol.GenericPkt m_comparePkt = new Protocol.GenericPkt();

        /// <summary>
        /// The latest decoded record for each packet type. The status getters return a new object
        /// built from these, not the cached instance itself.
        /// </summary>
        private Protocol.HandsetStatus m_HandsetStatus = new Protocol.HandsetStatus();
        private Protocol.RelayStatus m_RelayStatus = new Protocol.RelayStatus();
        private Protocol.CameraStatus m_CameraStatus = new Protocol.CameraStatus();
        private Protocol.RtuStatus m_RtuStatus = new Protocol.RtuStatus();
        private Protocol.PamV3ControllerStatus m_PamV3ControllerStatus = new Protocol.PamV3ControllerStatus();
        private Protocol.PamV3SamplerStatus m_PamV3SamplerStatus = new Protocol.PamV3SamplerStatus();
        private Protocol.CellAppStatus m_CellAppStatus = new Protocol.CellAppStatus();
        private Protocol.HandsetOptions m_HsOptions = new Protocol.HandsetOptions();
        private Protocol.CameraOptions m_CamOptions = new Protocol.CameraOptions();
        private Protocol.MmuOptions m_PamV2Options = new Protocol.MmuOptions();
        private Protocol.PamV3Options m_PamV3Options = new Protocol.PamV3Options();
        private Protocol.BinaryImage m_BinaryImage = new Protocol.BinaryImage();
        private Protocol.Dates m_Dates = new Protocol.Dates();
        private Protocol.FcAnalysis m_FcAnalysis = new Protocol.FcAnalysis();
        private Protocol.Blow m_Blow = new Protocol.Blow();
        private Protocol.Calibration m_Calibration = new Protocol.Calibration();
        private Protocol.FlexField m_FlexField = new Protocol.FlexField();
        private Protocol.Engineering m_Engineering = new Protocol.Engineering();
        private Protocol.ServiceProvider m_ServiceProvider = new Protocol.ServiceProvider();
        private Protocol.User m_UserInfo = new Protocol.User();
        private Protocol.BootStatus m_RelayBootStatus = new Protocol.BootStatus();
        private Protocol.BootStatus m_HandsetBootStatus = new Protocol.BootStatus();
        private Protocol.BootStatus m_CameraBootStatus = new Protocol.BootStatus();
        private Protocol.BootStatus m_RtuBootStatus = new Protocol.BootStatus();
        private Protocol.BootStatus m_PamV3ControllerBootStatus = new Protocol.BootStatus();
        private Protocol.BootStatus m_PamV3SamplerBootStatus = new Protocol.BootStatus();
        /// <summary>
        /// Unlike its neighbours this field is not initialised, so it stays null until something
        /// assigns it.
        /// </summary>
        private Protocol.ImageData m_ImageData;
        private Protocol.CommandPacket m_CommandIn = new Protocol.CommandPacket();
        private Protocol.AppDescriptor m_AppDescriptor = new Protocol.AppDescriptor();

        private Protocol.VmsHello m_VmsHello = new Protocol.VmsHello();
        private Protocol.VmsStatus m_VmsStatus = new Protocol.VmsStatus();
        private Protocol.VmsUnitInfo m_VmsUnitInfo = new Protocol.VmsUnitInfo();
        private Protocol.VmsOverrideLimits m_VmsOverrideLimits = new Protocol.VmsOverrideLimits();
        private Protocol.VmsConfiguration m_VmsConfiguration = new Protocol.VmsConfiguration();
        private Protocol.VmsCalibrationStatus m_VmsCalibrationStatus = new Protocol.VmsCalibrationStatus();

        private Protocol.IsamStatus m_IsamStatus = new Protocol.IsamStatus();
        private Protocol.IsamConfiguration m_IsamConfig = new Protocol.IsamConfiguration();
        private Protocol.IsamServiceInfo m_IsamServiceInfo = new Protocol.IsamServiceInfo();
        private Protocol.IsamServiceInfo_Legacy m_IsamServiceInfo_Legacy = new Protocol.IsamServiceInfo_Legacy();
        private Protocol.IsamServerConfig m_IsamServerConfig = new Protocol.IsamServerConfig();
        private Protocol.IsamUnitInfo m_IsamUnitInfo = new Protocol.IsamUnitInfo();

        private Thread m_thrdCalibration = null;
        private AlcoholType m_alcTypeCurrentTest;
        private TestType m_testTypeCurrentTest;

        /// <summary>
        /// The flag starts false and the three pre-service snapshots start null.
        /// </summary>
        private bool m_ServiceVarsSet = false;
        private Protocol.HandsetOptions m_PreServiceHsOptions = null;
        private Protocol.Engineering m_PreServiceEngineering = null;
        private Protocol.PamV3Options m_PreServicePAMV3Options = null;
        #endregion

        /// <summary>
        /// Starts at DEBUG for every new instance.
        /// </summary>
        private LogLevel m_logLevel = LogLevel.DEBUG;

        #region Constants

        /// <summary>
        /// Version thresholds held as ushort. Several share the value 1070, and
        /// MAX_HS_VERSION_PAMV2_SUPPORT sets an upper bound rather than a lower one.
        /// </summary>
        private const ushort MIN_HS_VERSION_NO_IMAGE_ACK = 1056;
        private const ushort MIN_HS_VERSION_MMU_SUPPORT = 1070;
        private const ushort MIN_HS_VERSION_PAMV2_SUPPORT = 1070;
        private const ushort MAX_HS_VERSION_PAMV2_SUPPORT = 11181;
        private const ushort MIN_VER_ACK_COMMANDS = 1070;
        private const ushort MIN_HS_VER_COMMAND_GAS = 1070;
        private const ushort MIN_HS_VER_REMOTE_FW = 1070;
        private const ushort MIN_VER_BOOT_ACK_COMMANDS = 2000;
        private const ushort MIN_VER_BOOT_1070_SUPPORT = 2000;
        private const ushort MIN_VER_CAM_WAVE_UPLOAD = 1100;
        private const ushort MIN_VER_HS_WARMUP_COMMAND = 1110;
        private const ushort MIN_VER_HS_SERVICE_GRACE_PROTECT = 1115;
        private const ushort MIN_VER_V3SAMP_SERVICE_GRACE_PROTECT = 1000;

        // Memory map constants
        private const uint HANDSET_START_APPLICATION = 0x00010000;
        /// <summary>
        /// Application slot starts, with A and B images per device. For the relay, B sits 0x30000
        /// above A (0x40000 - 0x10000). The handset and relay applications start at 0x10000, one
        /// past the bootloader end of 0xFFFF.
        /// </summary>
        private const uint RELAY_START_APPLICATION_A = 0x00010000;
        private const uint CAMERA_START_APPLICATION_A = 0x08020000;
        private const uint MMU_START_APPLICATION_A = 0x08008000;
        private const uint RELAY_START_APPLICATION_B = 0x00040000;
        private const uint CAMERA_START_APPLICATION_B = 0x08080000;
        private const uint MMU_START_APPLICATION_B = 0x08040000;
        /// <summary>
        /// Bootloader ranges with inclusive end addresses. Handset and relay cover 0x0000-0xFFFF
        /// (0x10000 bytes), camera covers 0x08000000-0x08007FFF (0x8000 bytes), and MMU covers
        /// 0x08000000-0x08003FFF (0x4000 bytes). MMU application A at 0x08008000 leaves a 0x4000
        /// gap above its bootloader.
        /// </summary>
        private const uint HANDSET_START_BOOTLOADER = 0x00000000;
        private const uint HANDSET_END_BOOTLOADER = 0x0000FFFF;
        private const uint RELAY_START_BOOTLOADER = 0x00000000;
        private const uint RELAY_END_BOOTLOADER = 0x0000FFFF;
        private const uint CAMERA_START_BOOTLOADER = 0x08000000;
        private const uint CAMERA_END_BOOTLOADER = 0x08007FFF;
        private const uint MMU_START_BOOTLOADER = 0x08000000;
        private const uint MMU_END_BOOTLOADER = 0x08003FFF;

        /// <summary>
        /// Each combined ID is the vendor ID in the upper 16 bits and the product ID in the lower
        /// 16: (0x0403 &lt;&lt; 16) | 0x6010 = 0x04036010, and (0x0403 &lt;&lt; 16) | 0x6001 =
        /// 0x04036001.
        /// </summary>
        private const uint FTDI_VID = 0x0403; //Vendor ID
        private const uint FTDI_FT2232D_PID = 0x6010; //UMFT Sub-System ID
        private const uint FTDI_FT232R_PID = 0x6001; //Relay and Camera Sub-System ID
        private const uint FTDI_FT2322D_ID = 0x04036010; //UMFT ID
        private const uint FTDI_FT232R_ID = 0x04036001; //Relay and Camera ID
        #endregion

        /// <summary>
        /// Kept as instance fields rather than locals, so their values carry over from one call to
        /// the next on the same object.
        /// </summary>
        Protocol.ProtocolState m_protocolState;
        ushort calculatedCrc;
        uint expectedBytes;
        uint value;
        uint blockIndex;
        byte pktNum;
        private const int VMSM_SERVICE_INFO_LEGACY_MAX_VERSION = 419;

        #region Constructor
        /// <summary>
        /// Creates every DeviceInfo and the PacketStats, so the public info fields and
        /// pamV3SamplerInfo are non-null right after construction. It also attaches the packet
        /// monitor handler once for this instance.
        /// </summary>
        public L250()
        {
            // Version.ToString() gives the dotted form of the assembly version, for example
            // 1.0.0.0.
            version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
            // The write time of the DLL file on disk, in local time, as FileInfo.LastWriteTime
            // reports it.
            buildDate = new FileInfo(Assembly.GetExecutingAssembly().Location).LastWriteTime;
            // A fixed string, not read from any device.
            targetProtocolVersion = "1.11X";

            handsetInfo = new DeviceInfo();
            relayInfo = new DeviceInfo();
            cameraInfo = new DeviceInfo();
            rtuInfo = new DeviceInfo();
            pamV3SamplerInfo = new DeviceInfo();
            pamV3ControllerInfo = new DeviceInfo();
            cellAppInfo = new DeviceInfo();
            vmsInfo = new DeviceInfo();
            isamInfo = new DeviceInfo();

            packetStats = new PacketStats();

            m_pktMonitor.DesiredPacketRx += new RecievePacketMonitor.DesiredPacketRecievedHandler(DesiredPacketRxHandler);
            m_forceShutdown = false;
        }
        #endregion

        #region Status
        /// <summary>
        /// With forceNew false, the first condition fails at once and neither call is made, so only
        /// the cache is used. With forceNew true, it first waits up to waitTime for a status packet
        /// to arrive by itself. Only if that wait fails does it send the read command, and only a
        /// command result of zero or below returns null. Then null is still returned if the monitor
        /// has never seen this packet type. Example: forceNew true, wait fails, command returns 1,
        /// monitor has the type, so a new HandsetStatus is built from m_HandsetStatus.
        /// </summary>
        public Protocol.HandsetStatus GetHandsetStatus(bool forceNew = false, int waitTime = 1800)
        {
            if (forceNew
                && !WaitForRxPacket(Protocol.PacketType.PRO_PKT_TYPE_HANDSET_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE, waitTime)
                && GetCommandedPacket(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, Protocol.Commands.PRO_CMD_READ_HANDSET_STATUS_PKT, Protocol.PacketType.PRO_PKT_TYPE_HANDSET_STATUS, 0, 0, 0) <= 0)
                return null;

            if (!m_pktMonitor.DesiredPacketRecieved(Protocol.PacketType.PRO_PKT_TYPE_HANDSET_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE))
                return null;

            return new Protocol.HandsetStatus(m_HandsetStatus);
        }

        /// <summary>
        /// Same wait-then-command-then-cache sequence as GetHandsetStatus, aimed at the relay
        /// device with the relay status read command and the relay status packet type.
        /// </summary>
        public Protocol.RelayStatus GetRelayStatus(bool forceNew = false, int waitTime = 1800)
        {
            if (forceNew
                && !WaitForRxPacket(Protocol.PacketType.PRO_PKT_TYPE_RELAY_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE, waitTime)
                && GetCommandedPacket(Protocol.DeviceType.PRO_FC250_RELAY_DEVICE, Protocol.Commands.PRO_REL_CMD_READ_RELAY_STATUS_PKT, Protocol.PacketType.PRO_PKT_TYPE_RELAY_STATUS, 0, 0, 0) <= 0)
                return null;

            if (!m_pktMonitor.DesiredPacketRecieved(Protocol.PacketType.PRO_PKT_TYPE_RELAY_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE))
                return null;

            return new Protocol.RelayStatus(m_RelayStatus);
        }

        /// <summary>
        /// Same sequence as GetHandsetStatus, for the camera device and the camera 250 status
        /// packet.
        /// </summary>
        public Protocol.CameraStatus GetCameraStatus(bool forceNew = false, int waitTime = 1800)
        {
            if (forceNew
                && !WaitForRxPacket(Protocol.PacketType.PRO_PKT_TYPE_CAMERA_250_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE, waitTime)
                && GetCommandedPacket(Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE, Protocol.Commands.PRO_CAM_CMD_READ_CAMERA_STATUS_PKT, Protocol.PacketType.PRO_PKT_TYPE_CAMERA_250_STATUS, 0, 0, 0) <= 0)
                return null;

            if (!m_pktMonitor.DesiredPacketRecieved(Protocol.PacketType.PRO_PKT_TYPE_CAMERA_250_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE))
                return null;

            return new Protocol.CameraStatus(m_CameraStatus);
        }

        /// <summary>
        /// Same sequence as GetHandsetStatus, addressed to the RTU device and checked against the
        /// RTU status packet type. The command sent is the one used for the camera status read.
        /// </summary>
        public Protocol.RtuStatus GetRtuStatus(bool forceNew = false, int waitTime = 1800)
        {
            if (forceNew
                && !WaitForRxPacket(Protocol.PacketType.PRO_PKT_TYPE_RTU_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE, waitTime)
                && GetCommandedPacket(Protocol.DeviceType.PRO_FC250_RTU_DEVICE, Protocol.Commands.PRO_CAM_CMD_READ_CAMERA_STATUS_PKT, Protocol.PacketType.PRO_PKT_TYPE_RTU_STATUS, 0, 0, 0) <= 0)
                return null;

            if (!m_pktMonitor.DesiredPacketRecieved(Protocol.PacketType.PRO_PKT_TYPE_RTU_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE))
                return null;

            return new Protocol.RtuStatus(m_RtuStatus);
        }

        /// <summary>
        /// Same sequence as GetHandsetStatus, aimed at the MMU base device and the MMU status
        /// packet type. The final monitor test is on that shared MMU status type, so a sampler
        /// packet also passes it.
        /// </summary>
        public Protocol.PamV3ControllerStatus GetPamv3ControllerStatus(bool forceNew = false, int waitTime = 1800)
        {
            if (forceNew
                && !WaitForRxPacket(Protocol.PacketType.PRO_PKT_TYPE_MMU_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE, waitTime)
                && GetCommandedPacket(Protocol.DeviceType.PRO_MMU_BASE_DEVICE, Protocol.Commands.PRO_CMD_READ_HANDSET_STATUS_PKT, Protocol.PacketType.PRO_PKT_TYPE_MMU_STATUS, 0, 0, 0) <= 0)
                return null;

            if (!m_pktMonitor.DesiredPacketRecieved(Protocol.PacketType.PRO_PKT_TYPE_MMU_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE))
                return null;

            return new Protocol.PamV3ControllerStatus(m_PamV3ControllerStatus);
        }

        /// <summary>
        /// A wait that returns a packet from another source falls through to the command sent to
        /// the sampler. The final monitor check at the end uses the shared MMU status type, so it
        /// does not confirm that a sampler record in particular has arrived.
        /// </summary>
        public Protocol.PamV3SamplerStatus GetPamv3SamplerStatus(bool forceNew = false, int waitTime = 1800)
        {
            // The MMU base reports in the same packet type: only the sampler's own status counts as new.
            if (forceNew
                && !(WaitForRxPacket(Protocol.PacketType.PRO_PKT_TYPE_MMU_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE, waitTime) && m_comparePkt.pktPreamble.sourceDevice == Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE)
                && GetCommandedPacket(Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE, Protocol.Commands.PRO_HMB_CMD_READ_STATUS_PKT, Protocol.PacketType.PRO_PKT_TYPE_MMU_STATUS, 0, 0, 0) <= 0)
                return null;

            if (!m_pktMonitor.DesiredPacketRecieved(Protocol.PacketType.PRO_PKT_TYPE_MMU_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE))
                return null;

            return new Protocol.PamV3SamplerStatus(m_PamV3SamplerStatus);
        }

        /// <summary>
        /// There is no command fallback here, so with forceNew true the only way to a result is a
        /// cell-app status packet arriving within waitTime (default 7000, longer than the others),
        /// and a failed wait returns null at once.
        /// </summary>
        public Protocol.CellAppStatus GetCellAppStatus(bool forceNew = false, int waitTime = 7000)
        {
            if (forceNew && !WaitForRxPacket(Protocol.PacketType.PRO_PKT_TYPE_CELL_APP_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE, waitTime))
                return null;

            if (!m_pktMonitor.DesiredPacketRecieved(Protocol.PacketType.PRO_PKT_TYPE_CELL_APP_STATUS, Protocol.DeviceType.PRO_NULL_DEVICE))
                return null;

            return new Protocol.CellAppStatus(m_CellAppStatus);
        }
        #endregion

        #region Handset State
        /// <summary>
        /// Works only from the cached records and sends nothing. When the sampler is connected,
        /// both the basic state and the detailed state come from the sampler record. Six basic
        /// states count as testing, but two detailed states override them. Example: basic state
        /// BLOWING with state LSA_ALCOHOL_TEST_RESULTS returns false.
        /// </summary>
        public bool HandsetIsTesting()
        {
            Protocol.HandsetStatus.HandsetBasicState basicState = m_HandsetStatus.basicState;
            Protocol.HandsetStatus.HandsetState state = m_HandsetStatus.state;
            if (pamV3SamplerInfo.isConnected)
            {
                basicState = m_PamV3SamplerStatus.basicState;
                state = m_PamV3SamplerStatus.state;
            }

            bool inTestingState;
            switch (basicState)
            {
                case Protocol.HandsetStatus.HandsetBasicState.CLEARING:
                case Protocol.HandsetStatus.HandsetBasicState.BLOWING:
                case Protocol.HandsetStatus.HandsetBasicState.WAIT_FOR_BLOW:
                case Protocol.HandsetStatus.HandsetBasicState.WAIT_FOR_PUFF:
                case Protocol.HandsetStatus.HandsetBasicState.ANALYZING:
                case Protocol.HandsetStatus.HandsetBasicState.ABORT:
                    inTestingState = true;
                    break;
                default:
                    inTestingState = false;
                    break;
            }

            if (!inTestingState)
                return false;

            return state != Protocol.HandsetStatus.HandsetState.LSA_ALCOHOL_TEST_RESULTS
                && state != Protocol.HandsetStatus.HandsetState.SERVICE_NO_BLOW_POSSIBLE;
        }

        /// <summary>
        /// Returns false only for the listed calibration, test and PBT steps and true for every
        /// other state, including ones not named here. It reads only the detailed state, so it is
        /// not the exact opposite of HandsetIsTesting. For example, ABORT_BLOWING_CAL is not
        /// listed, so this returns true.
        /// </summary>
        public bool HandsetDoneTesting()
        {
            Protocol.HandsetStatus.HandsetState state = m_HandsetStatus.state;
            if (pamV3SamplerInfo.isConnected)
                state = m_PamV3SamplerStatus.state;

            switch (state)
            {
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_CALIBRATION_WARMUP:
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_TEST_INTERVAL_CAL:
                case Protocol.HandsetStatus.HandsetState.B4_CALIBRATION_BLOW_LOW_EMI:
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_CALIBRATION_BLOW:
                case Protocol.HandsetStatus.HandsetState.BLOWING_CALIBRATION:
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_SOLENOID_CAL:
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_CAL_PEAK:
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_CAL_RESULTS:
                case Protocol.HandsetStatus.HandsetState.FIGURE_CAL_RESULTS:
                case Protocol.HandsetStatus.HandsetState.INIT_BLOW:
                case Protocol.HandsetStatus.HandsetState.INIT_TEST_CHECK_FAILS:
                case Protocol.HandsetStatus.HandsetState.INIT_TEST:
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_WARMUP:
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_BLOW:
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_TARGET_DETECT:
                case Protocol.HandsetStatus.HandsetState.BLOWING:
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_SOLENOID:
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_PEAK:
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_RESULTS:
                case Protocol.HandsetStatus.HandsetState.WAIT_FOR_SOLENOID_RELEASE:
                case Protocol.HandsetStatus.HandsetState.PBT_INIT_TEST_CHECK_FAILS:
                case Protocol.HandsetStatus.HandsetState.PBT_INIT_TEST:
                case Protocol.HandsetStatus.HandsetState.PBT_WAIT_FOR_WARMUP:
                case Protocol.HandsetStatus.HandsetState.PBT_B4_BLOW_LOW_EMI:
                case Protocol.HandsetStatus.HandsetState.PBT_WAIT_FOR_BLOW:
                case Protocol.HandsetStatus.HandsetState.PBT_BLOWING:
                case Protocol.HandsetStatus.HandsetState.PBT_WAIT_FOR_SOLENOID:
                case Protocol.HandsetStatus.HandsetState.PBT_WAIT_FOR_PEAK:
                case Protocol.HandsetStatus.HandsetState.PBT_WAIT_FOR_RESULTS:
                case Protocol.HandsetStatus.HandsetState.PBT_WAIT_FOR_SOLENOID_RELEASE:
                    return false;
                default:
                    return true;
            }
        }

        /// <summary>
        /// Covers the three blowing states: normal test, calibration and PBT.
        /// </summary>
        public bool HandsetIsBlowing()
        {
            Protocol.HandsetStatus.HandsetState state = m_HandsetStatus.state;
            if (pamV3SamplerInfo.isConnected)
                state = m_PamV3SamplerStatus.state;

            return state == Protocol.HandsetStatus.HandsetState.BLOWING
                || state == Protocol.HandsetStatus.HandsetState.BLOWING_CALIBRATION
                || state == Protocol.HandsetStatus.HandsetState.PBT_BLOWING;
        }

        /// <summary>
        /// acsmTimer is a uint. In an unchecked context the cast maps values above 2147483647 to
        /// negative numbers; for example, 4294967295 becomes -1.
        /// </summary>
        public int HandsetTimeUntilBlow()
        {
            uint timer = m_HandsetStatus.acsmTimer;
            if (pamV3SamplerInfo.isConnected)
                timer = m_PamV3SamplerStatus.acsmTimer;

            return (int)timer;
        }

        /// <summary>
        /// The three waiting-for-blow states: calibration, normal test and PBT.
        /// </summary>
        public bool HandsetWaitingForBlow()
        {
            Protocol.HandsetStatus.HandsetState state = m_HandsetStatus.state;
            if (pamV3SamplerInfo.isConnected)
                state = m_PamV3SamplerStatus.state;

            return state == Protocol.HandsetStatus.HandsetState.WAIT_FOR_CALIBRATION_BLOW
                || state == Protocol.HandsetStatus.HandsetState.WAIT_FOR_BLOW
                || state == Protocol.HandsetStatus.HandsetState.PBT_WAIT_FOR_BLOW;
        }

        /// <summary>
        /// Looks only at the detailed state. A basic state of ABORT on its own does not make this
        /// return true, while HandsetIsTesting does count that basic state as testing.
        /// </summary>
        public bool HandsetAborted()
        {
            Protocol.HandsetStatus.HandsetState state = m_HandsetStatus.state;
            if (pamV3SamplerInfo.isConnected)
                state = m_PamV3SamplerStatus.state;

            return state == Protocol.HandsetStatus.HandsetState.ABORT_BLOWING_CAL
                || state == Protocol.HandsetStatus.HandsetState.ABORT_DISP_WAIT;
        }
        #endregion
    }
}
