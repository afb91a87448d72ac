/*
 * Wraps the m_oDevice connection for the FC250 device class. Most methods forward one call to
 * m_oDevice and then either return the result, turn a status field into a string (empty when no
 * status comes back), or turn a positive integer return into true. Longer operations block the
 * calling thread with Thread.Sleep loops: photo download waits for event callbacks, the battery
 * charger tests wait for the charging state to change, and the RTU self-test polls until it
 * finishes or CancelService is set. Flags such as HandsetConnected, SamplerBoardConnected,
 * ISAMConnected, RTUConnected and HmbConnected decide which sub-device a call addresses.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using System.Drawing.Imaging;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using System.Media;
using System.IO.Ports;
using LSA_DeviceCommon;
using L250_DLL;
using PlusCommon;
using PlusDataTransfer;
using PlusResource;
using PlusDomain;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using UnifiedLocalRepository;
using UnifiedBusiness;
using static UnifiedBusiness.FirmwareRevision;

namespace PlusDeviceHandler
{
    public partial class FC250 : Device
    {
        /// <summary>
        /// Static, so one value is shared by every FC250 instance rather than kept per device.
        /// </summary>
        public static bool m_bMaxCalibrationTriesExceeded = false;
        /// <summary>
        /// Static and shared across instances; MustSwapCamera sets it and returns it.
        /// </summary>
        private static bool m_bCameraMustBeSwapped = false;
        public static object listLock = new Object();

        #region Device class implementations
        /// <summary>
        /// Reads the engineering block once, changes only its manufacturing config for the three
        /// brand unit types, and writes it back. For example, BLESAMPLEHEAD250G sets GUARDIAN
        /// before the write. Any other unit type still writes the block back unchanged.
        /// </summary>
        public void SetManufacturingConfig(int unitType) {

            Protocol.Engineering engOpt = m_oDevice.GetHandsetEngineering();

            if (unitType == (int)UnitTypeID.BLESAMPLEHEAD250L) {
                engOpt.L250_manufacturingConfig = Protocol.Engineering.ManufacturingConfig.CYDEZO;
            } else if (unitType == (int)UnitTypeID.BLESampleHead250AlreMex) {
                engOpt.L250_manufacturingConfig = Protocol.Engineering.ManufacturingConfig.ALREMEX;
            } else if (unitType == (int)UnitTypeID.BLESAMPLEHEAD250G) {
                engOpt.L250_manufacturingConfig = Protocol.Engineering.ManufacturingConfig.GUARDIAN;
            } else if (unitType == (int)UnitTypeID.BLESampleHead250WiFi) {
                // The WiFi unit type changes the handset options' system type instead and leaves
                // the manufacturing config as it was read.
                WriteLLF("Setting system type to Wireless Camera for BLESampleHead250 Unit Type.");
                Protocol.HandsetOptions hsOpt = m_oDevice.GetHandsetOptions();
                hsOpt.L250_systemType = Protocol.SystemType.WIRELESS_CAMERA;
                m_oDevice.SetHandsetOptions(ref hsOpt);

                // Pauses after the options write and before the engineering write that follows.
                Thread.Sleep(500);
            }

            // engOpt was read before the handset options write above, so this write sends the
            // engineering values from that earlier read.
            m_oDevice.SetHandsetEngineering(ref engOpt);
        }

        /// <summary>
        /// Picks the config from the first letter of the serial. For example, "G1234" gives
        /// GUARDIAN. A serial starting with any other letter writes the engineering block back
        /// unchanged, and a null serial throws on StartsWith.
        /// </summary>
        public void SetManufacturingConfigFromSerial( string sSerial )
        {
            Protocol.Engineering engOpt = m_oDevice.GetHandsetEngineering();

            if (sSerial.StartsWith("L"))
            {
                engOpt.L250_manufacturingConfig = Protocol.Engineering.ManufacturingConfig.CYDEZO;
            }
            else if (sSerial.StartsWith("G"))
            {
                engOpt.L250_manufacturingConfig = Protocol.Engineering.ManufacturingConfig.GUARDIAN;
            }
            else if (sSerial.StartsWith("M"))
            {
                engOpt.L250_manufacturingConfig = Protocol.Engineering.ManufacturingConfig.ALREMEX;
            }

            m_oDevice.SetHandsetEngineering(ref engOpt);
        }

        public System.DateTime getServiceDate()
        {
            return this.ServiceDate.ToLocalTime();
        }

        /// <summary>
        /// Each of these string getters sends its own status request with the same (false, 1800)
        /// arguments, so two getters called in a row can report from two different status packets.
        /// </summary>
        public string HeaterState()
        {
            Protocol.HandsetStatus status = m_oDevice.GetHandsetStatus(false, 1800);
            if( status != null ) return System.Convert.ToString(status.heaterState);
            return "";
        }

        public string CellHeatLevel()
        {
            Protocol.HandsetStatus status = m_oDevice.GetHandsetStatus(false, 1800);
            if (status != null) return System.Convert.ToString(status.cellHeatLevel);
            return "";
        }

        public string ClstStatus()
        {
            Protocol.HandsetStatus status = m_oDevice.GetHandsetStatus(false, 1800);
            if (status != null) return System.Convert.ToString(status.clstStatus);
            return "";
        }

        public string Restriction()
        {
            Protocol.HandsetStatus status = m_oDevice.GetHandsetStatus(false, 1800);
            if (status != null) return System.Convert.ToString(status.restriction);
            return "";
        }

        public Protocol.HandsetStatus GetHandsetStatus()
        {
            Protocol.HandsetStatus status = m_oDevice.GetHandsetStatus(false, 1800);
            return status;
        }

        public Protocol.RtuStatus GetRTUStatus()
        {
            Protocol.RtuStatus status = m_oDevice.GetRtuStatus(false, 1800);
            return status;
        }

        /// <summary>
        /// Returns whatever GetBlowInfo gives, including null. getBlowHeaterState below maps null
        /// to an empty string instead.
        /// </summary>
        public Protocol.Blow getBlowInfo()
        {
            return m_oDevice.GetBlowInfo();
        }

        public string getBlowHeaterState()
        {
            Protocol.Blow oBlowInfo = m_oDevice.GetBlowInfo();
            if (oBlowInfo != null) return System.Convert.ToString(oBlowInfo.heaterState);
            return "";
        }

        public Protocol.FcAnalysis getFcAnalysisInfo()
        {
            return m_oDevice.GetFcAnalysisInfo();
        }

        public Protocol.RelayStatus GetRelayStatus()
        {
            Protocol.RelayStatus status = m_oDevice.GetRelayStatus(false, 1800);
            return status;
        }

        public string GetRelayEngineRunCondition()
        {
            Protocol.RelayStatus status = m_oDevice.GetRelayStatus(false, 1800);
            if (status != null) return System.Convert.ToString(status.engineRunCondition);
            return "";
        }

        public string GetRelayPowerMode()
        {
            Protocol.RelayStatus status = m_oDevice.GetRelayStatus(false, 1800);
            if (status != null) return System.Convert.ToString(status.relayPowerMode);
            return "";
        }

        public string GetRelayInterlockState()
        {
            Protocol.RelayStatus status = m_oDevice.GetRelayStatus(false, 1800);
            if (status != null) return System.Convert.ToString(status.interlockState);
            return "";
        }

        /// <summary>
        /// MMU (PAM v2) options are addressed through the handset device type, while the PAM v3
        /// options below go through the MMU base device type.
        /// </summary>
        public Protocol.MmuOptions GetMMUOptions()
        {
            return m_oDevice.GetPAMV2Options(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE);
        }

        public Protocol.PamV3ControllerStatus GetPamV3ControllerStatus()
        {
            return m_oDevice.GetPamv3ControllerStatus(false, 1800);
        }

        public Protocol.PamV3SamplerStatus GetPamV3SamplerStatus()
        {
            return m_oDevice.GetPamv3SamplerStatus(false, 1800);
        }

        public Protocol.PamV3Options GetPamV3Options()
        {
            return m_oDevice.GetPAMV3Options(Protocol.DeviceType.PRO_MMU_BASE_DEVICE);
        }

        public bool SetPamV3Options(ref Protocol.PamV3Options mmuOptions)
        {
            // Counts any positive return from the options write as success. Zero or a negative
            // value gives false.
            bool success = (m_oDevice.SetPAMV3Options(ref mmuOptions, Protocol.DeviceType.PRO_MMU_BASE_DEVICE) > 0);
            return success;
        }

        public bool SetMMUOptions(ref Protocol.MmuOptions mmuOptions)
        {
            bool success = (m_oDevice.SetPAMV2Options(ref mmuOptions, Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE) > 0);
            return success;
        }

        public Protocol.HandsetOptions GetHandsetOptions()
        {
            return m_oDevice.GetHandsetOptions();
        }

        public Protocol.CameraOptions GetCameraOptions()
        {
            return m_oDevice.GetCameraOptions(Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE);
        }

        public Protocol.Engineering GetHandsetEngineering()
        {
            return m_oDevice.GetHandsetEngineering();
        }

        /// <summary>
        /// Takes the options by value and hands a reference to this local copy to the device, so
        /// any change the device call makes through the ref never reaches the caller's variable.
        /// </summary>
        public Int32 SetHandsetOptions(Protocol.HandsetOptions opt)
        {
            return m_oDevice.SetHandsetOptions(ref opt);
        }

        public Int32 SetHandsetEngineering(Protocol.Engineering opt)
        {
            return m_oDevice.SetHandsetEngineering(ref opt);
        }

        public Int32 SetCameraOptions(Protocol.CameraOptions opt)
        {
            return m_oDevice.SetCameraOptions(ref opt, Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE);
        }

        /// <summary>
        /// Starts a photo download and blocks until the result event fires, then returns the photos
        /// the device holds afterwards. Progress events are forwarded to OnUpdateProgress while it
        /// waits.
        /// </summary>
        public List<L250.Image250> GetImages()
        {
            bool DownloadisWorking = true;
            // The handlers are kept in locals so the finally block can unsubscribe the same
            // delegate instances.
            L250.LogDownloadProgressUpdate progCB = (sender, e) => OnUpdateProgress(e);
            L250.LogDownloadResultHandler resultCB = (sender, e) =>
            {
                WriteLLF("DBG - LogDownloadResultHandler called. result = " + e.result.ToString());
                // Clearing the flag from the result event ends the wait loop below. The loop ends
                // only through this handler.
                DownloadisWorking = false;
            };
            // An MMU's base keeps the photos its camera takes.
            Protocol.DeviceType handsetDevice = HandsetConnected || !HmbConnected ? Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE : Protocol.DeviceType.PRO_MMU_BASE_DEVICE;
            try
            {
                OnUpdateProgress(new ProgressChangedEventArgs(0, new ServiceProgressState() { name = "Downloading Photos", isRunning = true }));
                m_oDevice.LogDownloadProgress += progCB;
                m_oDevice.LogDownloadResult += resultCB;
                // When StartPhotoDownload returns 0, the wait is skipped and the method goes
                // straight to reading whatever photos are already held.
                byte result = m_oDevice.StartPhotoDownload(handsetDevice, 0, 0, false);
                if (result > 0)
                {
                    DownloadisWorking = true;
                    while (DownloadisWorking)
                    {
                        Thread.Sleep(SLEEP_TIME);
                        // Pumps the Windows message queue between sleeps so the UI keeps updating
                        // while the thread waits.
                        Application.DoEvents(); // allow debug console messages to display
                    }
                }
            }
            catch (Exception ex)
            {
                WriteLLF("Exception in Downloading Photos: " + ex.ToString());
            }
            finally
            {
                // Unsubscribing here means repeated calls do not stack handlers on m_oDevice. The
                // 100% progress report is sent even after an exception.
                m_oDevice.LogDownloadProgress -= progCB;
                m_oDevice.LogDownloadResult -= resultCB;
                OnUpdateProgress(new ProgressChangedEventArgs(100, new ServiceProgressState() { name = "Downloading Photos", isRunning = false }));
            }
            
            // Maps a null photo list to an empty list, so callers never get null.
            return m_oDevice.GetPhotos() ?? new List<L250.Image250>();
        }

        /// <summary>
        /// Marks the camera for swapping if its status is missing, reports a failure, or a test
        /// picture fails. The picture is taken even when the status check has already set the flag.
        /// </summary>
        public bool MustSwapCamera(Boolean inCameraFeeGroupType)
        {
            Protocol.CameraStatus camStatus = m_oDevice.GetCameraStatus(false, 1800);
            //Assuming that this connected camera needs to be swapped out. Since it is not connected.
            if (camStatus == null || camStatus.failurePresent == true)
            {
                m_bCameraMustBeSwapped = true; // so we remember to check later
            }

            if (TakePicture() == false)
            {
                m_bCameraMustBeSwapped = true;
            }

            // Returns the shared static flag. A true value set by an earlier call is returned
            // again here, because this method never sets it back to false.
            return m_bCameraMustBeSwapped;
        }

        /// <summary>
        /// Convert a L250.Image250 to a serializable version for distribution
        /// </summary>
        public SerializableEventLogDetailImage deserializeImage(L250.Image250 oImage)
        {
            SerializableEventLogDetailImage oRet = new SerializableEventLogDetailImage(oImage.imageData, oImage.imageEvent.sourceDevice.ToString());
            return oRet;
        }

        public int SetServiceVariables()
        {

            // The two branches differ only in the last argument, which matches
            // SamplerBoardConnected.
            if (SamplerBoardConnected)
                return m_oDevice.SetServiceVariables(600, 90, false, 5000f, true);  // 10 mins feed, 90 seconds pump, no function test, 5000 IDS
            else
                return m_oDevice.SetServiceVariables(600, 90, false, 5000f, false);  // 10 mins feed, 90 seconds pump, no function test, 5000 IDS
        }

        public int ClearServiceVariables()
        {
            return m_oDevice.ClearServiceVariables();
        }

        public override void SetServiceRan(Boolean bValue)
        {
            m_bServiceWasRun = bValue;
        }

        public string SetBrandName(BrandID brandID)
        {
            string strBrandName;

            switch (brandID)
            {
                case BrandID.CydeZo:
                    strBrandName = "CydeZo";
                    break;
                case BrandID.Guardian:
                    strBrandName = "Guardian";
                    break;
                case BrandID.Alremex:
                    strBrandName = "Alremex";
                    break;
                // Brands not listed here get the CydeZo name.
                default:
                    // Default to CydeZo for now.
                    strBrandName = "CydeZo";
                    break;
            }

            return strBrandName;
        }

        /// <summary>
        /// Unlike SetManufacturingConfig, this writes the engineering block only when the stored
        /// config differs from the target, and unit types other than these three cause no read or
        /// write at all.
        /// </summary>
        public void SetManufacturerConfigFromUnitType(int iUnitType)
        {
            //Set the manufacturer type according to the unit type.
            if (iUnitType == (int)UnitTypeID.BLESAMPLEHEAD250L)
            {
                Protocol.Engineering engOpt = m_oDevice.GetHandsetEngineering();
                if (!(engOpt.L250_manufacturingConfig == Protocol.Engineering.ManufacturingConfig.CYDEZO))
                {
                    engOpt.L250_manufacturingConfig = Protocol.Engineering.ManufacturingConfig.CYDEZO;
                    m_oDevice.SetHandsetEngineering(ref engOpt);
                }
            }
            else if (iUnitType == (int)UnitTypeID.BLESAMPLEHEAD250G)
            {
                Protocol.Engineering engOpt = m_oDevice.GetHandsetEngineering();
                if (!(engOpt.L250_manufacturingConfig == Protocol.Engineering.ManufacturingConfig.GUARDIAN))
                {
                    engOpt.L250_manufacturingConfig = Protocol.Engineering.ManufacturingConfig.GUARDIAN;
                    m_oDevice.SetHandsetEngineering(ref engOpt);
                }
            }
            else if (iUnitType == (int)UnitTypeID.BLESampleHead250AlreMex)
            {
                Protocol.Engineering engOpt = m_oDevice.GetHandsetEngineering();
                if (!(engOpt.L250_manufacturingConfig == Protocol.Engineering.ManufacturingConfig.ALREMEX))
                {
                    engOpt.L250_manufacturingConfig = Protocol.Engineering.ManufacturingConfig.ALREMEX;
                    m_oDevice.SetHandsetEngineering(ref engOpt);
                }
            }
        }

        /// <summary>
        /// Copies the three warm-up enable/time pairs out of the client options into a separate
        /// warm-up record.
        /// </summary>
        public cClientWarmupTimesDR GetWarmupTimesFromDevice()
        {
            cClientWarmupTimesDR clientWarmupTimes = new cClientWarmupTimesDR();
            cClientOptionDR clientOptions = GetClientOptions();
            clientWarmupTimes.WarmEnable1 = clientOptions.WarmEnable1;
            clientWarmupTimes.WarmEnable2 = clientOptions.WarmEnable2;
            clientWarmupTimes.WarmEnable3 = clientOptions.WarmEnable3;
            clientWarmupTimes.WarmTime1 = clientOptions.WarmTime1;
            clientWarmupTimes.WarmTime2 = clientOptions.WarmTime2;
            clientWarmupTimes.WarmTime3 = clientOptions.WarmTime3;

            return (clientWarmupTimes);
        }

        /// <summary>
        /// Returns true when the gain of the connected handset or sampler is anything other than
        /// 510, and false when it equals 510 or neither board is connected. The handset is checked
        /// first, so with both connected the sampler is never read.
        /// </summary>
        public bool CheckGainForCalibration()
        {
            WriteLLF("DBG - CheckGainForCalibration");

            if (HandsetConnected)
            {
                Protocol.HandsetStatus hsStatus = m_oDevice.GetHandsetStatus(false, 1800);
                // A null status here throws on fcGainSetting, since no null check precedes it.
                WriteLLF("DBG - Handset connected - gain reading at " + hsStatus.fcGainSetting);
                return (hsStatus.fcGainSetting != 510);  // not ok
            }
            if (SamplerBoardConnected)
            {
                Protocol.PamV3SamplerStatus psStatus = m_oDevice.GetPamv3SamplerStatus(false, 1800);
                WriteLLF("DBG - Sampler connected - gain reading at " + psStatus.fcGainSetting);
                return (psStatus.fcGainSetting != 510);  // not ok
            }

            WriteLLF("DBG - No handset or sampler connected - failing gain check");
            return false; // fail, not ok
        }

        public Device.eFirmwareUpdateResult UpdateFirmwareFromRepository()
        {
            FirmwareRevisionRepository fw = null;
            // Tries to load firmware revisions from the local repository. Only when that succeeds
            // does the update check run.
            if (UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(ref fw))
            {
                return CheckForFirmwareUpdateFromRepository(fw);
            }
            else
            {
                // When the repository read fails, the user sees a localized status message and the
                // result is None.
                DeviceStatusMessage(m_oClientData.LangResource.GetTextC(ResTextClient.NoFirmwareUpdates), false);

                return Device.eFirmwareUpdateResult.None;
            }
        }

        /// <summary>
        /// Merges the three option objects into one key-sorted dictionary, in the order handset,
        /// engineering, camera, and returns a fresh SortedDictionary copy.
        /// </summary>
        public SortedDictionary<string, object> GetOptionsDictionaryFromOptions(Protocol.HandsetOptions hsOpt, Protocol.CameraOptions camOpt, Protocol.Engineering engOpt)
        {
            IDictionary<string, object> objOptions = new SortedDictionary<string, object>();
            this.DeviceOptionsToDictionary<Protocol.HandsetOptions>(hsOpt, ref objOptions);
            this.DeviceOptionsToDictionary<Protocol.Engineering>(engOpt, ref objOptions);
            this.DeviceOptionsToDictionary<Protocol.CameraOptions>(camOpt, ref objOptions);

            return new SortedDictionary<string, object>(objOptions);
        }

        /// <summary>
        /// Stop the LLF Writer
        /// </summary>
        public void StopLLFWriter()
        {
            // CancelAsync only requests cancellation of the worker. Unhooking DoWork and nulling
            // the field makes a second call do nothing.
            if (this.m_oLLFwriterWorker != null)
            {
                this.m_oLLFwriterWorker.CancelAsync();
                this.m_oLLFwriterWorker.DoWork -= m_oLLFwriterWorker_DoWork;
                this.m_oLLFwriterWorker = null;
            }
        }
        #endregion

        /// <summary>
        /// Polls the connected devices. Make this a public method to allow for mocking during unit tests, since the L250 object cannot be mocked due to method signatures.
        /// </summary>
        public bool RefreshStatusPacket(string sRelaySerial, string sCameraSerial)
        {
            Protocol.HandsetStatus soStatus = m_oDevice.GetHandsetStatus(true, 1800);
            if (sCameraSerial != "00000-1" && m_oDevice.GetCameraStatus(true, 1800) == null)
            {
                return false;
            }
            if (sRelaySerial != "00000-1" && m_oDevice.GetRelayStatus(true, 1800) == null)
            {
                return false;
            }
            // The handset result is checked last, so the camera and relay polls still run when the
            // handset returned null.
            if (soStatus == null) return false;
            return true;
        }

        // Clear Jurisdiction and Vehicle ID
        public bool QS_ClearClientInfoFromOptions()
        {
            Protocol.HandsetOptions opt = GetHandsetOptions();
            opt.vehicleId = 0;
            opt.jurisdictionId = 0;

            bool success = (m_oDevice.SetHandsetOptions(ref opt) > 0);
            // Marks the service as run only when the device accepts the write with a positive
            // result.
            if (success) m_bServiceWasRun = true;
            return success;
        }

        public void UpdateCameraInFlexField(string sSerial)
        {
            // Refreshing the cache first keeps the other flex-field values current, so the save
            // below writes them back along with the new serial.
            RefreshFlexField();
            m_oFlexFieldCache.SerialNumberCamera = sSerial;
            this.saveFlexField();
        }

        public void UpdateRelayInFlexField(string sSerial)
        {
            RefreshFlexField();
            m_oFlexFieldCache.SerialNumberRelay = sSerial;
            this.saveFlexField();
        }

        public void UpdateHandsetInFlexField(string sSerial)
        {
            RefreshFlexField();
            m_oFlexFieldCache.SerialNumberHandset = sSerial;            
            this.saveFlexField();
        }

        /// <summary>
        /// Finds the highest firmware version among the connected devices that are running main
        /// firmware. A connected device that is not, or any device with a lower major version
        /// (version / 10), goes to the update helper. Returns true when every helper result is None
        /// or Success.
        /// </summary>
        public Boolean CheckForIncompatibleFW()
        {
            int hsVersion = 0;
            int relayVersion = 0;
            int camVersion = 0;

            // Devices in bootloader or boot-updater mode keep version 0, so a connected one is
            // sent to the helper whenever any other device reports a major version above 0.
            if (HandsetConnected && !m_oDevice.handsetInfo.isBootloader && !m_oDevice.handsetInfo.isBootUpdater)
            {
                hsVersion = m_oDevice.handsetInfo.firmwareVersion;
            }

            if (RelayConnected && !m_oDevice.relayInfo.isBootloader && !m_oDevice.relayInfo.isBootUpdater)
            {
                relayVersion = m_oDevice.relayInfo.firmwareVersion;
            }

            if (CameraConnected && !m_oDevice.cameraInfo.isBootloader && !m_oDevice.cameraInfo.isBootUpdater)
            {
                camVersion = m_oDevice.cameraInfo.firmwareVersion;
            }

            // For example, handset 23, relay 31 and no camera give a max of 31 and major 3. The
            // handset's 23 / 10 = 2 differs, so only the handset goes to the helper.
            int maxVersion = Math.Max(hsVersion, Math.Max(relayVersion, camVersion));
            int majorVersion = maxVersion / 10;

            Device.eFirmwareUpdateResult hsResult = Device.eFirmwareUpdateResult.None;
            Device.eFirmwareUpdateResult relayResult = Device.eFirmwareUpdateResult.None;
            Device.eFirmwareUpdateResult camResult = Device.eFirmwareUpdateResult.None;

            // Any exception from the helpers ends the check with false and the mismatch message,
            // skipping the result comparison below.
            try
            {
                // check handset, relay and camera firmware versions only if a connected device has a major version number different from majorVersion
                if (HandsetConnected && (hsVersion / 10) != majorVersion)
                {
                    hsResult = this.CheckForFirmwareUpdateHelper((int)this.HandsetUnitType, m_oDevice.handsetInfo, "Handset Firmware Updating", majorVersion);
                }

                if (RelayConnected && (relayVersion / 10) != majorVersion)
                {
                    relayResult = this.CheckForFirmwareUpdateHelper((int)this.RelayUnitType, m_oDevice.relayInfo, "Relay Firmware Updating", majorVersion);
                }

                if (CameraConnected && (camVersion / 10) != majorVersion)
                {
                    camResult = this.CheckForFirmwareUpdateHelper((int)this.CameraUnitType, m_oDevice.cameraInfo, "Camera Firmware Updating", majorVersion);
                }
            }
            catch (Exception)
            {
                DeviceStatus("Major firmware version mismatch between devices. Please update devices to be the same major firmware version using the debug menu and reconnect to continue.");
                // Handset version error message
                return false;
            }

            // if everything is none or success then we are good, otherwise new firmware was flashed but your working files do not have the new packets.            
            if ((hsResult == Device.eFirmwareUpdateResult.None || hsResult == Device.eFirmwareUpdateResult.Success) &&
                (relayResult == Device.eFirmwareUpdateResult.None || relayResult == Device.eFirmwareUpdateResult.Success) &&
                (camResult == Device.eFirmwareUpdateResult.None || camResult == Device.eFirmwareUpdateResult.Success))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Takes the IMEI from the first connected source in the order sampler, ISAM, RTU, and
        /// falls back to the camera's cell identifier. No status is null-checked, so a null status
        /// throws here.
        /// </summary>
        public string GetIMEINumber()
        {
            if (SamplerBoardConnected)
                return m_oDevice.GetPamv3ControllerStatus(false).GetCellIMEI();
            else if (ISAMConnected)
                return m_oDevice.IsamGetUnitInfo().cellIMEI;
            else if (RTUConnected)
                return m_oDevice.GetRtuStatus(false).imei;
            else
                return m_oDevice.GetCameraStatus(false).cellIdentifier;
        }

        /// <summary>
        /// Uses the same source order as GetIMEINumber, but returns an empty string when none of
        /// the three is connected instead of asking the camera.
        /// </summary>
        public string GetICCIDNumber()
        {
            if (SamplerBoardConnected)
                return m_oDevice.GetPamv3ControllerStatus(false).GetCellICCID();
            else if (ISAMConnected)
                return m_oDevice.IsamGetUnitInfo().cellICCID;
            else if (RTUConnected)
                return m_oDevice.GetRtuStatus(false).iccid;
            else
                return "";
        }

        /// <summary>
        /// Performs camera speaker test, a tone alert.
        /// </summary>
        public void CameraPlayTone()
        {
            // Fixed tone arguments sent to the camera device. RTUPlayTone below sends the same
            // three values to the RTU.
            const int frequency = 1000;
            const int duration = 2500;
            const int count = 10;
            m_oDevice.L250PlayTone(frequency, duration, count, Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE);
        }

        /// <summary>
        /// Formats the cell app's MAC as two upper-case hex digits per byte joined by colons. For
        /// example, bytes 0x0A and 0xFF give "0A:FF".
        /// </summary>
        public string GetCellWifiMAC()
        {
            if (CellAppConnected)
            {
                string macString = "";
                byte[] mac = (m_oDevice.GetCellAppStatus(false, 7000)).macAddress;

                foreach (byte b in mac)
                {
                    string macPart = Convert.ToString(b, 16).ToUpper();
                    // Convert.ToString(b, 16) gives one digit for values below 16, so it is padded
                    // to keep two digits per byte.
                    if (macPart.Length == 1)
                        macPart = "0" + macPart;

                    macString += macPart;
                    macString += ":";
                }

                // Removes the colon that the loop appends after the last byte.
                return macString.TrimEnd(':');
            }
            else
                return "";
        }

        public void WaitForCellApp()
        {
            // Asks for a fresh cell app status once, and only when neither the cell app nor the
            // PAM v3 controller already reports connected.
            if (!m_oDevice.cellAppInfo.isConnected && !m_oDevice.pamV3ControllerInfo.isConnected)
                m_oDevice.GetCellAppStatus(true, 15000);
        }

        public void ForceNewCellAppStatus()
        {
            // i runs from 0 to 3, so there are at most four status requests. It stops early once
            // the cell app reports connected.
            for (int i = 0; !m_oDevice.cellAppInfo.isConnected && i <= 3; i++)
                m_oDevice.GetCellAppStatus(true, 15000);
        }

        public bool StartPamV2OptionsTransfer()
        {
            return (m_oDevice.StartPamV2OptionsTransfer() > 0);
        }

        public void V2FWUpdateFailureClear()
        {
            // Drops and re-opens the connection before reading a fresh handset status.
            m_oDevice.Disconnect();
            m_oDevice.Connect("");
            Protocol.HandsetStatus hsInf = m_oDevice.GetHandsetStatus(true, 5000);
            // Failures are cleared only when the handset is connected, a status came back, and it
            // reports a failure.
            if (HandsetConnected && hsInf != null && hsInf.failurePresent)
            {
                ClearHandsetFailures();
            }
        }

        // ============Attributes for Battery Charger Test===========================
        public bool BatteryChargerTest()
        {
            try
            {
                this.DeviceStatus("Please disconnect the charger from the device.");

                // Waits for the charger to read as unplugged, then as plugged in, re-polling every
                // 3 seconds. Each phase allows 11 re-polls (count 0 through 10) before it reports
                // a timeout and returns false.
                Protocol.CellAppStatus soCAStatus = m_oDevice.GetCellAppStatus(true, 15000);
                Thread.Sleep(3000);

                int startLoopCount = 0;
                while (soCAStatus.charging == true)
                {
                    if (startLoopCount > 10)
                    {
                        this.DeviceStatus("Timeout on adjusting the charger.");
                        return false;
                    }

                    Thread.Sleep(3000);
                    soCAStatus = m_oDevice.GetCellAppStatus(true, 7000);
                    startLoopCount++;
                }

                this.DeviceStatus("Please plug the charger into the device now.");

                startLoopCount = 0;
                // This phase starts from the last status read by the first loop, which is already
                // known to be not charging, so at least one re-poll happens here.
                while (soCAStatus.charging == false)
                {
                    if (startLoopCount > 10)
                    {
                        this.DeviceStatus("Timeout on adjusting the charger.");
                        return false;
                    }

                    Thread.Sleep(3000);
                    soCAStatus = m_oDevice.GetCellAppStatus(true, 7000);
                    startLoopCount++;
                }

                this.DeviceStatus("Device is successfully charging.");
            }
            catch (Exception eX)
            {
                this.DeviceStatus("Exception during Battery Charger Test.");
                MessageBox.Show(ParentForm, "Exception during Battery Charger Test: " + eX.Message);
                return false;
            }

            return true;
        }

        public bool PAMv3BatteryChargerTest()
        {
            this.DeviceStatus("Please disconnect the charger from the device.");

            // The first read passes false, while the re-polls in both loops below pass true.
            Protocol.PamV3ControllerStatus status = m_oDevice.GetPamv3ControllerStatus(false);
            Thread.Sleep(3000);

            int startLoopCount = 0;
            // A charge status from 1 to 254 counts as still charging, while 0 and 255 count as
            // unplugged. The timeout count here is 10. Unlike
            // BatteryChargerTest, there is no catch, so a null status throws out to the caller.
            while ((status.chargeStatus > 0) && ((int)status.chargeStatus < 255))  // < 255
            {
                if (startLoopCount > 10)
                {
                    this.DeviceStatus("Timeout on adjusting the charger.");
                    return false;
                }

                Thread.Sleep(3000);
                status = m_oDevice.GetPamv3ControllerStatus(true);
                startLoopCount++;
            }

            this.DeviceStatus("Please plug the charger into the device now.");

            startLoopCount = 0;
            // Waits while the status is 0 or a failed read, so any other value counts as charging.
            while ((status.chargeStatus == 0) || (status.chargeStatus == Protocol.PamV3ControllerStatus.eChargeStatus.CHARGE_FAILED_READ))
            {
                if (startLoopCount > 10)
                {
                    this.DeviceStatus("Timeout on adjusting the charger.");
                    return false;
                }

                Thread.Sleep(3000);
                status = m_oDevice.GetPamv3ControllerStatus(true);
                startLoopCount++;
            }

            this.DeviceStatus("Device is successfully charging.");
            return true;
        }

        public int ResetOptions()
        {
            // A connected HMB or sampler takes priority over the handset, and both go through the
            // sampler device type. Returns 0 when neither branch applies, without any device call.
            if (HmbConnected || SamplerBoardConnected)
            {
                return m_oDevice.ZapMmuOptions(Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE);
            }
            else if (HandsetConnected)
            {
                return m_oDevice.ZapHandsetOptions();
            }
            return 0;
        }

        public void VMSKeepAlive(bool keepAlive = true)
        {
            // Does nothing unless an ISAM or VMS relay is connected.
            if (ISAMConnected || vmsRelayConnected)
            {
                m_oDevice.VmsKeepAlive(keepAlive);
            }
        }

        public void RTUPlayTone()
        {
            const int frequency = 1000;
            const int duration = 2500;
            const int count = 10;
            m_oDevice.L250PlayTone(frequency, duration, count, Protocol.DeviceType.PRO_FC250_RTU_DEVICE);
        }

        public bool RTUSpeaker(Protocol.CameraAudioPhrases sound_in = Protocol.CameraAudioPhrases.NY_AUDIO_ALERT)
        {
            // Short-circuits, so no playback is attempted unless the RTU is connected. A positive
            // playback result gives true.
            return RTUConnected && (m_oDevice.L250PlayWave(sound_in, Protocol.DeviceType.PRO_FC250_RTU_DEVICE) > 0);
        }

        /// <summary>
        /// Starts the RTU self-test, waits 5 seconds, and then follows its status. Returns true
        /// only when the final status is PASSED.
        /// </summary>
        public bool RTURunClst(Protocol.CameraClst testToRun)
        {
            bool result = false;

            if (RTUConnected)
            {
                m_oDevice.RtuRunClst(testToRun, Protocol.DeviceType.PRO_FC250_RTU_DEVICE);

                // Delay 5s before reading status (first time).
                Thread.Sleep(5000);

                Protocol.RtuStatus status = m_oDevice.GetRtuStatus(false);
                // A null status, or a clstStatus of 0 on this first read, skips the wait and
                // leaves the result false.
                if (status != null && status.clstStatus != 0)
                {
                    status = m_oDevice.GetRtuStatus(false);
                    // A null status keeps the loop running, so a missing reply is treated the same
                    // as a test still in progress.
                    while (status == null || status.clstStatus == Protocol.RtuStatus.eClstStatus.RUNNING)
                    {
                        // Check for RTU to complete CLST every 250ms.  This is also the
                        // exit point for this thread if the user aborts.
                        if (this.CancelService)
                        {
                            return false;
                        }
                        Thread.Sleep(250);

                        status = m_oDevice.GetRtuStatus(false);
                    }

                    result = (status.clstStatus == Protocol.RtuStatus.eClstStatus.PASSED);
                }

            }
            else
                DeviceStatus("RTU Not connected for CLST");

            return result;
        }

        /// <summary>
        /// Maps the requested LED to an RTU LED. Types without a case, such as any value outside
        /// the four listed, fall back to RTU_GREEN_1.
        /// </summary>
        public override bool RTUSetLed(SerDeviceComm.eLedTypes typeIn, SerDeviceComm.eLedStates state)
        {
            bool result = false;
            if (RTUConnected)
            {
                // Figure out which Camera LED to turn on
                L250.CameraLedType led = L250.CameraLedType.RTU_GREEN_1;
                bool ledOn = true;
                switch (typeIn)
                {
                    case SerDeviceComm.eLedTypes.GREEN_1:
                        led = L250.CameraLedType.RTU_GREEN_1;
                        break;
                    case SerDeviceComm.eLedTypes.GREEN_2:
                        led = L250.CameraLedType.RTU_GREEN_2;
                        break;
                    case SerDeviceComm.eLedTypes.YELLOW_1:
                        led = L250.CameraLedType.RTU_YELLOW_1;
                        break;
                    case SerDeviceComm.eLedTypes.YELLOW_2:
                        led = L250.CameraLedType.RTU_YELLOW_2;
                        break;
                    default:
                        break;
                }
                // Only LED_OFF turns the LED off; every other state value turns it on.
                if (SerDeviceComm.eLedStates.LED_OFF == state) ledOn = false;

                var returnVal = m_oDevice.SetRtuLed(led, ledOn);
                result = returnVal > 0;
            }
            else
                DeviceStatus("RTU Not connected for LED test");
            return result;
        }

        #region Mock Points/hot methods for new Plus Application

        /// <summary>
        /// These serial-command overrides are not supported on this device and always throw.
        /// </summary>
        public override bool SendCommand(string sCmd)
        {
            throw new NotSupportedException();
        }

        public override string GetResponse()
        {
            throw new NotSupportedException();
        }

        public override bool UnOverride()
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Forwards both JSON strings unchanged to RebuildEventLog and returns its result.
        /// </summary>
        public bool CreateEventlogFromJson(string sEventsJson, string sImagesJson)
        {
            return RebuildEventLog(sEventsJson, sImagesJson);
        }

        /// <summary>
        /// The relay serial is ignored; this and UploadRelayOptions make the same UploadOptions
        /// call. The argument order is client settings first.
        /// </summary>
        public override bool UploadRelayOptionsFirmwareUpdate(cDeviceOptionDR oDeviceSettings, cClientOptionDR oClientSettings, string sRelaySerial)
        {
            return UploadOptions(oClientSettings, oDeviceSettings);
        }

        public override bool UploadRelayOptions(cDeviceOptionDR oDeviceSettings, cClientOptionDR oClientSettings, string sRelaySerial)
        {
            return UploadOptions(oClientSettings, oDeviceSettings);
        }

        public override bool DownloadRelayOptions(ref cDeviceOptionDR oDeviceOptions, ref cClientOptionDR oClientOptions)
        {
            // Both ref parameters are overwritten even when one download returns null. Success
            // requires both to be non-null.
            oDeviceOptions = DownloadDeviceOptions();
            oClientOptions = DownloadClientOptions();
            return oDeviceOptions != null && oClientOptions != null;
        }

        public override bool VerifyBlowWaitSettings(ref string sBlowWaitSetting)
        {
            throw new NotSupportedException();
        }
        #endregion
    }
}
