/*
 * Adapts the serial-link handset controller to the abstract Device API. Each instance owns one
 * cDevice_Control, forwards its status, calibration, peak, log and transfer-progress events to the
 * base class raisers, and maps most properties and commands straight onto it. Connect must succeed
 * first, since IsConnected gates SetServiceDate, Judge, Speaker and Display, and Connect copies
 * the client and vehicle fields only on success. GetEventLog fills a serializable log from the
 * link's file record, and DownloadEventLog then picks a path, writes the log encrypted and raises
 * the download event. FC100 and FC200 differ only in the device type they report.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using LSA_DeviceCommon;
using PlusDomain;
using SerDeviceComm;

namespace PlusDeviceHandler
{
    /// <summary>The older handsets (FC100, FC200) on the serial link (SerDeviceComm.cDevice_Control).</summary>
    public abstract class SerialLinkDevice : Device
    {
        /// <summary>
        /// One link object per device instance, created with the instance and never replaced. Every
        /// property below reads its live value from it, so nothing is cached here.
        /// </summary>
        protected readonly cDevice_Control m_oLink = new cDevice_Control();

        /// <summary>
        /// The subscriptions are made once, in the constructor, so events raised by the link during
        /// Connect already reach the base class handlers.
        /// </summary>
        protected SerialLinkDevice(PlusClientData.IClientData oClientData) : base(oClientData)
        {
            m_oLink.StatusMessage += s => DeviceStatusMessage(s);
            m_oLink.CalibrateWait += n => OnCountDownTime(new CountDownTimeArgs { iCount = n });
            m_oLink.CalibrateBlow += () => OnCalibrateBlow();
            m_oLink.Peak += () => OnPeak();
            // The link reports a single number, and it fills both the iEvent and the iCount
            // fields.
            m_oLink.EventLog += n => OnEventLogCount(new EventLogArgs { iEvent = n, iCount = n });
            // As with the event log, the one number is copied into both iImage and iCount.
            m_oLink.PhotoLog += n => OnPhotoLogCount(new PhotoLogArgs { iImage = n, iCount = n });
            m_oLink.OptionsUpload += n => OnOptionsUploadCount(new OptionsUploadArgs { iPercentComplete = n });
            m_oLink.OptionsDownload += n => OnOptionsDownloadCount(new OptionsDownloadArgs { iPercentComplete = n });
            m_oLink.FirmwareUpdate += n => OnFirmwareUpdateCount(new FirmwareUpdateArgs { iPercentComplete = n });
        }

        public override bool HandsetConnected { get { return m_oLink.HandsetConnected; } }
        public override bool RelayConnected { get { return m_oLink.RelayConnected; } }
        public override bool CameraConnected { get { return m_oLink.CameraConnected; } }
        public override bool HmbConnected { get { return m_oLink.HmbConnected; } }
        public override string HandsetSerialNumber { get { return m_oLink.SerialNumber; } set { m_oLink.SerialNumber = value; } }
        public override string RelaySerialNumber { get { return m_oLink.RelaySerialNumber; } set { m_oLink.RelaySerialNumber = value; } }
        public override string CameraSerialNumber { get { return m_oLink.CameraSerialNumber; } set { m_oLink.CameraSerialNumber = value; } }
        public override string HandsetVersion { get { return m_oLink.FirmwareVersion; } }
        public override string RelayVersion { get { return m_oLink.RelayVersion; } }
        public override string CameraVersion { get { return m_oLink.CameraVersion; } }
        /// <summary>The version as a number: "1.90" is 190.</summary>
        public override int HandsetFirmwareVersion { get { decimal v; return decimal.TryParse(m_oLink.FirmwareVersion, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, out v) ? (int)(v * 100) : 0; } }
        public override DateTime DeviceTime { get { return m_oLink.Time; } }
        public override DateTime ServiceDate { get { return m_oLink.ServiceDate; } }
        public override DateTime LastCalibrationDate { get { return m_oLink.LastCalibrationDate; } }
        public override bool SupportsDryGas { get { return m_oLink.SupportsDryGas; } }
        /// <summary>
        /// Hard-wired to false for this link, whatever the handset reports.
        /// </summary>
        public override bool SupportsEventlogCaching { get { return false; } }
        public override bool HornRelay { get { return m_oLink.HornRelay; } set { m_oLink.HornRelay = value; } }
        public override bool IgnitionRelay { get { return m_oLink.IgnitionRelay; } set { m_oLink.IgnitionRelay = value; } }
        public override bool IgnitionSwitch { get { return m_oLink.IgnitionSwitch; } }
        public override bool AlternatorSwitch { get { return m_oLink.AlternatorSwitch; } }
        public override bool BypassSwitch { get { return m_oLink.BypassSwitch; } }
        public override bool Tachometer { get { return m_oLink.TachometerSwitch; } }
        public override int Flow { get { return m_oLink.Flow; } }
        public override double CarBatteryVoltage { get { return m_oLink.CarBatteryVoltage; } }
        public override double BackupBatteryVoltage { get { return m_oLink.BackupBatteryVoltage; } }
        public override int Baseline { get { return m_oLink.Baseline; } }
        public override int Rise { get { return m_oLink.Rise; } }

        /// <summary>
        /// Returns the link's connect result and also stores it in IsConnected.
        /// </summary>
        public override bool Connect(string sPort, string sSerial, bool bSimulate, bool bShowStatus, bool bWarmup, bool bVMS = false)
        {
            // Null when the client data or its general settings are null, and the null is passed
            // on to the link unchanged.
            string llf = m_oClientData?.SettingsGeneral?.LLFDirectory;
            // The last argument is always the opposite of bShowStatus. A new FTDI port wrapper is
            // built for each call.
            IsConnected = m_oLink.Connect(new cFtdiSerialPort(sPort), sSerial, llf, bSimulate, bShowStatus, !bShowStatus);
            if (IsConnected)
            {
                long id;
                // A client or vehicle ID that is empty or not a whole number becomes 0 rather than
                // failing the connect. For example, "A12" gives 0.
                ClientID = long.TryParse(m_oLink.ClientID, out id) ? id : 0;
                VehicleID = long.TryParse(m_oLink.VehicleID, out id) ? id : 0;
                FirstName = m_oLink.FirstName;
                LastName = m_oLink.LastName;
                int odo;
                // The odometer text is parsed the same way, so "12,500" gives 0 because the parse
                // allows no separators. When the connect fails, all of these fields keep their old
                // values.
                Odometer = int.TryParse(m_oLink.Odometer, out odo) ? odo : 0;
            }
            return IsConnected;
        }

        public override void Disconnect()
        {
            m_oLink.Disconnect();
            // IsConnected is cleared after the link call, so it reads false even if the link
            // disconnect had no effect.
            IsConnected = false;
        }

        public override void PowerDown() { m_oLink.PowerDown(); }
        public override bool SyncClock() { return m_oLink.SyncClock(); }

        public override bool SetServiceDate(DateTime dtServiceDate)
        {
            // While disconnected, it returns false without writing the date to the link.
            if (!IsConnected)
                return false;
            m_oLink.ServiceDate = dtServiceDate;
            // Records the local time of this write, the same field GetEventLog sets after a
            // download.
            LogServiceDate = DateTime.Now;
            return true;
        }

        public override bool SelfTest(bool bShowStatus = true, List<string> aErrors = null)
        {
            // The link fills an untyped list. Each entry is turned into text with ToString.
            System.Collections.ArrayList errors = new System.Collections.ArrayList();
            bool ok = m_oLink.PerformSelfTest(errors);
            foreach (object e in errors)
                aErrors?.Add(e.ToString());
            return ok;
        }

        public override eCalibrationResult Calibrate(SerDeviceComm.cCalibrationProperties oCal)
        {
            return Judge(m_oLink.Calibrate(oCal));
        }

        public override eCalibrationResult StabilityTest(SerDeviceComm.cCalibrationProperties oCal)
        {
            return Judge(m_oLink.StabilityTest(oCal));
        }

        private eCalibrationResult Judge(bool pass)
        {
            // The connection is checked after the operation, so a lost link overrides the link's
            // own verdict. For example, pass = true while disconnected gives
            // CalibrationFail_CommunicationError, and pass = false while connected gives Failure.
            return !IsConnected ? eCalibrationResult.CalibrationFail_CommunicationError : pass ? eCalibrationResult.Success : eCalibrationResult.Failure;
        }

        public override cDownloadEventLogResult DownloadEventLog(EventLogServiceID eServiceID, bool bClearFromDevice, ref string sFileName,
            bool bServicePreviewMode, bool bShowStatus, bool bIncludeHeader, bool bAppend, object oProgress,
            bool bCameraAttached, bool bPhotosRequired, bool bShowLastImage)
        {
            cEventLogSerializable log = new cEventLogSerializable();
            cEventlogFileDR file = new BRIDEVEL_DeviceCommon.cEventlogFileDR();
            cDownloadEventLogResult result = new cDownloadEventLogResult();
            // The device is cleared only when the caller asks for it and preview mode is off. So
            // bClearFromDevice = true with bServicePreviewMode = true leaves the log on the
            // handset.
            result.result = GetEventLog(ref log, ref file, bClearFromDevice && !bServicePreviewMode, bShowStatus, bIncludeHeader, bPhotosRequired);
            if (result.result != eEventLogDownloadResult.Success)
                return result;
            log.ServiceType = eServiceID;
            // An empty name or an existing directory gets a generated file name. Any other value
            // is used as the full target path.
            if (string.IsNullOrEmpty(sFileName) || Directory.Exists(sFileName))
            {
                // Falls back to the event log directory, then to the system temp folder.
                // CreateDirectory does nothing when the folder already exists.
                string dir = string.IsNullOrEmpty(sFileName) ? (cLSAX.EventLogDirectory ?? Path.GetTempPath()) : sFileName;
                Directory.CreateDirectory(dir);
                // The name is the handset serial, an underscore, the local time as yyyyMMddHHmmss,
                // then the .ev2 extension. Two downloads in the same second therefore produce the
                // same name.
                sFileName = Path.Combine(dir, HandsetSerialNumber + "_" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".ev2");
            }
            // Only the name part is stored inside the log. The full path goes back to the caller
            // through the ref parameter and the result.
            log.FileName = Path.GetFileName(sFileName);
            cEventLogSerializable.EncryptEventlog(log, sFileName);
            result.sFileName = sFileName;
            // The count raised with the event is the number of converted event entries.
            OnLogDownload(new LogDownloadArgs { sFile = sFileName, bShowLastImage = bShowLastImage, iCount = log.Events.Count });
            return result;
        }

        public override eEventLogDownloadResult GetEventLog(ref cEventLogSerializable oEventLog, ref cEventlogFileDR oEventLogFile,
            bool bClearFromDevice, bool bShowStatus, bool bIncludeHeader, bool bPhotosRequired)
        {
            // A link result of zero or below counts as failure, and the log object is left
            // unfilled.
            if (m_oLink.GetEventLog(ref oEventLogFile, false, bClearFromDevice) <= 0)
                return eEventLogDownloadResult.Failed;
            oEventLog.HandsetSerialNumber = oEventLogFile.SerialNumber;
            oEventLog.RelaySerialNumber = oEventLogFile.RelayNumber;
            oEventLog.HandsetFirmwareVersion = oEventLogFile.FirmwareVersion;
            oEventLog.ClientID = oEventLogFile.ClientID;
            oEventLog.VehicleID = oEventLogFile.VehicleID;
            oEventLog.ClientFirstName = oEventLogFile.FirstName;
            oEventLog.ClientLastName = oEventLogFile.LastName;
            oEventLog.Odometer = oEventLogFile.Odometer;
            // The service date is the current time, not a value taken from the downloaded file.
            oEventLog.ServiceDate = DateTimeOffset.Now;
            // The device entries become serializable items one for one. An event code with no
            // defined enum member gets its number as text for the description.
            oEventLog.Events = oEventLogFile.EventLogDetails.ConvertAll(d => new SerializableEventLogDetailItem
            {
                EventCode = d.EventCode,
                EventValue = d.EventValue,
                EventDate = d.EventTime,
                EventDescription = ((EventLogCodeID)d.EventCode).ToString()
            });
            LogServiceDate = DateTime.Now;
            return eEventLogDownloadResult.Success;
        }

        public override bool ClearEventLog() { return m_oLink.ClearEventLog(); }
        public override bool ClearClientInfo() { return m_oLink.ClearClientInfo(); }
        public override void ResetMemory() { m_oLink.ResetMemory(); }
        public override bool ResetGrace() { return m_oLink.ResetGrace(); }
        public override bool InsertEvent(EventLogCodeID eventID) { return m_oLink.InsertEvent(eventID); }

        public override cClientOptionDR DownloadClientOptions()
        {
            cClientOptionDR o = new BRIDEVEL_DeviceCommon.cClientOptionDR();
            // Returns null when the link read fails, so callers must check for null.
            return m_oLink.GetClientOptions(ref o) ? o : null;
        }

        public override cDeviceOptionDR DownloadDeviceOptions()
        {
            cDeviceOptionDR o = new BRIDEVEL_DeviceCommon.cDeviceOptionDR();
            return m_oLink.GetDeviceOptions(ref o) ? o : null;
        }

        public override bool UploadClientOptions(cClientOptionDR oClientOptions) { return m_oLink.SetClientOptions(oClientOptions); }

        public override bool UploadDeviceOptions(cDeviceOptionDR oDeviceOptions = null)
        {
            // A null argument returns false without calling the link.
            return oDeviceOptions != null && m_oLink.SetDeviceOptions(oDeviceOptions);
        }

        /// <summary>
        /// The state is written even while disconnected. The return value reflects only
        /// IsConnected, not whether the handset accepted the change.
        /// </summary>
        public override bool Speaker(bool bSpeakerState) { m_oLink.Speaker = bSpeakerState; return IsConnected; }
        public override bool Display(bool bDisplayState) { m_oLink.Display = bDisplayState; return IsConnected; }
        public override bool TakePicture() { return m_oLink.TakePicture(); }
        public override bool UpdateHandsetFirmware(string sFile) { return m_oLink.UpdateHandsetFirmware(sFile); }
        public override bool UpdateRelayFirmware(string sFile) { return m_oLink.UpdateRelayFirmware(sFile); }
        public override bool UpdateCameraFirmware(string sFile) { return m_oLink.UpdateCameraFirmware(sFile); }
        public override Image GetPicture()
        {
            byte[] picture = m_oLink.GetPicture();
            if (picture == null)
                return null;
            // The picture is copied into a new Bitmap. An Image loaded with FromStream needs its
            // stream for as long as it lives, and the stream is disposed here.
            using (System.IO.MemoryStream ms = new System.IO.MemoryStream(picture))
            using (Image image = Image.FromStream(ms))
                return new Bitmap(image);
        }
        public override bool SetCameraLED(eLedTypes type, eLedStates state) { return m_oLink.SetCameraLed(type, state); }
        public override bool SetCameraSerialNumber(string sSerial) { return m_oLink.SetCameraSerialNumber(sSerial); }
        public override bool StoreClientImage() { return m_oLink.StoreClientImage(); }
        public override bool DryGasDetect() { return m_oLink.DryGasDetect(); }
        public override bool DryGasPurge() { return m_oLink.DryGasPurge(); }
        public override void ChangeAlternatorSwitchMode() { m_oLink.ChangeAlternatorSwitchMode(); }
        public override void ChangeIgnitionSwitchMode() { m_oLink.ChangeIgnitionSwitchMode(); }
        public override bool SendCommand(string sCmd) { return m_oLink.SendCommand(sCmd); }
        public override string GetResponse() { return m_oLink.GetResponse(); }
        /// <summary>
        /// A positive link result counts as success, and zero or below counts as failure.
        /// </summary>
        public override bool HandsetCLST(int iTest, int iDetail) { return m_oLink.HandsetClst(iTest, iDetail) > 0; }
    }

    /// <summary>
    /// Reports FC100 and inherits all link behaviour unchanged.
    /// </summary>
    public class FC100 : SerialLinkDevice
    {
        public FC100(PlusClientData.IClientData oClientData) : base(oClientData) { }
        public override BRIDEVEL_DeviceCommon.eDeviceType DeviceType { get { return BRIDEVEL_DeviceCommon.eDeviceType.FC100; } }
    }

    /// <summary>
    /// Reports FC200 and is otherwise the same as FC100.
    /// </summary>
    public class FC200 : SerialLinkDevice
    {
        public FC200(PlusClientData.IClientData oClientData) : base(oClientData) { }
        public override BRIDEVEL_DeviceCommon.eDeviceType DeviceType { get { return BRIDEVEL_DeviceCommon.eDeviceType.FC200; } }
    }
}
