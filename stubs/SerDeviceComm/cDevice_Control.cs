// Stand-in for SerDeviceComm's serial link to the older interlock family (cDevice_Control over cFtdiSerialPort):
// the link reaches an in-process simulated unit that keeps what is written to it (serials, client info, options,
// clock, event log, photos, firmware). A unit is on the line only when the setting SerialDeviceSerial (appSettings
// key or environment variable SERIAL_DEVICE_SERIAL) names its handset serial (e.g. FC123456); its solution reading
// for calibrations is the setting SerialDeviceBrac.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration;
using System.Drawing;
using System.IO;
using LSA_DeviceCommon;

namespace SerDeviceComm
{
    public delegate void DeviceCountEventHandler(int iCount);
    public delegate void DeviceMessageEventHandler(string sMessage);
    public delegate void DeviceLogEventHandler(string sFile, bool bShowLastImage);
    public delegate void DeviceCalibrateResultEventHandler(float BracValue, int TestType, decimal TestTemp, bool IsPass);
    public delegate void DeviceSignalEventHandler();

    /// <summary>Monitor state of a unit (its monitor flag).</summary>
    public enum eMonitorStatus { Off = 0, On = 1 }

    /// <summary>Whether the unit's last operation was aborted.</summary>
    public enum eAbortStatus { None = 0, Aborted = 1 }

    /// <summary>The unit's failure flag.</summary>
    public enum eFailureStatus { None = 0, Failed = 1 }

    /// <summary>Helpers of the link.</summary>
    public static class cCommon
    {
        /// <summary>
        /// The serial port names of this machine (System.IO.Ports), and COM1 for the simulated unit when the setting
        /// SerialDeviceSerial names one and the machine has no ports.
        /// </summary>
        public static IEnumerable<string> GetAsimPortNames()
        {
            List<string> names = new List<string>();
            try
            {
                names.AddRange(System.IO.Ports.SerialPort.GetPortNames());
            }
            catch (Exception)
            {
                // no serial ports on this machine
            }
            if (names.Count == 0 && !string.IsNullOrEmpty(cDevice_Control.SimulatedSerial()))
                names.Add("COM1");
            return names;
        }
    }

    /// <summary>A USB serial adapter port by name (COM3, /dev/ttyUSB0 ...).</summary>
    public class cFtdiSerialPort
    {
        public string PortName { get; private set; }

        public cFtdiSerialPort(string sPortName)
        {
            PortName = sPortName;
        }
    }

    public class cDevice_Control
    {
        /// <summary>The unit on the line; it outlives the connections, as a real one does.</summary>
        private class Unit
        {
            public string Serial, RelaySerial = "", CameraSerial = "", HmbSerial = "";
            public string FirmwareVersion = "1.90", RelayVersion = "1.52", CameraVersion = "", HmbVersion = "";
            public string ClientID = "", VehicleID = "", FirstName = "", MiddleName = "", LastName = "", SuffixName = "", ProgramNumber = "", Odometer = "0";
            public int LocationID, OptionFile;
            public TimeSpan ClockOffset;
            public DateTime ServiceDate = DateTime.Today.AddDays(30), LastCalibrationDate = DateTime.MinValue;
            public cClientOptionDR ClientOptions = new BRIDEVEL_DeviceCommon.cClientOptionDR();
            public cDeviceOptionDR DeviceOptions = new BRIDEVEL_DeviceCommon.cDeviceOptionDR();
            public List<cEventlogFileDetailDR> Events = new List<cEventlogFileDetailDR>();
            public List<Image> Photos = new List<Image>();
            public Image ClientImage;
            public cDeviceInfoDR CameraInfo = new cDeviceInfoDR();
            public Dictionary<string, byte[]> Firmware = new Dictionary<string, byte[]>();
            public bool HornRelay, IgnitionRelay, Pump, IrLed, Speaker, Display, MonitorEnable, Failed;
            public bool AlternatorMode, IgnitionMode;
        }

        private static Unit s_oUnit;
        private static readonly object s_lock = new object();
        private Unit m_oUnit;
        private string m_sResponse = "";

        public event DeviceSignalEventHandler Peak;
        public event DeviceSignalEventHandler CalibrateBlow;
        public event DeviceCalibrateResultEventHandler CalibrateResult;
        public event DeviceCountEventHandler CalibrateWait;
        public event DeviceCountEventHandler OptionsUpload;
        public event DeviceCountEventHandler OptionsDownload;
        public event DeviceCountEventHandler FirmwareUpdate;
        public event DeviceCountEventHandler InfoDownload;
        public event DeviceCountEventHandler PhotoLog;
        public event DeviceCountEventHandler EventLog;
        public event DeviceMessageEventHandler StatusMessage;
        public event DeviceLogEventHandler LogDownload;

        /// <summary>The handset serial of the simulated unit (setting SerialDeviceSerial), or null.</summary>
        internal static string SimulatedSerial()
        {
            return Setting("SerialDeviceSerial", "SERIAL_DEVICE_SERIAL");
        }

        private static string Setting(string sName, string sEnv)
        {
            string s = Environment.GetEnvironmentVariable(sEnv);
            return string.IsNullOrEmpty(s) ? ConfigurationManager.AppSettings[sName] : s;
        }

        private static Unit LineUnit()
        {
            lock (s_lock)
            {
                string serial = Setting("SerialDeviceSerial", "SERIAL_DEVICE_SERIAL");
                if (string.IsNullOrEmpty(serial))
                    return null;
                if (s_oUnit == null || s_oUnit.Serial != serial)
                    s_oUnit = new Unit { Serial = serial };
                return s_oUnit;
            }
        }

        #region Link
        public string PortName { get; private set; } = "";
        public string EventLogPath { get; set; }
        public string EventLogDirAppDataPath { get; set; }
        public string LogFilePath { get; set; }
        public string ResourceDirectory { get; set; }
        public string ConfigMode { get; set; }
        public string DryGasPort { get; set; }
        public bool Simulate { get; set; }
        public bool CancelService { get; set; }
        public int Elevation { get; set; }
        /// <summary>0 while the link is closed.</summary>
        public int CommMode { get { return m_oUnit == null ? 0 : 1; } }

        /// <summary>Opens the port; true when a unit answers on it.</summary>
        public bool Open(cFtdiSerialPort oPort)
        {
            PortName = oPort.PortName;
            m_oUnit = LineUnit();
            return m_oUnit != null;
        }

        /// <summary>Opens the port and identifies the unit; sSerial (when given and not "AM", any) must be its serial.</summary>
        public bool Connect(cFtdiSerialPort oPort, string sSerial, string sLogDirectory, bool bSimulate, bool bVerbose, bool bQuiet)
        {
            LogFilePath = sLogDirectory;
            Simulate = bSimulate;
            if (!Open(oPort))
                return false;
            if (!string.IsNullOrEmpty(sSerial) && sSerial != "AM" && !string.Equals(sSerial, m_oUnit.Serial, StringComparison.OrdinalIgnoreCase))
            {
                m_oUnit = null;
                return false;
            }
            if (!bQuiet)
                DeviceStatus("Connected to " + m_oUnit.Serial + " on " + PortName);
            return true;
        }

        public void Disconnect()
        {
            m_oUnit = null;
        }

        public void DeviceStatus(string sMessage)
        {
            StatusMessage?.Invoke(sMessage);
        }

        /// <summary>A debug command line: "temp" reads the case temperature, "temp a b" sets the limits.</summary>
        public bool SendCommand(string sCmd)
        {
            if (m_oUnit == null)
                return false;
            m_sResponse = sCmd.Trim().StartsWith("temp") ? "OK " + sCmd.Trim() : "ERR " + sCmd.Trim();
            return m_sResponse.StartsWith("OK");
        }

        public string GetResponse() { return m_sResponse; }
        public static void CableLoopbackTest() { }
        #endregion

        #region Unit identity
        public LSA_DeviceCommon.eDeviceType DeviceType
        {
            get { return m_oUnit != null && m_oUnit.Serial.StartsWith("FK", StringComparison.OrdinalIgnoreCase) ? LSA_DeviceCommon.eDeviceType.FC200 : LSA_DeviceCommon.eDeviceType.FC100; }
        }
        public bool HandsetConnected { get { return m_oUnit != null; } }
        public bool RelayConnected { get { return m_oUnit != null && m_oUnit.RelaySerial != ""; } }
        public bool CameraConnected { get { return m_oUnit != null && m_oUnit.CameraSerial != ""; } }
        public bool HmbConnected { get { return m_oUnit != null && m_oUnit.HmbSerial != ""; } }
        public bool IsHandset { get { return HandsetConnected; } }
        public bool IsRelay { get { return RelayConnected; } }
        public string SerialNumber { get { return m_oUnit?.Serial ?? ""; } set { if (m_oUnit != null) m_oUnit.Serial = value; } }
        public string RelaySerialNumber { get { return m_oUnit?.RelaySerial ?? ""; } set { if (m_oUnit != null) m_oUnit.RelaySerial = value ?? ""; } }
        public string CameraSerialNumber { get { return m_oUnit?.CameraSerial ?? ""; } set { if (m_oUnit != null) m_oUnit.CameraSerial = value ?? ""; } }
        public string HmbSerialNumber { get { return m_oUnit?.HmbSerial ?? ""; } }
        public string FirmwareVersion { get { return m_oUnit?.FirmwareVersion ?? ""; } }
        public string RelayVersion { get { return m_oUnit?.RelayVersion ?? ""; } }
        public string CameraVersion { get { return m_oUnit?.CameraVersion ?? ""; } }
        public string HmbVersion { get { return m_oUnit?.HmbVersion ?? ""; } }
        public eFirmwareRevisionID GetHandsetFirmwareRevisionID() { return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN; }
        public eFirmwareRevisionID GetRelayFirmwareRevisionID() { return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN; }
        public eFirmwareRevisionID GetCameraFirmwareRevisionID() { return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN; }

        public bool SetCameraSerialNumber(string sSerial)
        {
            if (!CameraConnected && m_oUnit == null)
                return false;
            m_oUnit.CameraSerial = sSerial ?? "";
            return true;
        }

        public bool GetCameraInfo(ref cDeviceInfoDR oInfo)
        {
            if (!CameraConnected)
                return false;
            oInfo = new cDeviceInfoDR { SerialNumber = m_oUnit.CameraSerial, FirmwareVersion = m_oUnit.CameraVersion };
            return true;
        }

        public bool SetCameraInfo(cDeviceInfoDR oInfo)
        {
            if (!CameraConnected || oInfo == null)
                return false;
            m_oUnit.CameraSerial = oInfo.SerialNumber ?? m_oUnit.CameraSerial;
            return true;
        }
        #endregion

        #region Client info and options
        public string ClientID { get { return m_oUnit?.ClientID ?? ""; } set { if (m_oUnit != null) m_oUnit.ClientID = value ?? ""; } }
        public string VehicleID { get { return m_oUnit?.VehicleID ?? ""; } set { if (m_oUnit != null) m_oUnit.VehicleID = value ?? ""; } }
        public string FirstName { get { return m_oUnit?.FirstName ?? ""; } set { if (m_oUnit != null) m_oUnit.FirstName = value ?? ""; } }
        public string MiddleName { get { return m_oUnit?.MiddleName ?? ""; } set { if (m_oUnit != null) m_oUnit.MiddleName = value ?? ""; } }
        public string LastName { get { return m_oUnit?.LastName ?? ""; } set { if (m_oUnit != null) m_oUnit.LastName = value ?? ""; } }
        public string SuffixName { get { return m_oUnit?.SuffixName ?? ""; } set { if (m_oUnit != null) m_oUnit.SuffixName = value ?? ""; } }
        public string ProgramNumber { get { return m_oUnit?.ProgramNumber ?? ""; } set { if (m_oUnit != null) m_oUnit.ProgramNumber = value ?? ""; } }
        public string Odometer { get { return m_oUnit?.Odometer ?? "0"; } set { if (m_oUnit != null) m_oUnit.Odometer = value ?? "0"; } }
        public int LocationID { get { return m_oUnit?.LocationID ?? 0; } set { if (m_oUnit != null) m_oUnit.LocationID = value; } }
        public int OptionFile { get { return m_oUnit?.OptionFile ?? 0; } set { if (m_oUnit != null) m_oUnit.OptionFile = value; } }

        public bool ClearClientInfo()
        {
            if (m_oUnit == null)
                return false;
            m_oUnit.ClientID = m_oUnit.VehicleID = m_oUnit.FirstName = m_oUnit.MiddleName = m_oUnit.LastName = m_oUnit.SuffixName = m_oUnit.ProgramNumber = "";
            m_oUnit.Odometer = "0";
            return true;
        }

        public bool SetClientOptions(cClientOptionDR oOptions)
        {
            if (m_oUnit == null || oOptions == null)
                return false;
            m_oUnit.ClientOptions = Copy<BRIDEVEL_DeviceCommon.cClientOptionDR>(oOptions);
            OptionsUpload?.Invoke(100);
            return true;
        }

        public bool GetClientOptions(ref cClientOptionDR oOptions)
        {
            if (m_oUnit == null)
                return false;
            oOptions = Copy<BRIDEVEL_DeviceCommon.cClientOptionDR>(m_oUnit.ClientOptions);
            OptionsDownload?.Invoke(100);
            return true;
        }

        public bool SetDeviceOptions(cDeviceOptionDR oOptions)
        {
            if (m_oUnit == null || oOptions == null)
                return false;
            m_oUnit.DeviceOptions = Copy<BRIDEVEL_DeviceCommon.cDeviceOptionDR>(oOptions);
            OptionsUpload?.Invoke(100);
            return true;
        }

        public bool GetDeviceOptions(ref cDeviceOptionDR oOptions)
        {
            if (m_oUnit == null)
                return false;
            oOptions = Copy<BRIDEVEL_DeviceCommon.cDeviceOptionDR>(m_oUnit.DeviceOptions);
            OptionsDownload?.Invoke(100);
            return true;
        }

        /// <summary>A copy as the BRIDEVEL_DeviceCommon class, which serves callers of either namespace's name.</summary>
        private static T Copy<T>(object o)
        {
            return Newtonsoft.Json.JsonConvert.DeserializeObject<T>(Newtonsoft.Json.JsonConvert.SerializeObject(o));
        }
        #endregion

        #region Clock, dates and event log
        public DateTime Time { get { return DateTime.Now + (m_oUnit?.ClockOffset ?? TimeSpan.Zero); } }
        public DateTime ServiceDate { get { return m_oUnit?.ServiceDate ?? DateTime.MinValue; } set { if (m_oUnit != null) m_oUnit.ServiceDate = value; } }
        public DateTime LastCalibrationDate { get { return m_oUnit?.LastCalibrationDate ?? DateTime.MinValue; } }

        public bool SyncClock()
        {
            if (m_oUnit == null)
                return false;
            m_oUnit.ClockOffset = TimeSpan.Zero;
            return true;
        }

        public bool InsertEvent(PlusDomain.EventLogCodeID eEvent)
        {
            if (m_oUnit == null)
                return false;
            DateTime now = Time;
            m_oUnit.Events.Add(new cEventlogFileDetailDR { EventCode = (int)eEvent, EventType = (int)eEvent, EventValue = -1, EventTime = now, EventDate = now, EventDt = now });
            return true;
        }

        /// <summary>Reads the unit's events and client info into oEventLogFile; 1 on success, 0 with no unit.</summary>
        public int GetEventLog(ref cEventlogFileDR oEventLogFile, bool bPreview, bool bClear)
        {
            if (m_oUnit == null)
                return 0;
            oEventLogFile.SerialNumber = m_oUnit.Serial;
            oEventLogFile.RelayNumber = m_oUnit.RelaySerial;
            oEventLogFile.CameraSerial = m_oUnit.CameraSerial;
            oEventLogFile.FirmwareVersion = m_oUnit.FirmwareVersion;
            long id;
            oEventLogFile.ClientID = long.TryParse(m_oUnit.ClientID, out id) ? id : 0;
            oEventLogFile.VehicleID = long.TryParse(m_oUnit.VehicleID, out id) ? id : 0;
            oEventLogFile.FirstName = m_oUnit.FirstName;
            oEventLogFile.MiddleName = m_oUnit.MiddleName;
            oEventLogFile.LastName = m_oUnit.LastName;
            int odo;
            oEventLogFile.Odometer = int.TryParse(m_oUnit.Odometer, out odo) ? odo : 0;
            oEventLogFile.LocationID = m_oUnit.LocationID;
            oEventLogFile.LogDownloadDT = DateTime.Now;
            oEventLogFile.EventLogDetails = m_oUnit.Events.ConvertAll(oEventLogFile.NewDetail);
            for (int i = 1; i <= m_oUnit.Events.Count; i++)
                EventLog?.Invoke(i);
            if (bClear && !bPreview)
                m_oUnit.Events.Clear();
            LogDownload?.Invoke(EventLogPath, false);
            return 1;
        }

        public bool ClearEventLog()
        {
            if (m_oUnit == null)
                return false;
            m_oUnit.Events.Clear();
            return true;
        }
        #endregion

        #region Photos
        public bool TakePicture()
        {
            if (!CameraConnected)
                return false;
            Bitmap b = new Bitmap(64, 48);
            using (Graphics g = Graphics.FromImage(b))
                g.DrawString(Time.ToString("yyyy-MM-dd HH:mm:ss"), SystemFonts.DefaultFont, Brushes.White, 0, 16);
            m_oUnit.Photos.Add(b);
            PhotoLog?.Invoke(m_oUnit.Photos.Count);
            return true;
        }

        /// <summary>The last picture taken, as PNG file bytes; null when there is none.</summary>
        public byte[] GetPicture()
        {
            if (!CameraConnected || m_oUnit.Photos.Count == 0)
                return null;
            using (MemoryStream ms = new MemoryStream())
            {
                m_oUnit.Photos[m_oUnit.Photos.Count - 1].Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                return ms.ToArray();
            }
        }

        public bool GetNumberOfImages(ref int iCount)
        {
            if (!CameraConnected)
                return false;
            iCount = m_oUnit.Photos.Count;
            return true;
        }

        public bool ClearPhotoLog()
        {
            if (!CameraConnected)
                return false;
            m_oUnit.Photos.Clear();
            return true;
        }

        public bool StoreClientImage()
        {
            if (!CameraConnected || m_oUnit.Photos.Count == 0)
                return false;
            m_oUnit.ClientImage = m_oUnit.Photos[m_oUnit.Photos.Count - 1];
            return true;
        }

        public bool SetCameraLed(eLedTypes type, eLedStates state) { return CameraConnected; }
        #endregion

        #region Calibration and tests
        public bool SupportsDryGas { get { return !string.IsNullOrEmpty(DryGasPort); } }
        public bool DryGasDetect() { return SupportsDryGas; }
        public bool DryGasPurge() { return SupportsDryGas; }

        /// <summary>The unit reads the solution (SerialDeviceBrac, else the expected value) and passes within the tolerance.</summary>
        public bool Calibrate(cCalibrationProperties oCal)
        {
            return RunTest(oCal, 0);
        }

        public bool StabilityTest(cCalibrationProperties oCal)
        {
            return RunTest(oCal, 2);
        }

        private bool RunTest(cCalibrationProperties oCal, int iTestType)
        {
            if (m_oUnit == null || oCal == null)
                return false;
            decimal expected = oCal.AdjustedSolution != 0 ? oCal.AdjustedSolution : oCal.Solution;
            decimal reading;
            if (!decimal.TryParse(Setting("SerialDeviceBrac", "SERIAL_DEVICE_BRAC"), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, out reading))
                reading = expected;
            CalibrateWait?.Invoke(0);
            CalibrateBlow?.Invoke();
            Peak?.Invoke();
            bool pass = Math.Abs(reading - expected) <= oCal.Tolerance;
            CalibrateResult?.Invoke((float)reading, iTestType, 35m, pass);
            if (pass && iTestType == 0)
                m_oUnit.LastCalibrationDate = Time;
            return pass;
        }

        /// <summary>True when no failure flag is set; the flags found are listed in aErrors.</summary>
        public bool PerformSelfTest(ArrayList aErrors)
        {
            if (m_oUnit == null)
                return false;
            if (m_oUnit.Failed)
                aErrors?.Add("Failure flag set");
            return !m_oUnit.Failed;
        }

        public long HandsetClst(int iTest, int iDetail) { return HandsetConnected ? 1 : 0; }
        public bool ClearFailFlags() { if (m_oUnit == null) return false; m_oUnit.Failed = false; return true; }
        public eFailureStatus FailureStatus { get { return m_oUnit != null && m_oUnit.Failed ? eFailureStatus.Failed : eFailureStatus.None; } }
        public eAbortStatus AbortStatus { get { return eAbortStatus.None; } }
        public eMonitorStatus MonitorStatus { get { return m_oUnit != null && m_oUnit.MonitorEnable ? eMonitorStatus.On : eMonitorStatus.Off; } }
        public bool MonitorEnable { get { return m_oUnit != null && m_oUnit.MonitorEnable; } set { if (m_oUnit != null) m_oUnit.MonitorEnable = value; } }
        public bool ResetBypass() { return m_oUnit != null; }
        public bool ResetGrace() { return m_oUnit != null; }

        public bool ResetMemory()
        {
            if (m_oUnit == null)
                return false;
            ClearClientInfo();
            m_oUnit.Events.Clear();
            m_oUnit.ClientOptions = new BRIDEVEL_DeviceCommon.cClientOptionDR();
            return true;
        }

        public void PowerDown() { }
        public void ChangeAlternatorSwitchMode() { if (m_oUnit != null) m_oUnit.AlternatorMode = !m_oUnit.AlternatorMode; }
        public void ChangeIgnitionSwitchMode() { if (m_oUnit != null) m_oUnit.IgnitionMode = !m_oUnit.IgnitionMode; }
        #endregion

        #region Relay outputs and inputs
        public bool HornRelay { get { return m_oUnit != null && m_oUnit.HornRelay; } set { if (m_oUnit != null) m_oUnit.HornRelay = value; } }
        public bool IgnitionRelay { get { return m_oUnit != null && m_oUnit.IgnitionRelay; } set { if (m_oUnit != null) m_oUnit.IgnitionRelay = value; } }
        public bool Pump { get { return m_oUnit != null && m_oUnit.Pump; } set { if (m_oUnit != null) m_oUnit.Pump = value; } }
        public bool IrLed { get { return m_oUnit != null && m_oUnit.IrLed; } set { if (m_oUnit != null) m_oUnit.IrLed = value; } }
        public bool Speaker { get { return m_oUnit != null && m_oUnit.Speaker; } set { if (m_oUnit != null) m_oUnit.Speaker = value; } }
        public bool Display { get { return m_oUnit != null && m_oUnit.Display; } set { if (m_oUnit != null) m_oUnit.Display = value; } }
        /// <summary>The IR receiver sees the LED while it is on.</summary>
        public int IrLedReceiver { get { return IrLed ? 1 : 0; } }
        /// <summary>The ignition input follows the ignition relay (a vehicle wired through it).</summary>
        public bool IgnitionSwitch { get { return IgnitionRelay; } }
        public bool AlternatorSwitch { get { return m_oUnit != null && m_oUnit.AlternatorMode; } }
        public bool TachometerSwitch { get { return m_oUnit != null && !m_oUnit.AlternatorMode && m_oUnit.IgnitionMode; } }
        public bool BypassSwitch { get { return false; } }
        public int AirFlow { get { return Pump ? 1 : 0; } }
        public int Flow { get { return AirFlow; } }
        public int Baseline { get { return 0; } }
        public int Rise { get { return 0; } }
        public int HumIntensity { get { return 0; } }
        public int HumStability { get { return 0; } }
        public int HumTone { get { return 0; } }
        public double CarBatteryVoltage { get { return IgnitionRelay ? 13.8 : 12.6; } }
        public double BackupBatteryVoltage { get { return m_oUnit == null ? 0 : 3.0; } }
        #endregion

        #region Firmware
        public bool UpdateHandsetFirmware(string sFile) { return TakeFirmware("handset", sFile); }
        public bool UpdateRelayFirmware(string sFile) { return TakeFirmware("relay", sFile); }
        public bool UpdateCameraFirmware(string sFile) { return TakeFirmware("camera", sFile); }
        public bool UpdateHmbFirmware(string sFile) { return TakeFirmware("hmb", sFile); }

        private bool TakeFirmware(string sPart, string sFile)
        {
            if (m_oUnit == null || !File.Exists(sFile))
                return false;
            m_oUnit.Firmware[sPart] = File.ReadAllBytes(sFile);
            FirmwareUpdate?.Invoke(100);
            return true;
        }
        #endregion
    }
}
