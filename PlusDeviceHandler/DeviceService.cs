/*
 * Runs the service visits that every device family shares, plus the client, serial and wiring
 * checks the forms call. Install and swap in go through Setup; monitor, send mail and early recall
 * go through Visit; the three removals go through Remove. Each runs its steps in a fixed order and
 * returns the first failure as an eDeviceReturnValue, so later steps are skipped. Setup and Visit
 * both hand the calibration step to Calibration. The wiring check asks the technician through
 * OnShowMessageBox and reads the answer back from the same argument object, and most small tests
 * are virtual defaults that answer false until a family overrides them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LSA_DeviceCommon;
using PlusDomain;

namespace PlusDeviceHandler
{
    /// <summary>The service visits run on any family, and the client data, serial checks and small tests the forms use.</summary>
    public abstract partial class Device
    {
        #region Service visits
        /// <summary>Install (and swap in): self test, clock, client and device options, service date, the log downloaded and cleared, calibration.</summary>
        public virtual eDeviceReturnValue Install(cIIDInstallObjs o) { return Setup(o, EventLogServiceID.Install); }
        /// <summary>
        /// Swap in runs exactly the install sequence; only the service id stamped on the downloaded
        /// log differs.
        /// </summary>
        public virtual eDeviceReturnValue SwapIn(cIIDSwapInObjs o) { return Setup(o, EventLogServiceID.SwapIn); }

        /// <summary>Monitor (and send mail, early recall): the log is downloaded, then clock, calibration, service date.</summary>
        public virtual eDeviceReturnValue Monitor(cIIDMonitorObjs o) { return Visit(o, EventLogServiceID.Monitor); }
        /// <summary>
        /// Send mail and early recall share Monitor's sequence; the EventLogServiceID passed in is
        /// what tells their logs apart.
        /// </summary>
        public virtual eDeviceReturnValue SendMail(cIIDSendMailObjs o) { return Visit(o, EventLogServiceID.SendMail); }
        public virtual eDeviceReturnValue EarlyRecall(cIIDEarlyRecallObjs o) { return Visit(o, EventLogServiceID.EarlyRecall); }

        /// <summary>Removal (uninstall, receive mail, swap out): final log download, optional stability test, client data cleared.</summary>
        public virtual eDeviceReturnValue UnInstall(cIIDUninstallObjs o) { return Remove(o.oCal, o.bIncludeStabilityTest, EventLogServiceID.Deinstall); }
        /// <summary>
        /// Receive mail runs the same removal as uninstall, and both take the calibration
        /// properties and the stability flag from their argument.
        /// </summary>
        public virtual eDeviceReturnValue ReceiveMail(cIIDReceiveMailObjs o) { return Remove(o.oCal, o.bIncludeStabilityTest, EventLogServiceID.ReceiveMail); }
        /// <summary>
        /// Swap out passes no calibration properties and false, so Remove never runs a stability
        /// test for it.
        /// </summary>
        public virtual eDeviceReturnValue SwapOut(object oSwapOutInfo) { return Remove(null, false, EventLogServiceID.SwapOut); }

        /// <summary>
        /// Each step must succeed before the next runs. A failed self test returns eCriticalError;
        /// a failed connection check, clock sync or service date returns COMMAND_FAILED; failed
        /// options or a failed log download returns eDataError. The result of calibration becomes
        /// the result of the whole visit.
        /// </summary>
        private eDeviceReturnValue Setup(cIIDServiceObjs o, EventLogServiceID iLogService)
        {
            // Either link is enough: the visit goes on when the device link or the handset alone
            // is connected.
            if (!IsConnected && !HandsetConnected)
                return eDeviceReturnValue.COMMAND_FAILED;
            if (!SelfTest(true))
                return eDeviceReturnValue.eCriticalError;
            if (!SyncClock())
                return eDeviceReturnValue.COMMAND_FAILED;
            // SetClientInfo stores only client, vehicle, odometer, first and last name from this
            // object, and its result does not stop the visit. sSuffixName is used and sNameSuffix
            // only when sSuffixName is null.
            SetClientInfo(new SerDeviceComm.cClientInfoDR { ClientID = o.iClientID, VehicleID = o.iVehicleID, Odometer = o.iOdometer, FirstName = o.sFirstName, MiddleName = o.sMiddleName, LastName = o.sLastName, Suffix = o.sSuffixName ?? o.sNameSuffix });
            // A null option set is skipped rather than failing. Client options go up before device
            // options, and a failed client upload returns before device options are tried.
            if ((o.oClientOptions != null && !UploadClientOptions(o.oClientOptions)) || (o.oDeviceOptions != null && !UploadDeviceOptions(o.oDeviceOptions)))
                return eDeviceReturnValue.eDataError;
            // DateTime.MinValue, the default of an unset field, means no next service date is
            // written.
            if (o.dtNextServiceDate != DateTime.MinValue && !SetServiceDate(o.dtNextServiceDate))
                return eDeviceReturnValue.COMMAND_FAILED;
            string file = null;
            // Photos are not downloaded here, whereas Visit passes bDownloadPhotos. Any result
            // other than Success (Failed, Partial or Cancelled) ends the visit before calibration.
            if (DownloadEventLog(iLogService, true, ref file, false, true, true, false, null, o.bHasCameraInstalled, false, false).result != eEventLogDownloadResult.Success)
                return eDeviceReturnValue.eDataError;
            return Calibration(o);
        }

        /// <summary>
        /// There is no connection check or self test here. The log is downloaded first, then clock,
        /// calibration and service date follow, each stopping the visit on failure.
        /// </summary>
        private eDeviceReturnValue Visit(cIIDServiceObjs o, EventLogServiceID iLogService)
        {
            string file = null;
            if (DownloadEventLog(iLogService, true, ref file, false, true, true, false, null, o.bHasCameraInstalled, o.bDownloadPhotos, false).result != eEventLogDownloadResult.Success)
                return eDeviceReturnValue.eDataError;
            if (!SyncClock())
                return eDeviceReturnValue.COMMAND_FAILED;
            // Any non-Success from Calibration, SwapDevice included, is returned unchanged so the
            // caller can act on a swap.
            eDeviceReturnValue cal = Calibration(o);
            if (cal != eDeviceReturnValue.Success)
                return cal;
            if (o.dtNextServiceDate != DateTime.MinValue && !SetServiceDate(o.dtNextServiceDate))
                return eDeviceReturnValue.COMMAND_FAILED;
            return eDeviceReturnValue.Success;
        }

        /// <summary>
        /// Returns Success when calibration is not asked for or no properties are given, so a
        /// request without oCal passes. Example: with bIncludeCalibration true and oCal set,
        /// Calibrate returns UNSTABLE; with FailedStabilityCausesSwap true this gives SwapDevice,
        /// and with it false, eDataError.
        /// </summary>
        private eDeviceReturnValue Calibration(cIIDServiceObjs o)
        {
            if (!o.bIncludeCalibration || o.oCal == null)
                return eDeviceReturnValue.Success;
            if (Calibrate(o.oCal) == eCalibrationResult.Success)
                return eDeviceReturnValue.Success;
            if (o.FailedStabilityCausesSwap)
                return eDeviceReturnValue.SwapDevice;
            return eDeviceReturnValue.eDataError;
        }

        /// <summary>
        /// The camera flag for the download comes from the live CameraConnected state, not from a
        /// service argument. The stability test runs only when asked for and oCal is set, and its
        /// failure is critical. Client data is cleared last, so a failed download or stability test
        /// leaves it in place.
        /// </summary>
        private eDeviceReturnValue Remove(SerDeviceComm.cCalibrationProperties oCal, bool bStability, EventLogServiceID iLogService)
        {
            string file = null;
            if (DownloadEventLog(iLogService, false, ref file, false, true, true, false, null, CameraConnected, false, false).result != eEventLogDownloadResult.Success)
                return eDeviceReturnValue.eDataError;
            if (bStability && oCal != null && StabilityTest(oCal) != eCalibrationResult.Success)
                return eDeviceReturnValue.eCriticalError;
            return ClearClientInfo() ? eDeviceReturnValue.Success : eDeviceReturnValue.COMMAND_FAILED;
        }
        #endregion

        #region Client data and serials
        /// <summary>
        /// True when the serial repository holds the connected parts: the handset (or PAMv3 sampler), and the relay
        /// and camera when they are on.
        /// </summary>
        public virtual bool CheckSerialAgainstLocalSerialRep(PlusClientData.Repositories.SerialRepository oRepository)
        {
            if (oRepository == null)
                return false;
            // A connected PAMv3 sampler board stands in for the handset serial.
            string handset = SamplerBoardConnected ? PAMV3SamplerBoardSerialNumber : HandsetSerialNumber;
            // A blank handset serial fails. The serial is trimmed for the key lookup but shown
            // untrimmed in the message.
            if (string.IsNullOrWhiteSpace(handset) || !oRepository.Units.ContainsKey(handset.Trim()))
            {
                DeviceStatusMessage("Serial " + handset + " is not in the serial repository.");
                return false;
            }
            // Relay and camera enter as null when not connected, and null or blank entries are
            // skipped, so only connected parts with a serial are checked. The first one missing
            // ends the check.
            foreach (string part in new[] { RelayConnected ? RelaySerialNumber : null, CameraConnected ? CameraSerialNumber : null })
            {
                if (!string.IsNullOrWhiteSpace(part) && !oRepository.Units.ContainsKey(part.Trim()))
                {
                    DeviceStatusMessage("Serial " + part + " is not in the serial repository.");
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Loads RegionRules from the back end for the unit's client in the current jurisdiction (LSWebService
        /// QS_GetRegionRules); a failing call throws, so callers wrap it in their retry.
        /// </summary>
        public virtual void GetRuleFileForCurrentRegion()
        {
            // Without client data there is no web service to call, so this throws and RegionRules
            // keeps its current value.
            if (m_oClientData == null)
                throw new InvalidOperationException("No client data to reach the back end with.");
            // A missing login sends web user 0.
            string json = m_oClientData.LSWebService.QS_GetRegionRules(ClientID, (int)m_oClientData.GetJurisdictionID(), m_oClientData.LoginDR?.WebUserID ?? 0);
            // A null reply, an empty string or JSON null each leave RegionRules as an empty list
            // rather than null.
            RegionRules = Newtonsoft.Json.JsonConvert.DeserializeObject<List<PlusDataTransfer.RegionRuleDetailDR>>(json ?? "") ?? new List<PlusDataTransfer.RegionRuleDetailDR>();
        }

        public virtual SerDeviceComm.cClientInfoDR GetClientInfo()
        {
            // Builds a new snapshot on each call, reading the firmware revision through
            // GetHandsetFirmwareRevisionID each time.
            return new SerDeviceComm.cClientInfoDR
            {
                ClientID = ClientID, VehicleID = VehicleID, FirstName = FirstName, LastName = LastName, Odometer = Odometer,
                LocationID = LocationID, FirmwareRevisionID = GetHandsetFirmwareRevisionID(), SerialNumberRelay = RelaySerialNumber, SerialNumberCamera = CameraSerialNumber
            };
        }

        /// <summary>
        /// Copies five fields onto the device; middle name, suffix and location in the argument are
        /// not stored. A null argument returns false and changes nothing.
        /// </summary>
        public virtual bool SetClientInfo(SerDeviceComm.cClientInfoDR oInfo)
        {
            if (oInfo == null)
                return false;
            ClientID = oInfo.ClientID;
            VehicleID = oInfo.VehicleID;
            FirstName = oInfo.FirstName;
            LastName = oInfo.LastName;
            Odometer = oInfo.Odometer;
            return true;
        }

        private static bool SameSerial(string a, string b)
        {
            // Both sides are trimmed, have leading zeros dropped and are compared without case, so
            // "00123 " matches "123" and "ab12" matches "AB12". A null or blank side never
            // matches.
            return !string.IsNullOrWhiteSpace(a) && !string.IsNullOrWhiteSpace(b) && string.Equals(a.Trim().TrimStart('0'), b.Trim().TrimStart('0'), StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>True when the serial is the one the connected part reports.</summary>
        public bool ValidateHandsetSerial(string sSerial) { return SameSerial(sSerial, HandsetSerialNumber) || SameSerial(sSerial, PAMV3SamplerBoardSerialNumber); }
        /// <summary>
        /// The MMU base serial counts as the relay serial, just as the sampler board serial counts
        /// as the handset's above.
        /// </summary>
        public bool ValidateRelaySerial(string sSerial) { return SameSerial(sSerial, RelaySerialNumber) || SameSerial(sSerial, MMUBaseSerialNumber); }
        public bool ValidateCameraSerial(string sSerial) { return SameSerial(sSerial, CameraSerialNumber); }

        public void DisplaySerialNumbers()
        {
            DeviceStatusMessage("Handset: " + HandsetSerialNumber + (RelayConnected ? "  Relay: " + RelaySerialNumber : "") + (CameraConnected ? "  Camera: " + CameraSerialNumber : ""));
        }

        public void DisplayFirmwareVersions()
        {
            DeviceStatusMessage("Handset: " + HandsetVersion + (RelayConnected ? "  Relay: " + RelayVersion : "") + (CameraConnected ? "  Camera: " + CameraVersion : ""));
        }

        public void PrintCameraInfo()
        {
            DeviceStatusMessage(CameraConnected ? "Camera: " + CameraSerialNumber + " v" + CameraVersion : "No camera connected.");
        }

        /// <summary>
        /// Each QS info call prints what it knows and returns whether the part is connected; the
        /// handset counts as connected when a sampler board is.
        /// </summary>
        public bool QSHandsetInfo() { DeviceStatusMessage("Handset: " + HandsetSerialNumber + " v" + HandsetVersion); return HandsetConnected || SamplerBoardConnected; }
        public bool QSRelayInfo() { DeviceStatusMessage("Relay: " + RelaySerialNumber + " v" + RelayVersion); return RelayConnected; }
        public bool QSCameraInfo() { PrintCameraInfo(); return CameraConnected; }
        public void QSClientInformation() { DeviceStatusMessage("Client: " + ClientID + " " + FirstName + " " + LastName + "  Vehicle: " + VehicleID); }

        /// <summary>Marks the unit to be recalled at its next service.</summary>
        public void SetDeviceToRecall() { ForceRecall = true; }
        /// <summary>
        /// Handset recall follows ForceRecall alone, while relay and camera recall only when
        /// connected. The camera is also recalled when CameraMustBeSwapped is set.
        /// </summary>
        public void CheckHandsetRecall(ref bool bRecalled) { bRecalled = ForceRecall; }
        public void CheckRelayRecall(ref bool bRecalled) { bRecalled = ForceRecall && RelayConnected; }
        public void CheckCameraRecall(ref bool bRecalled) { bRecalled = (ForceRecall || CameraMustBeSwapped) && CameraConnected; }
        #endregion

        #region Install check
        /// <summary>
        /// The install check of the relay wiring (as cLSAXR's for the serial family): the starter test passes when the
        /// ignition line is seen on or the technician says the engine started; the horn and light tests close the
        /// output for half a second and pass when the technician saw it. The first failed test ends the check.
        /// </summary>
        public virtual bool VerifyInstallation(bool bIgnitionTest, bool bHornTest, bool bLightTest)
        {
            // A live ignition line passes without asking; the technician is asked only when it
            // reads off. Each test is skipped when its flag is false, and a failed one returns
            // before later tests run.
            if (bIgnitionTest && !CheckIgnitionHookup() && !Confirmed("Did the engine start?", "Starter Relay Test"))
                return false;
            if (bHornTest && !PulseConfirmed(v => HornRelay = v, "The horn will be sounding momentarily", "Did you hear the horn honk?", "Horn Relay Test"))
                return false;
            if (bLightTest && !PulseConfirmed(v => LightRelay = v, "The lights will flash momentarily", "Did the lights flash?", "Light Relay Test"))
                return false;
            return true;
        }

        /// <summary>
        /// The notice is shown first. The output is switched on one second later, held for 500 ms
        /// and switched off before the question, and the calling thread blocks through these waits.
        /// </summary>
        private bool PulseConfirmed(Action<bool> output, string sNotice, string sQuestion, string sTitle)
        {
            Ask(sNotice, sTitle, eMessageBoxType.OK_BOX);
            System.Threading.Thread.Sleep(1000);
            output(true);
            System.Threading.Thread.Sleep(500);
            output(false);
            return Confirmed(sQuestion, sTitle);
        }

        /// <summary>Asks the technician (ShowMessageBox, answered in place) and reports the test PASSED or FAILED.</summary>
        private bool Confirmed(string sQuestion, string sTitle)
        {
            bool yes = Ask(sQuestion, sTitle, eMessageBoxType.YES_NO_BOX) == System.Windows.Forms.DialogResult.Yes;
            DeviceStatusMessage((yes ? "PASSED - " : "FAILED - ") + sTitle);
            return yes;
        }

        /// <summary>
        /// The handler of OnShowMessageBox must fill DialogResult before returning. With no handler
        /// it stays at DialogResult.None, which Confirmed counts as No, so the test is reported
        /// FAILED.
        /// </summary>
        private System.Windows.Forms.DialogResult Ask(string sMessage, string sTitle, eMessageBoxType eType)
        {
            MessageBoxArgs e = new MessageBoxArgs { Message = sMessage, Title = sTitle, MessageBoxType = eType, ForceOnTop = true };
            OnShowMessageBox(e);
            return e.DialogResult;
        }
        #endregion

        #region Small tests and camera
        /// <summary>
        /// Base defaults: these tests report false and the switches do nothing until a device
        /// family overrides them.
        /// </summary>
        public virtual bool DryGasDetect() { return false; }
        public virtual bool DryGasPurge() { return false; }
        /// <summary>True when the dry gas supply answers (the retry callers poll this).</summary>
        public bool GetDryGas() { return SupportsDryGas && DryGasDetect(); }
        public virtual bool PumpTest() { return false; }
        /// <summary>
        /// The base hookup check is the current IgnitionSwitch reading.
        /// </summary>
        public virtual bool CheckIgnitionHookup() { return IgnitionSwitch; }
        public virtual void ChangeAlternatorSwitchMode() { }
        public virtual void ChangeIgnitionSwitchMode() { }
        public virtual bool ClearRelayTimer() { return false; }
        public virtual bool StoreClientImage() { return false; }
        /// <summary>
        /// Forwards to the virtual StoreClientImage, so an override there changes this too.
        /// </summary>
        public bool SaveClientImage() { return StoreClientImage(); }
        public virtual bool ClearClientImage() { return false; }
        public virtual bool CameraGPSTest(UnitTypeID unitType) { return false; }
        public virtual bool CameraHasIpAddress { get { return false; } }
        public virtual bool SetCameraSerialNumber(string sSerial) { return false; }
        public virtual bool SetServiceProvider(L250_DLL.Protocol.ServiceProvider oProvider) { return false; }
        /// <summary>
        /// NotApplicable shares value 0 with None, so the base answer reads as not started.
        /// </summary>
        public virtual eFirmwareUpdateResult CheckForFirmwareUpdate(cDeviceOptionDR oDeviceOptions, cClientOptionDR oClientOptions, string sFile) { return eFirmwareUpdateResult.NotApplicable; }
        #endregion
    }
}
