/*
 * Drives an L250-family set of units (handset, relay, camera, MMU base, PAMv3 sampler, RTU)
 * through the shared m_oDevice link and presents it as a Device. Most settings read the current
 * handset options, change one field and write the whole block back with SetHandsetOptions, so the
 * other fields keep their values. ConnectForBuild drops any old link, probes each unit, reports
 * serials and firmware, picks the serial kept in m_sLastSerial, then marks the device connected
 * and records firmware versions. QS_SetOptions builds the option blocks with retries and then adds
 * the event-clear window, an encoded time zone and four DST transition times before writing to the
 * handset and, if a sampler is present, to the PAM base. SetTimeZoneForInstallLikeServices repeats
 * only the time zone and DST steps on option blocks the caller passes in.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading;
using System.ComponentModel;
using System.Linq;
using SerDeviceComm;
using PlusDomain;
using PlusClientData;
using PlusResource;
using LSA_DeviceCommon;
using PlusCommon;
using L250_DLL;
using static L250_DLL.Protocol;
using PlusDataTransfer;
using Newtonsoft.Json;
using PlusDeviceHandler;

namespace PlusDeviceHandler
{
    public partial class FC250 : Device
    {
        #region instance vars

        /// <summary>
        /// The getter treats every HumMethod other than OFF as enabled. The setter writes only
        /// CONTINUOUS or OFF, so setting true replaces any other non-OFF mode with CONTINUOUS.
        /// </summary>
        public override bool HumEnable
        {
            get
            {
                return m_oDevice.GetHandsetOptions().humEnabled != HumMethod.OFF;
            }
            set
            {
                // Read-modify-write: the full options block is fetched so that SetHandsetOptions
                // sends back every other handset setting unchanged.
                HandsetOptions hsOptions = m_oDevice.GetHandsetOptions();
                if (value)
                {
                    hsOptions.humEnabled = HumMethod.CONTINUOUS;
                }
                else
                {
                    hsOptions.humEnabled = HumMethod.OFF;
                }
                m_oDevice.SetHandsetOptions(ref hsOptions);
            }
        }

        public override bool SupportsKeypad
        {
            get
            {
                return true;
            }
        }

        public override bool SupportsLightBar
        {
            get
            {
                return true;
            }
        }

        public override bool SupportsBypassSwitch
        {
            get
            {
                return false;
            }
        }

        public override bool SupportsCellHeaterTest
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// The answer follows the live handset connection, so it can change between two reads.
        /// </summary>
        public override bool SupportsBackupBatteryTest
        {
            get
            {
                if (HandsetConnected)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        public override bool SupportsFirmwareUpdate
        {
            get
            {
                return true;
            }
        }

        public override bool SupportsTemperatureSettings
        {
            get
            {
                return false;
            }
        }

        public override bool SupportsIgnitionModes
        {
            get
            {
                return false;
            }
        }

        public override bool SupportsAlternatorModes
        {
            get
            {
                return false;
            }
        }

        public override bool SupportsCLST
        {
            get
            {
                return true;
            }
        }

        public override bool SupportsEVCable
        {
            get
            {
                // The relay is asked on every read, so the result depends on the relay connected
                // at that moment.
                return m_oDevice.RelaySupportsEvCable();
            }
        }

        public override PlusDomain.UnitTypeID UnitType
        {
            get
            {
                // Reports the same unit type as HandsetUnitType.
                return UnitTypeID.SL_500_70;
            }
        }

        public override bool CameraPower
        {
            get
            {
                // A missing relay status reads as camera power off instead of throwing.
                RelayStatus relayStatus = m_oDevice.GetRelayStatus();
                if (relayStatus == null)
                {
                    return false;
                }
                return relayStatus.cameraPowerOn;
            }
            set
            {
                // NO-OP:  Do not turn camera power on/off independently from relay power
                // except during camera stability / SH414 checks
            }
        }

        public override bool FuelCellRequiresCompensation
        {
            get { return false; }
        }

        /// <summary>
        /// Each of the unit type properties below returns a fixed ID, whether or not that unit is
        /// connected.
        /// </summary>
        public UnitTypeID HandsetUnitType
        {
            get
            {
                return UnitTypeID.SL_500_70;
            }
        }

        public UnitTypeID RelayUnitType
        {
            get
            {
                return UnitTypeID.Relay2;
            }
        }

        public UnitTypeID CameraUnitType
        {
            get
            {
                return UnitTypeID.CM500_70;
            }
        }

        public UnitTypeID MMUBaseUnitType
        {
            get
            {
                return UnitTypeID.MMU_Base;
            }
        }

        public UnitTypeID PAMv3ControllerUnitType
        {
            get
            {
                return UnitTypeID.PAMV3_Controller;
            }
        }

        public UnitTypeID PAMv3SamplerUnitType
        {
            get
            {
                return UnitTypeID.PAMV3_Sampler;
            }
        }

        public UnitTypeID RTUUnitType
        {
            get
            {
                return UnitTypeID.RTU;
            }
        }

        public override bool IsConnected
        {
            get
            {
                // Once m_isConnected is true (set by ConnectForBuild or the setter), the live
                // probe is skipped until the flag is cleared.
                if (m_isConnected) return true;
                return Any250DeviceConnected();
            }
            protected set
            {
                m_isConnected = value;
            }
        }

        /// <summary>
        /// Gets or sets the minimum engine speed (RPMs)
        /// </summary>
        /// <value>The minimum engine speed.</value>
        public string MinTach
        {
            get
            {
                // Null means the handset options could not be read; otherwise minTachFreq is
                // returned as a decimal string, for example 800 becomes "800".
                HandsetOptions hsOptions = m_oDevice.GetHandsetOptions();
                if (hsOptions == null)
                {
                    return null;
                }
                return hsOptions.minTachFreq.ToString();
            }

            set
            {
                HandsetOptions hsOptions = m_oDevice.GetHandsetOptions();
                if (hsOptions != null)
                {
                    UInt32 minRPM = 0;
                    // Text that does not parse as UInt32 ("abc", "-5", or a number above
                    // 4294967295) leaves minTachFreq as it was, but the options block is still
                    // written back.
                    if (UInt32.TryParse(value, out minRPM))
                    {
                        hsOptions.minTachFreq = minRPM;
                    }
                    m_oDevice.SetHandsetOptions(ref hsOptions);
                }
            }
        }

        public eEngineRunType EngineRunType
        {
            get
            {
                // Any RunMethod without a case here is reported as VOLT.
                RunMethod runType = m_oDevice.GetHandsetOptions().L250_runMethod;
                switch (runType)
                {
                    case RunMethod.ALT:
                        return eEngineRunType.ALT;
                    case RunMethod.TACH:
                        return eEngineRunType.TACH;
                    case RunMethod.VOLT:
                        return eEngineRunType.VOLT;
                    case RunMethod.VOLT_RISE:
                        return eEngineRunType.RISEVOLT;
                    default:
                        return eEngineRunType.VOLT;
                }
            }
            set
            {
                // A value with no branch below leaves L250_runMethod unchanged, but the flag and
                // the write after it still happen.
                HandsetOptions hsOptions = m_oDevice.GetHandsetOptions();
                if (value == eEngineRunType.ALT)
                {
                    hsOptions.L250_runMethod = RunMethod.ALT;
                }
                else if (value == eEngineRunType.TACH)
                {
                    hsOptions.L250_runMethod = RunMethod.TACH;
                }
                else if (value == eEngineRunType.VOLT)
                {
                    hsOptions.L250_runMethod = RunMethod.VOLT;
                }
                else if (value == eEngineRunType.RISEVOLT)
                {
                    hsOptions.L250_runMethod = RunMethod.VOLT_RISE;
                }

                // The service flag is set before the write, so it stays true even if
                // SetHandsetOptions fails.
                m_bServiceWasRun = true;
                m_oDevice.SetHandsetOptions(ref hsOptions);
            }
        }

        public override bool ForceRecall
        {
            get
            {
                return m_oFlexFieldCache.ForceRecall;
            }
            set
            {
                // Each assignment is persisted at once through saveFlexField instead of waiting
                // for a later save.
                m_oFlexFieldCache.ForceRecall = value;
                saveFlexField();
                return;
            }
        }

        public L250_DLL.Protocol.Engineering.ManufacturingConfig manufacturerID
        {
            get
            {
                // The engineering block is read from the handset on every access; nothing is
                // cached here.
                return m_oDevice.GetHandsetEngineering().L250_manufacturingConfig;
            }
        }

        public override bool SupportsEventlogCaching
        {
            get
            {
                return true;
            }
        }

        public override bool CameraMustBeSwapped
        {
            get
            {
                // Plain backing-field property; nothing here reads or enforces the value.
                return m_bCameraMustBeSwapped;
            }
            set
            {
                m_bCameraMustBeSwapped = value;
            }
        }

        /// <summary>
        /// Gets or sets the parent form.  Some device implementations require communications
        /// and/or thread interop on a special form (e.g., NTS_250 driver on Form_CommStatus).
        /// </summary>
        public Form ParentForm
        {
            get
            {
                return m_oParentForm;
            }
            set
            {
                m_oParentForm = value;
            }
        }
        #endregion


        #region specific device functions
        /// <summary>
        /// Injects an event into the device for transfer.
        /// </summary>
        /// <param name="eventID">Event id.</param>
        /// <returns>True if successful; otherwise, false.</returns>
        public override bool InsertEvent(EventLogCodeID eventID)
        {
            // Uses the current local time and passes on to the overload below.
            return InsertEvent(eventID, DateTime.Now);
        }

        /// <summary>
        /// Injects an event into the device for transfer
        /// </summary>
        /// <param name="eventID">Event id.</param>
        /// <param name="eventTime">Event time.</param>
        /// <returns>True if successful; otherwise, false.</returns>
        public override bool InsertEvent(EventLogCodeID eventID, DateTime eventTime)
        {
            // Event value zero is the default for callers that have no value to attach.
            return InsertEvent(eventID, eventTime, 0);
        }

        /// <summary>
        /// Injects an event into the device for transfer
        /// </summary>
        /// <param name="eventID">Event id.</param>
        /// <param name="eventTime">Event time.</param>
        /// <param name="eventValue">Event value.</param>
        /// <returns>True if successful; otherwise, false.</returns>
        public override bool InsertEvent(EventLogCodeID eventID, DateTime eventTime, int eventValue)
        {
            // The event code goes through UInt16 into the Events enum, and Convert.ToUInt16 throws
            // OverflowException for an eventValue below 0 or above 65535. Success means
            // InjectEvent returned a positive count for the handset target.
            return m_oDevice.InjectEvent(L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, L250.EventDeviceMask.HANDSET, eventTime, (Events)(UInt16)eventID, System.Convert.ToUInt16(eventValue), 0, true) > 0;
        }

        /// <summary>
        /// Evils the in memory data, settings, ect. This is not the same as evil memory.
        /// </summary>
        public override void ResetMemory()
        {
            // Three separate wipes run in order: the handset flex field, the log (called with
            // PRO_NULL_DEVICE and true), then the handset photos. None of the results are checked.
            m_oDevice.ZapFlexField(L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE);
            m_oDevice.ClearLog(L250_DLL.Protocol.DeviceType.PRO_NULL_DEVICE, true);
            m_oDevice.HandsetClearPhotos();
        }

        /// <summary>
        /// Turns the speaker on/off
        /// </summary>
        /// <param name="bSpeakerState">if set to <c>true</c> [b speaker state].</param>
        /// <returns>True if successful; otherwise, false.</returns>
        public override bool Speaker(bool bSpeakerState)
        {
            // The first connected unit plays the alert: RTU, then camera (firmware 1100 or later),
            // then handset tune, then relay tone. For example, a camera at firmware 1050 with a
            // handset attached falls through to the handset tune.
            if (bSpeakerState)
            {
                if (RTUConnected)
                {
                    return (m_oDevice.L250PlayWave(CameraAudioPhrases.NY_AUDIO_ALERT, L250_DLL.Protocol.DeviceType.PRO_FC250_RTU_DEVICE) > 0);
                }
                else if (CameraConnected && m_oDevice.cameraInfo.firmwareVersion >= 1100) // Camera will play NASA/OSHA tone if FC250 is beeping
                {
                    return m_oDevice.L250PlayWave(CameraAudioPhrases.NY_AUDIO_ALERT, L250_DLL.Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE) > 0;
                }
                else if (HandsetConnected)
                {
                    return (m_oDevice.HandsetPlayTune(HandsetTunes.TUNE_SERVICE_DONE) > 0);
                }
                else if (RelayConnected)
                {
                    if (m_oDevice.PlayRelayTone() > 0)
                        return true;
                    else
                        return false;
                }
                else
                {
                    return false;
                }
            }
            else
            {
                // Turning the speaker off is done by PowerDown, and it always reports success.
                PowerDown();
                return true;
            }
        }

        /// <summary>
        /// Turns the speaker on/off for Relay0 / Bluetooth
        /// </summary>
        /// <param name="bSpeakerState">if set to <c>true</c> [b speaker state].</param>
        /// <returns>True if successful; otherwise, false.</returns>
        public override bool RelaySpeaker(bool bSpeakerState)
        {
            if (bSpeakerState)
            {
                // Unlike Speaker, only the relay tone is tried; with no relay the result is false.
                if (RelayConnected)
                {
                    if (m_oDevice.PlayRelayTone() > 0)
                        return true;
                    else
                        return false;
                }
                else
                {
                    return false;
                }
            }
            else
            {
                PowerDown();
                return true;
            }
        }

        /// <summary>
        /// Turns the bar on/off
        /// </summary>
        /// <param name="bDisplayState">if set to <c>true</c> [b display state].</param>
        /// <returns>True if successful; otherwise, false.</returns>
        public override bool Display(bool bDisplayState)
        {
            // The on path returns what HandsetCLST reports; the off path uses PowerDown and always
            // returns true, like Speaker and Display.
            if (bDisplayState)
            {
                return HandsetCLST(7, -1);
            }
            else
            {
                PowerDown();
                return true;
            }
        }

        /// <summary>
        /// Turns the cell heater on/off
        /// </summary>
        /// <param name="bHeaterState">if set to <c>true</c> [b heater state].</param>
        public override void CellHeater(bool bHeaterState)
        {
            // Off shares PowerDown with the off paths of Speaker, RelaySpeaker and Display.
            if (bHeaterState)
                m_oDevice.StartWarmup();
            else
                PowerDown();
        }

        /// <summary>
        /// Perform instrument circuit calibration with our without the dry gas.
        /// </summary>
        /// <param name="bDryGasEnable">if set to <c>true</c> [b dry gas enable].</param>
        public override void SimulatorTest(bool bDryGasEnable)
        {
            // Only the dry-gas choice comes from the caller; verbose output is always off. The
            // test itself is run by StabilityTest.
            SerDeviceComm.cCalibrationProperties calProps = new SerDeviceComm.cCalibrationProperties();
            //V3 using calibration option specified by the calling place.
            calProps.DryGasEnable = bDryGasEnable;
            calProps.VerboseCalibrationInfo = false;

            StabilityTest(calProps);
        }

        /// <summary>
        /// Cram all possible events to the handset
        /// </summary>
        /// <returns>True if successful; otherwise, false.</returns>
        public override bool CramAllEvents()
        {
            DeviceStatus("Starting 250 event injection. (This may take a few moments...)", false);

            // Every Events value except the two sentinel members EVENT_MAX_EVENT and
            // EVENT_LAST_EVENT is injected once, in enum order.
            var allEvents = from Events evt in Enum.GetValues(typeof(Events)) where evt != Events.EVENT_MAX_EVENT && evt != Events.EVENT_LAST_EVENT select evt;

            foreach(Events injectedEvent in allEvents)
            {
                // A failed injection is reported and the loop moves on; the method still returns
                // true at the end.
                if (m_oDevice.InjectEvent(L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, L250.EventDeviceMask.HANDSET, DateTime.Now, injectedEvent) <= 0)
                {
                    DeviceStatus("Failed to inject event - " + injectedEvent.ToString(), false);
                }
            }

            DeviceStatus("Event injection finished.", false);
            return true;
        }

        /// <summary>
        /// Cram the given number of events to the handset
        /// </summary>
        /// <param name="numEvents">How many events to inject</param>
        /// <returns>True if successful; otherwise, false.</returns>
        public override bool CramFullEvents(int numEvents)
        {
            // Progress text appears only under the Service program; a null m_oClientData makes the
            // comparison false and skips it.
            if (m_oClientData?.GetExecutingProgram() == ProgramSource.Service)
                DeviceStatusMessage("Injecting Events...", false);

            // Counts from 1 so the status reads "i/numEvents". A numEvents of zero or less injects
            // nothing and returns true.
            for (int i = 1; i <= numEvents; i++)
            {
                // The first failed injection ends the run with false, leaving the events already
                // injected in place.
                if (m_oDevice.InjectEvent(L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE, L250.EventDeviceMask.HANDSET, DateTime.Now, Events.BAC_BEFORE_STARTUP_EVENT) <= 0)
                {
                    return false;
                }
                // Cancellation is checked after each injection, so the count shown includes the
                // event just sent. Cancelling during the first of 3 reports "1/3".
                if (CancelService)
                {
                    DeviceStatus("Event injection cancelled at " + i.ToString() + "/" + numEvents.ToString(), false);
                    return false;
                }
                if (m_oClientData?.GetExecutingProgram() == ProgramSource.Service)
                    DeviceStatus("Injected event " + i.ToString() + "/" + numEvents.ToString(), true);
            }
            return true;
        }

        /// <summary>
        /// Cram photos to the handset
        /// </summary>
        /// <returns>True if successful; otherwise, false.</returns>
        public override bool CramPhotos(int iImagesRequested)
        {
            // Photos are made by injecting camera events, so there is nothing to do without a
            // camera.
            if (!CameraConnected)
            {
                DeviceStatus("No camera was detected.", false);
                return false;
            }

            int photoCount = 0;

            DeviceStatus("Starting 250 photo injection. (This may take a few moments...)", false);
            for (int i = 0; i < iImagesRequested; i++)
            {
                // The camera event uses UTC time, while the handset injections above use local
                // time. The return value is not checked here.
                m_oDevice.InjectEvent(L250_DLL.Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE, L250.EventDeviceMask.CAMERA,
                    DateTime.Now.ToUniversalTime(), Events.EVENT_HS_BAC_PASS);
                // Each photo takes at least 3 s, so 100 photos take at least 300 s.
                Thread.Sleep(3000);

                // 500 photos in camera memory? Cycle camera power and do it again.
                photoCount++;
                // After every 500th injection the camera power is cycled and given 25 s before
                // continuing. For 1200 photos this happens after photo 500 and photo 1000.
                if (photoCount > 499)
                {
                    m_oDevice.CycleHandsetCameraPower();
                    Thread.Sleep(25000);
                    photoCount = 0;
                }
            }
            DeviceStatus("Photo injection finished.", false);
            return true;
        }

        /// <summary>
        /// Clears the device calibration
        /// </summary>
        /// <returns>True if successful; otherwise, false.</returns>
        public bool ClearCalibration()
        {

            // With neither handset nor sampler connected nothing is cleared, yet the result is
            // true.
            if (HandsetConnected || SamplerBoardConnected)
            {
                try
                {
                    m_oDevice.ZapCalibrationInfo();
                }
                catch (Exception)
                {
                    // Any exception from the wipe becomes a false result instead of reaching the
                    // caller.
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Connects to the device in preperation for firmware update.
        /// </summary>
        /// <param name="bVMS"></param>
        /// <returns>True if the connection is successful; otherwise, false.</returns>
        public override bool ConnectForBuild(bool bVMS = false)
        {
            // The old link and serial are dropped so that everything reported below comes from
            // this probe.
            m_oDevice.Disconnect();
            m_sLastSerial = string.Empty;
            if (Any250DeviceConnected(bVMS))
            {
                // Camera power is switched on before the handset and relay are reported, which
                // gives the camera that time to appear before the wait loop below.
                m_oDevice.CameraPowerOn();
                // Records whether a handset was present at the start; the cell-mode wait further
                // down runs only in that case.
                bool isHandsetConnected = false;
                if (HandsetConnected)
                {
                    isHandsetConnected = true;
                    DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt2301_HandsetSerial) + HandsetSerialNumber);
                    DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt2459_HandsetFirmware) + formatFwRevision(m_oDevice.handsetInfo.firmwareVersion));
                    if (IsHandsetBootloader)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3847_HandsetBootloader) + HandsetBootVersion.ToString());
                    }
                    if (m_oDevice.handsetInfo.isBootUpdater == true)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3848_HandsetBootloaderUpdate));
                    }
                    // The handset serial has first claim on m_sLastSerial; relay and camera fill
                    // it only while it is still blank.
                    m_sLastSerial = formatSerial(m_oDevice.handsetInfo.serial);
                }
                else
                {
                    // In VMS mode a missing unit is not reported as offline.
                    if (!bVMS)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt2460_HandsetOffline));
                    }
                }
                if (RelayConnected)
                {
                    DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt2302_RelaySerial) + RelaySerialNumber);
                    DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt2461_RelayFirmware) + formatFwRevision(m_oDevice.relayInfo.firmwareVersion));
                    // use relay info if not set by handset
                    if (string.IsNullOrWhiteSpace(m_sLastSerial))
                    {
                        m_sLastSerial = formatSerial(m_oDevice.relayInfo.serial);
                    }
                    if (IsRelayBootloader)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3849_RelayBootloader) + RelayBootVersion.ToString());
                    }
                    if (m_oDevice.relayInfo.isBootUpdater == true)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3850_RelayBootloaderUpdate));
                    }
                }
                else
                {
                    if (!bVMS)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt2462_RelayOffline));
                    }
                }
                int iRetries;
                // Polls for the camera up to 5 times, 500 ms apart (at most 2.5 s), and not at all
                // in VMS mode.
                for (iRetries = 5; !CameraConnected && iRetries > 0 && !bVMS; iRetries--)
                {
                    System.Threading.Thread.Sleep(500);
                }
                if (CameraConnected)
                {
                    DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt2303_CameraSerial) + CameraSerialNumber);
                    DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt2464_CameraFirmware) + formatFwRevision(m_oDevice.cameraInfo.firmwareVersion));
                    // use camera info if not set by other device
                    if (string.IsNullOrWhiteSpace(m_sLastSerial))
                    {
                        m_sLastSerial = formatSerial(m_oDevice.cameraInfo.serial);
                    }
                    if (IsCameraBootloader)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3851_CameraBootloader) + CameraBootVersion.ToString());
                    }
                    if (m_oDevice.cameraInfo.isBootUpdater == true)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3852_CameraBootloaderUpdate));
                    }
                }
                else
                {
                    if (!bVMS)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt2463_CameraOffline));
                        if (RelayConnected)
                        {
                            try
                            {
                                // GetRelayStatus is called once per line, so the two values come
                                // from separate reads.
                                WriteLLF("DBG - Relay.cameraPowerOn: " + m_oDevice.GetRelayStatus().cameraPowerOn.ToString());
                                WriteLLF("DBG - Relay.handsetPowerOn: " + m_oDevice.GetRelayStatus().handsetPowerOn.ToString());
                            }
                            catch (Exception)
                            {
                                // Do nothing, no harm, no foul
                            }
                        }
                    }
                }
                // Cell and HMB both print MMUBaseSerialNumber, each with its own label.
                if (HmbConnected || CellAppConnected)
                {
                    if (CellAppConnected)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3853_CellSerial) + MMUBaseSerialNumber);
                    }
                    if (HmbConnected)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3966_MMUSerial) + MMUBaseSerialNumber);
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3964_MMUFirmware) + formatFwRevision(m_oDevice.pamV3ControllerInfo.firmwareVersion));
                    }
                    if (SamplerBoardConnected)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3959_PAMv3SamplerSerial) + PAMV3SamplerBoardSerialNumber);
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3960_PAMv3SamplerFirmware) + formatFwRevision(m_oDevice.pamV3SamplerInfo.firmwareVersion));
                        if (m_oDevice.pamV3SamplerInfo.isBootloader)
                        {
                            DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3961_PAMv3SamplerBootloader));
                        }
                        // Unlike the other units, the sampler serial replaces m_sLastSerial even
                        // if one was already chosen.
                        m_sLastSerial = formatSerial(m_oDevice.pamV3SamplerInfo.serial);
                    }
                    if (IsMmuBootloader)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3855_CellBootloader));
                    }
                    // A handset that was present at the start, with a cell but no sampler, is
                    // waited on. Utils.Retry polls HandsetConnected with a 1000 ms delay, up to
                    // 10 attempts.
                    if (isHandsetConnected && !SamplerBoardConnected && !bVMS)
                    {
                        DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3856_CellInOperatorMode));
                        if (Utils.Retry(x => HandsetConnected, 10, 1000))
                        {
                            DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3857_HandsetSerial) + HandsetSerialNumber);
                            DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt2459_HandsetFirmware) + formatFwRevision(m_oDevice.handsetInfo.firmwareVersion));
                            // A handset that comes back after the wait replaces the serial chosen
                            // so far, including a sampler serial.
                            m_sLastSerial = formatSerial(m_oDevice.handsetInfo.serial);
                        }
                        else
                        {
                            DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3858_TimeoutHandset));
                        }
                    }
                }

                // From here IsConnected returns true without probing.
                m_isConnected = true;
                if (string.IsNullOrWhiteSpace(m_sLastSerial))
                {
                    // Fallback when no unit gave a serial: the formatted value for serial 0.
                    m_sLastSerial = formatSerial(0);
                }
                WriteLLF("DBG - TerminalID - " + m_oClientData.GetSettingsLocationCur().TerminalId.ToString());
                DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3860_ConnectedWithFirmware));
                if (HandsetConnected)
                {
                    // This summary prints raw firmware numbers, while the lines above use
                    // formatFwRevision.
                    DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3861_Handset) + m_oDevice.handsetInfo.firmwareVersion.ToString());
                }
                if (RelayConnected)
                {
                    DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3862_Relay) + m_oDevice.relayInfo.firmwareVersion.ToString());
                }
                if (CameraConnected)
                {
                    DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3863_Camera) + m_oDevice.cameraInfo.firmwareVersion.ToString());
                }
                if (HmbConnected)
                {
                    DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt3864_Base) + m_oDevice.pamV3ControllerInfo.firmwareVersion.ToString());
                }
                if (vmsRelayConnected)
                {
                    DeviceStatus("VMSM: " + m_oDevice.vmsInfo.firmwareVersionString);
                }
                if (ISAMConnected)
                {
                    DeviceStatus("ISAM: " + m_oDevice.isamInfo.firmwareVersionString);
                }
                if (RTUConnected)
                {
                    DeviceStatus("RTU: " + m_oDevice.rtuInfo.firmwareVersionString);
                }

                // CR-2388 Start warmup on cell heater as soon as possible, to get a head start
                // If we're already in warmup or beyond, this does nothing(message is eaten)
                m_oDevice.StartWarmup();

                // Make sure we're connected to the right unit if camera is wireless 
                if (IsWirelessCamera())
                    RestartWdmsConnection();

                // The handset firmware version is recorded every time; the PAM base and sampler
                // versions are recorded only when a sampler is present and otherwise keep their
                // earlier values.
                m_iFwVersionOnConnect = HandsetFirmwareVersion;
                if (SamplerBoardConnected)
                {
                    m_iPAMV3BaseFwVersionOnConnect = m_oDevice.pamV3ControllerInfo.firmwareVersion;
                    m_iPAMV3SamplerFwVersionOnConnect = m_oDevice.pamV3SamplerInfo.firmwareVersion;
                }
            }
            else
            {
                // No unit found: m_isConnected stays as it was and false is returned.
                DeviceStatus(m_oClientData.LangResource.GetTextC(ResTextClient.txt2465_HandsetAndRelayOffline));
                return false;
            }
            return true;
        }

        #region quickstart

        /// <summary>
        /// Builds and writes the handset, camera, engineering and PAMv3 option blocks for a
        /// quickstart. The jurisdiction comes from m_oClientData, and the run method comes from the
        /// engineRunType argument.
        /// </summary>
        public bool QS_SetOptions(int iClientFeeGroupID, int iJurisdictionID, long iVehicleID,
            EngineRunTypeID engineRunType, SortedDictionary<string, dynamic> oDeviceOptions, cClientOptionDR oClientOptions)
        {
            // Enum.IsDefined accepts only values that are named members of EngineRunTypeID, so an
            // undefined integer stops the method before any device read.
            if(!Enum.IsDefined(typeof(EngineRunTypeID), engineRunType))
            {
                DeviceStatus("Invalid engine run type returned for the selected vehicle.");
                return false;
            }

            HandsetOptions hsOptions = m_oDevice.GetHandsetOptions();
            CameraOptions cameraOptions = m_oDevice.GetCameraOptions(L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE);
            // Reports 20% progress once the first two option blocks have been read.
            OnUpdateProgress(new ProgressChangedEventArgs(20, 0));
            Engineering hsEng = m_oDevice.GetHandsetEngineering();
            PamV3Options mmuV3Options = m_oDevice.GetPAMV3Options(L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE);

            // The baseline limit is zeroed before buildOptions runs, so every retry starts from
            // zero unless buildOptions changes it.
            hsEng.baselineEmiLimit = 0;

            // The run type is cast to RunMethod by its numeric value and restored after
            // buildOptions, so the caller's choice wins over whatever buildOptions sets.
            RunMethod originalMethod = (RunMethod)engineRunType;

            // buildOptions is tried up to 3 times; the attempt counter is not used, and the same
            // ref blocks are passed each time, so a retry sees changes made by an earlier failed
            // attempt.
            bool optionsSet = Utils.Retry((int attemptsLeft) =>
            {
                if (buildOptions(ref hsOptions, ref cameraOptions, ref hsEng, ref mmuV3Options,
                GetSystemType(iClientFeeGroupID), (int)m_oClientData.GetJurisdictionID(), iVehicleID, oClientOptions, null, null,
                oDeviceOptions))
                {
                    return true;
                }
                return false;
            }, 3);

            hsOptions.L250_runMethod = originalMethod;

            // When every attempt fails, the failure goes to NotifyDeviceFailure instead of
            // DeviceStatus and nothing is written.
            if (!optionsSet)
            {
                NotifyDeviceFailure(m_oClientData.LangResource.GetTextC(ResTextClient.txt3822_ErrorDeviceOptions));
                return false;
            }

            // Year bytes count from 2000 (see eventClearEnd), so the clear window runs from
            // 2000-01-01 00:00:00 to the current UTC time.
            hsOptions.eventClearStart = new L250_DLL.Protocol.DateTime250(0, 1, 1, 0, 0, 0);
            System.DateTime dt = DateTime.UtcNow;
            // Each part is converted with Convert.ToByte, so for example 2024-03-10 14:05:09 UTC
            // becomes bytes 24, 3, 10, 14, 5, 9.
            hsOptions.eventClearEnd = new L250_DLL.Protocol.DateTime250(System.Convert.ToByte(dt.Year - 2000), System.Convert.ToByte(dt.Month), System.Convert.ToByte(dt.Day), System.Convert.ToByte(dt.Hour), System.Convert.ToByte(dt.Minute), System.Convert.ToByte(dt.Second));
            hsOptions.clearRelayLog = true;
            WriteLLF("DBG - HS only mode. Setting eventClearEnd to " + dt.ToString() + " UTC");

            #region Timezone Adjust
            // Old behavior was service JSON value from client, but this negates DST adjustment features
            // New timezone features will be calculated and determined from client's computer time and 
            // client may adjust time arbitrarily as well, daylight savings transition times may need to 
            // be initialized for future test plans with the vehicle.
            //
            // Q&S voide the old behavior entirely and will generally not be affected by the timezone
            // functions below
            // 
            // Here JSON timezone adjustment is overwritten, new algorithms are used for timezone adjustment
            // Set Daylight Saving Time details so step changes don't trigger a full recalibration
            // Don't force an update because of timezone updates.  Unfortunately the unit won't accept
            // the timezone updates until after it is done calibrating, which is technically after returning
            // from this function
            //
            // Older handsets wanted a bigger negative, maybe later platforms will switch to that form
            //

            short timeZoneOffsetHrs = Convert.ToInt16(TimeZoneInfo.Local.BaseUtcOffset.TotalHours);
            #endregion
            // BaseUtcOffset leaves out DST, and Convert.ToInt16 rounds a fractional offset to the
            // nearest hour, halves to even (5.5 becomes 6, 4.5 becomes 4).
            byte tzAdjustment = 0;

            if (SamplerBoardConnected)
            {
                WriteLLF("DBG - Sampler fw version for timezone adjustment: " + PAMV3SamplerBoardFirmwareVersion);
            }
            else
            {
                WriteLLF("DBG - Handset fw version for timezone adjustment: " + HandsetFirmwareVersion);
            }
            // Handset firmware 1110 or later, or any sampler, gets a signed byte: the low 7 bits
            // hold the hour count and bit 7 marks west of UTC. For UTC-5 that is 5 + 0x80 = 133;
            // for UTC+9 it is 9.
            if (HandsetFirmwareVersion >= 1110 || SamplerBoardConnected)
            {
                WriteLLF("DBG - Firmware version >= 1110 or PAMv3 detected for timezone adjustment");

                tzAdjustment = Convert.ToByte(Math.Abs(timeZoneOffsetHrs) & 0x7f);
                if (timeZoneOffsetHrs < 0)
                    tzAdjustment += 0x80;
            }
            else
            {
                WriteLLF("DBG - Firmware version PRE >= 1110 or PAMv3 detected for timezone adjustment");

                // Older handsets receive only the magnitude, so UTC-5 and UTC+5 both become 5.
                tzAdjustment = Convert.ToByte(Math.Abs(timeZoneOffsetHrs));
            }

            hsOptions.timeZone = tzAdjustment;
            // The DST flag comes from the current location record, not from the PC's time zone.
            hsOptions.dstEnabled = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur()).DaylightSavingsTime;

            if (SamplerBoardConnected)
            {
                // The PAM base receives the same time zone byte and DST flag as the handset, but
                // only when a sampler is connected.
                mmuV3Options.timeZone = tzAdjustment;
                mmuV3Options.dstEnabled = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur()).DaylightSavingsTime;
            }

            // Indexes 0 and 1 hold the current DST start and end, and indexes 2 and 3 hold the
            // next pair. Each is encoded with the same year-minus-2000 bytes as eventClearEnd.
            DateTime[] dstTransitions = getTransitionTimes();

            // 1st pair sets DST values currently in effect
            dt = dstTransitions[0];
            hsOptions.dstStartCurrent = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));
            if (SamplerBoardConnected)
            {
                mmuV3Options.dstStartCurrent = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));
            }

            dt = dstTransitions[1];
            hsOptions.dstEndCurrent = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));
            if (SamplerBoardConnected)
            {
                mmuV3Options.dstEndCurrent = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));
            }


            // 2nd pair sets DST values for the next DST change
            // Based on CR-8206 code changes since 23.04 does not
            // default to a +1 hour forward shift, instead this now
            // utilizes the standards documented in the latest firmware
            dt = dstTransitions[2];
            hsOptions.dstStartNext = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));
            if (SamplerBoardConnected)
            {
                mmuV3Options.dstStartNext = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));
            }

            dt = dstTransitions[3];
            hsOptions.dstEndNext = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));
            if (SamplerBoardConnected)
            {
                mmuV3Options.dstEndNext = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));
            }


            // The check uses handsetInfo.isConnected directly. Without a handset nothing is
            // written, including PAM options, yet the method returns true.
            if (m_oDevice.handsetInfo.isConnected)
            {
                if (m_oDevice.SetHandsetOptions(ref hsOptions) <= 0)
                {
                    DeviceStatus("Failed to set handset options.");
                    return false;
                }
                if (SamplerBoardConnected)
                {
                    // The PAM write is attempted only after the handset write succeeded.
                    if (m_oDevice.SetPAMV3Options(ref mmuV3Options, L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE) <= 0)
                    {
                        DeviceStatus("Failed to set PAM options.");
                        return false;
                    }
                }
            }
            return true;
        }
        #endregion

        /// <summary>
        /// Applies the same time zone byte, DST flag and four DST transitions as QS_SetOptions to
        /// the caller's option blocks, passed by ref, and then writes them to the devices.
        /// </summary>
        public bool SetTimeZoneForInstallLikeServices(ref HandsetOptions hsOptions, ref PamV3Options mmuV3Options)
        {
            // Same encoding as QS_SetOptions: BaseUtcOffset without DST, rounded to whole hours.
            short timeZoneOffsetHrs = Convert.ToInt16(TimeZoneInfo.Local.BaseUtcOffset.TotalHours);
            byte tzAdjustment = 0;


            if (SamplerBoardConnected)
            {
                WriteLLF("DBG - Sampler fw version for timezone adjustment: " + PAMV3SamplerBoardFirmwareVersion);
            }
            else
            {
                WriteLLF("DBG - Handset fw version for timezone adjustment: " + HandsetFirmwareVersion);
            }

            // Same rule as QS_SetOptions: signed byte for handset firmware 1110 or later or any
            // sampler (UTC-5 becomes 133), magnitude only otherwise.
            if (HandsetFirmwareVersion >= 1110 || SamplerBoardConnected)
            {
                WriteLLF("DBG - Firmware version >= 1110 or PAMv3 detected for timezone adjustment");

                tzAdjustment = Convert.ToByte(Math.Abs(timeZoneOffsetHrs) & 0x7f);
                if (timeZoneOffsetHrs < 0)
                    tzAdjustment += 0x80;
            }
            else
            {
                WriteLLF("DBG - Firmware version PRE >= 1110 or PAMv3 detected for timezone adjustment");

                tzAdjustment = Convert.ToByte(Math.Abs(timeZoneOffsetHrs));
            }

            hsOptions.timeZone = tzAdjustment;
            hsOptions.dstEnabled = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur()).DaylightSavingsTime;

            if (SamplerBoardConnected)
            {
                mmuV3Options.timeZone = tzAdjustment;
                mmuV3Options.dstEnabled = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur()).DaylightSavingsTime;
            }

            // As in QS_SetOptions, indexes 0 to 3 are current start, current end, next start and
            // next end.
            DateTime[] dstTransitions = getTransitionTimes();

            // 1st pair sets DST values currently in effect
            DateTime dt = dstTransitions[0];
            hsOptions.dstStartCurrent = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));

            if (SamplerBoardConnected)
            {
                mmuV3Options.dstStartCurrent = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));
            }

            dt = dstTransitions[1];
            hsOptions.dstEndCurrent = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));

            if (SamplerBoardConnected)
            {
                mmuV3Options.dstEndCurrent = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));
            }


            // 2nd pair sets DST values for the next DST change
            // Based on CR-8206 code changes since 23.04 does not
            // default to a +1 hour forward shift, instead this now
            // utilizes the standards documented in the latest firmware
            dt = dstTransitions[2];
            hsOptions.dstStartNext = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));

            if (SamplerBoardConnected)
            {
                mmuV3Options.dstStartNext = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));
            }

            dt = dstTransitions[3];
            hsOptions.dstEndNext = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));

            if (SamplerBoardConnected)
            {
                mmuV3Options.dstEndNext = new L250_DLL.Protocol.DateTime250(Convert.ToByte(dt.Year - 2000), Convert.ToByte(dt.Month), Convert.ToByte(dt.Day), Convert.ToByte(dt.Hour), Convert.ToByte(dt.Minute), Convert.ToByte(dt.Second));
            }

            // The handset write depends only on the handset being connected.
            if (m_oDevice.handsetInfo.isConnected)
            {
                if (m_oDevice.SetHandsetOptions(ref hsOptions) <= 0)
                {
                    DeviceStatus("Failed to set handset options.");
                    return false;
                }
            }
            // Unlike QS_SetOptions, the PAM write here does not depend on the handset, so a
            // sampler alone still receives its options.
            if (SamplerBoardConnected && mmuV3Options != null)
            {
                if (m_oDevice.SetPAMV3Options(ref mmuV3Options, L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE) <= 0)
                {
                    DeviceStatus("Failed to set PAM options.");
                    return false;
                }
            }
            return true;
        }
        #endregion
    }
}
