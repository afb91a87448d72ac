using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using Newtonsoft.Json;
using L250_DLL;
using PlusDomain;

namespace PlusDeviceHandler
{
    /// <summary>FC250 camera, cell unit, PAMv3 and relay members the service forms use.</summary>
    public partial class FC250 : Device
    {
        public override bool CameraHasIpAddress { get { return m_oDevice.GetWirelessConnectionState() == L250.WirelessConnectionState.CONNECTED; } }

        /// <summary>The camera (or RTU) reports a GPS fix.</summary>
        public override bool CameraGPSTest(UnitTypeID unitType)
        {
            if (unitType == UnitTypeID.RTU)
            {
                Protocol.RtuStatus rtu = m_oDevice.GetRtuStatus(true);
                return rtu != null && rtu.gpsData != null && rtu.gpsData.fix != 0;
            }
            Protocol.CameraStatus cam = m_oDevice.GetCameraStatus(true);
            return cam != null && cam.gpsData != null && cam.gpsData.fix != 0;
        }

        private Protocol.CellAppStatus CellStatus { get { return m_oDevice.GetCellAppStatus(false); } }
        public string CellAppVersion { get { return formatFwRevision(m_oDevice.cellAppInfo.firmwareVersion); } }
        public DateTime CellAppDateTime { get { return CellStatus?.currentTime.ToSystemDateTime() ?? DateTime.MinValue; } }
        public int CellBatteryLevel { get { return CellStatus?.batteryLevel ?? 0; } }
        public bool CellCharging { get { return CellStatus?.charging ?? false; } }

        /// <summary>The flex field the unit holds, as names and values.</summary>
        public override SortedDictionary<string, object> ViewFlexField()
        {
            RefreshFlexField();
            return JsonConvert.DeserializeObject<SortedDictionary<string, object>>(JsonConvert.SerializeObject(m_oFlexFieldCache));
        }

        /// <summary>The relay's ignition line and its starter, horn and light outputs (closed = on).</summary>
        public override bool IgnitionSwitch { get { return RelayConnected && (m_oDevice.GetRelayStatus(true)?.ignitionSwitch ?? false); } }
        public override bool IgnitionRelay { get { return RelayOutputClosed(r => r.starterRelayState); } set { if (RelayConnected) m_oDevice.SetStarterRelay(value); } }
        public override bool HornRelay { get { return RelayOutputClosed(r => r.hornRelayState); } set { if (RelayConnected) m_oDevice.SetHornRelay(value); } }
        public override bool LightRelay { get { return RelayOutputClosed(r => r.lightRelayState); } set { if (RelayConnected) m_oDevice.SetLightRelay(value); } }

        /// <summary>The vehicle battery and the backup (lithium) cell as the relay measures them (the handset without a relay).</summary>
        public override double CarBatteryVoltage { get { return RelayConnected ? (double?)m_oDevice.GetRelayStatus(true)?.carBatteryVoltage ?? 0 : (double?)m_oDevice.GetHandsetStatus(true)?.voltageIn ?? 0; } }
        public override double BackupBatteryVoltage { get { return RelayConnected ? (double?)m_oDevice.GetRelayStatus(true)?.lithBatteryVoltage ?? 0 : (double?)m_oDevice.GetHandsetStatus(true)?.lithBattVoltage ?? 0; } }
        /// <summary>The relay sees the engine running on its tachometer / alternator input.</summary>
        public override bool Tachometer { get { return EngineRunningOn(Protocol.RelayStatus.EngineRunCondition.ENGINE_ON_TACH_SIGNAL); } }
        public override bool AlternatorSwitch { get { return EngineRunningOn(Protocol.RelayStatus.EngineRunCondition.ENGINE_ON_ALTERNATOR); } }

        private bool EngineRunningOn(Protocol.RelayStatus.EngineRunCondition input)
        {
            Protocol.RelayStatus rs = RelayConnected ? m_oDevice.GetRelayStatus(true) : null;
            return rs != null && (rs.engineRunCondition & input) != 0;
        }

        private bool RelayOutputClosed(Func<Protocol.RelayStatus, Protocol.RelayStatus.RelayState> output)
        {
            Protocol.RelayStatus rs = RelayConnected ? m_oDevice.GetRelayStatus(true) : null;
            return rs != null && output(rs) == Protocol.RelayStatus.RelayState.CLOSED;
        }

        public override bool ClearRelayTimer() { return RelayConnected && m_oDevice.ClearRelayTestTimer() > 0; }
        public override bool ResetGrace() { return m_oDevice.ResetGracePeriods() > 0; }

        /// <summary>The handset's built-in flutter pump test (as Display runs its display test).</summary>
        public override bool PumpTest() { return HandsetCLST((int)Protocol.HandsetClst.FLUTTER_PUMP, -1); }

        /// <summary>Dry gas on the 250 series: the unit drives the gas valve itself (SupportsDryGas); a purge opens it.</summary>
        public override bool DryGasDetect() { DeviceStatus(SupportsDryGas ? "Dry gas supported." : "Dry gas not supported."); return SupportsDryGas; }
        public override bool DryGasPurge() { bool ok = SupportsDryGas && m_oDevice.ReleaseDryGas() > 0; DeviceStatus(ok ? "Dry gas released." : "Dry gas release failed."); return ok; }

        public bool SetHybridRelay(bool bClosed)
        {
            return RelayConnected && m_oDevice.SetHybridRelay(bClosed) > 0;
        }

        /// <summary>Clears the relay and camera serials the handset remembers as its last mates.</summary>
        public bool ClearLastKnownInfo()
        {
            return m_oDevice.ClearLastKnownDevices() > 0;
        }

        /// <summary>The camera's green, red or blue LED on (flashing shows as on) or off; "camera" is its red LED.</summary>
        public override bool SetCameraLED(SerDeviceComm.eLedTypes type, SerDeviceComm.eLedStates state)
        {
            if (!CameraConnected)
                return false;
            L250.CameraLedType led = type == SerDeviceComm.eLedTypes.Green ? L250.CameraLedType.GREEN
                : type == SerDeviceComm.eLedTypes.Blue ? L250.CameraLedType.BLUE : L250.CameraLedType.RED;
            return m_oDevice.SetRtuLed(led, state != SerDeviceComm.eLedStates.Off, Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE) > 0;
        }

        public override bool TakePicture()
        {
            return CameraConnected ? m_oDevice.CameraAcquireImage() > 0 : PAM_TakePicture();
        }

        /// <summary>A photo from the PAMv3 controller's camera.</summary>
        public bool PAM_TakePicture()
        {
            return HmbConnected && m_oDevice.CameraAcquireImage(Protocol.DeviceType.PRO_MMU_BASE_DEVICE) > 0;
        }

        /// <summary>The newest photo the handset holds.</summary>
        public override Image GetPicture()
        {
            L250.Image250 last = GetImages().LastOrDefault();
            if (last == null || last.imageData == null || last.imageData.Length == 0)
                return null;
            try
            {
                return Image.FromStream(new MemoryStream(last.imageData));
            }
            catch (ArgumentException)
            {
                return null;
            }
        }

        public override bool StoreClientImage() { return CameraConnected && m_oDevice.CameraStoreClientImage() > 0; }
        public override bool ClearClientImage() { return CameraConnected && m_oDevice.CameraClearClientImage() > 0; }

        public void MMU_SetServerPort()
        {
            ushort port;
            if (ushort.TryParse(m_oClientData.getWirelessPort(), out port))
                m_oDevice.WdmsSetPort(port);
        }

        public void MMU_StartWdmsConnection()
        {
            m_oDevice.WdmsStart();
        }

        /// <summary>The PAMv3 controller and sampler hold the same options.</summary>
        public bool PAMVerifyOptions()
        {
            Protocol.PamV3Options controller = m_oDevice.GetPAMV3Options(Protocol.DeviceType.PRO_MMU_BASE_DEVICE);
            Protocol.PamV3Options sampler = m_oDevice.GetPAMV3Options(Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE);
            return controller != null && sampler != null && controller.ToByteArray().SequenceEqual(sampler.ToByteArray());
        }

        public override bool SetServiceProvider(Protocol.ServiceProvider oProvider)
        {
            return oProvider != null && m_oDevice.SetServiceProvider(ref oProvider) > 0;
        }

        /// <summary>
        /// Writes an event log file from events (and their photos, in event order) recovered as JSON from the
        /// link logs; it becomes the cached log.
        /// </summary>
        private bool RebuildEventLog(string sEventsJson, string sImagesJson)
        {
            List<LSA_DeviceCommon.SerializableEventLogDetailItem> events;
            List<LSA_DeviceCommon.SerializableEventLogDetailImage> images;
            try
            {
                events = JsonConvert.DeserializeObject<List<LSA_DeviceCommon.SerializableEventLogDetailItem>>(sEventsJson) ?? new List<LSA_DeviceCommon.SerializableEventLogDetailItem>();
                images = string.IsNullOrWhiteSpace(sImagesJson) ? new List<LSA_DeviceCommon.SerializableEventLogDetailImage>()
                    : JsonConvert.DeserializeObject<List<LSA_DeviceCommon.SerializableEventLogDetailImage>>(sImagesJson);
            }
            catch (JsonException ex)
            {
                DeviceStatus("The event log text could not be read: " + ex.Message);
                return false;
            }
            int next = 0;
            foreach (LSA_DeviceCommon.SerializableEventLogDetailItem e in events.Where(e => e.EventImage == null))
                if (next < images.Count)
                    e.EventImage = images[next++];
            LSA_DeviceCommon.cEventLogSerializable log = new LSA_DeviceCommon.cEventLogSerializable { Events = events, ServiceDate = DateTimeOffset.Now };
            string dir = LSA_DeviceCommon.cLSAX.EventLogDirectory ?? Path.GetTempPath();
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, "Rebuilt_" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".ev2");
            log.FileName = Path.GetFileName(file);
            LSA_DeviceCommon.cEventLogSerializable.EncryptEventlog(log, file);
            m_oEventLogCache = log;
            DeviceStatus("Event log rebuilt: " + file);
            return true;
        }

        public override eFirmwareUpdateResult CheckForFirmwareUpdate(LSA_DeviceCommon.cDeviceOptionDR oDeviceOptions, LSA_DeviceCommon.cClientOptionDR oClientOptions, string sFile)
        {
            return CheckForFirmwareUpdateFromRepository(m_oFirmwareRepository);
        }

        #region Debugging
        /// <summary>The link log (LLF) records every packet from now on.</summary>
        public void enableDLLDebugging()
        {
            m_oDevice.SetLogLevel(L250.LogLevel.VERBOSE);
            WriteLLF("DBG - DLL debugging enabled", true);
        }
        #endregion

        #region MMU (PAM) service steps
        /// <summary>
        /// Writes the client the MMU is serviced for into it: the vehicle and jurisdiction into the handset
        /// options (and the PAMv3 options when a sampler board is on), the client's ID and names into the handler.
        /// </summary>
        public bool MMU_WriteClientInfo(MMUServiceArgs oArgs)
        {
            if (oArgs == null)
                return false;
            bool ok = true;
            if (HandsetConnected)
            {
                Protocol.HandsetOptions hs = m_oDevice.GetHandsetOptions();
                if (hs == null)
                    return false;
                hs.vehicleId = (ulong)Math.Max(0, oArgs.VehicleID);
                hs.jurisdictionId = (ushort)Math.Max(0, oArgs.JurisdictionID);
                ok = m_oDevice.SetHandsetOptions(ref hs) > 0;
            }
            if (ok && SamplerBoardConnected)
            {
                Protocol.PamV3Options pam = m_oDevice.GetPAMV3Options(Protocol.DeviceType.PRO_MMU_BASE_DEVICE);
                if (pam == null)
                    return false;
                pam.vehicleId = (ulong)Math.Max(0, oArgs.VehicleID);
                pam.jurisdictionId = (ushort)Math.Max(0, oArgs.JurisdictionID);
                ok = m_oDevice.SetPAMV3Options(ref pam, Protocol.DeviceType.PRO_MMU_BASE_DEVICE) > 0;
            }
            if (!ok)
            {
                DeviceStatus("Failed to write the client information.");
                return false;
            }
            m_bServiceWasRun = true;
            ClientID = oArgs.ClientID;
            VehicleID = oArgs.VehicleID;
            FirstName = oArgs.ClientFirstName;
            LastName = oArgs.ClientLastName;
            return true;
        }

        /// <summary>
        /// Builds the MMU's options (the unit's option set, the vehicle and jurisdiction of oArgs, the client's
        /// programmed test times) and writes them to the handset, camera and PAM parts (a PAMv3 MMU has no handset:
        /// its block is built from the option set alone). bRemoval (deinstall, the old unit of an exchange) writes
        /// no test plan.
        /// </summary>
        public bool MMU_SetOptions(MMUServiceArgs oArgs, bool bRemoval)
        {
            if (oArgs == null)
                return false;
            // Without a handset its block starts empty and the camera unit (if any) gives its own block.
            Protocol.HandsetOptions hs = HandsetConnected ? m_oDevice.GetHandsetOptions() : new Protocol.HandsetOptions();
            Protocol.CameraOptions cam = m_oDevice.GetCameraOptions(HandsetConnected ? Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE : Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE);
            Protocol.Engineering eng = m_oDevice.GetHandsetEngineering();
            if (hs == null || eng == null)
            {
                DeviceStatus("No options returned from device.");
                return false;
            }
            Protocol.PamV3Options pam = SamplerBoardConnected ? m_oDevice.GetPAMV3Options(Protocol.DeviceType.PRO_MMU_BASE_DEVICE) : null;
            Protocol.MmuOptions mmu = new Protocol.MmuOptions();
            List<LSA_DeviceCommon.cProgramTestTime> times = bRemoval ? new List<LSA_DeviceCommon.cProgramTestTime>()
                : (oArgs.ProgramTestTimes ?? new List<LSA_DeviceCommon.cProgramTestTime>()).Where(x => x != null && x.Enable).ToList();
            SortedDictionary<string, object> dict = GetOptionsDictionaryFromOptions(hs, cam, eng);
            Protocol.SystemType sysType = SamplerBoardConnected || HmbConnected || CellAppConnected ? Protocol.SystemType.PAM_V2 : hs.L250_systemType;
            OnOptionsUploadCount(new OptionsUploadArgs { iPercentComplete = 10 });
            bool built = pam != null
                ? buildOptions(ref hs, ref cam, ref eng, ref pam, sysType, oArgs.JurisdictionID, oArgs.VehicleID, null, null, times, dict)
                : buildOptions(ref hs, ref cam, ref eng, ref mmu, sysType, oArgs.JurisdictionID, oArgs.VehicleID, null, null, times, dict);
            if (!built)
                return false;
            OnOptionsUploadCount(new OptionsUploadArgs { iPercentComplete = 50 });
            bool ok = SetAllOptions(ref hs, ref cam, ref eng, ref pam, pam == null ? mmu : null);
            OnOptionsUploadCount(new OptionsUploadArgs { iPercentComplete = 100 });
            if (!ok)
                NotifyDeviceFailure("Failed to set the MMU options.");
            return ok;
        }
        #endregion
    }
}
