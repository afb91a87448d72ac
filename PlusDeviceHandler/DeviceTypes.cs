/*
 * Declares the result codes, event payloads and argument objects that the device handlers exchange
 * with their callers. Many enums give one number several names, so callers written against
 * different spellings compare equal. Several enums borrow their numbers from
 * PlusDomain.EventLogServiceID or LSA_DeviceCommon, so casts between them keep their meaning. The
 * event argument classes share the fields of DeviceEventArgs or CalibrateResultArgs and differ
 * only in type, while the service argument classes are plain field sets filled by the forms and
 * read by Setup, Visit and Remove.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using LSA_DeviceCommon;
using PlusDomain;

namespace PlusDeviceHandler
{
    /// <summary>
    /// The enums, event arguments and service argument sets of the device handlers. Where the callers spell one
    /// enum member in several ways, the spellings are one member (aliases of one value).
    /// </summary>
    public abstract partial class Device
    {
        #region Enums
        /// <summary>Numbered as the main window's device list keys (PlusDomain.DeviceTypeID.ND_Ser100/200/250).</summary>
        public enum eDeviceHandlerType
        {
            /// <summary>
            /// Aliases share a number, so a switch may list only one name per value, and ToString
            /// on a value may return any of its names.
            /// </summary>
            aNone = 0,
            aFC100 = 4,
            aFC200 = 5,
            aFC250 = 6,
            UNKNOWN = aNone,
            Undefined = aNone,
            /// <summary>
            /// LSA200 equals aFC100 (4) and LSA100 equals aFC200 (5), so comparing LSA100 with
            /// aFC100 gives false.
            /// </summary>
            LSA200 = aFC100,
            LSA100 = aFC200,
            LSA250 = aFC250
        }

        /// <summary>
        /// The MMU (PAM) services a log is stamped with (cEventLogSerializable.ServiceType); each has the number of
        /// the PlusDomain.EventLogServiceID it is reported as.
        /// </summary>
        public enum eSvcType
        {
            /// <summary>
            /// Casting an eSvcType to EventLogServiceID and back keeps the service; for example,
            /// MMUInstall casts to EventLogServiceID.Install.
            /// </summary>
            MMU = EventLogServiceID.Service,
            MMUInstall = EventLogServiceID.Install,
            MMUMonitor = EventLogServiceID.Monitor,
            SecurityRecall = EventLogServiceID.EarlyRecall,
            Interlock_Ex = EventLogServiceID.InterlockExchange,
            MMUDeInstall = EventLogServiceID.Deinstall
        }

        public enum eDeviceReturnValue
        {
            /// <summary>
            /// Every success spelling is 0, so any of them compares equal to Success, and a
            /// default-initialized value is Success.
            /// </summary>
            Success = 0,
            Successful = Success,
            OK = Success,
            eSuccess = Success,
            DeviceReturnValueSuccess = Success,
            Failure = 1,
            FAILED = Failure,
            /// <summary>
            /// In the visits, COMMAND_FAILED marks a device step that did not complete, eDataError
            /// a failed upload, download or calibration, and eCriticalError a failed self test or
            /// stability test.
            /// </summary>
            COMMAND_FAILED = 2,
            eDataError = 3,
            eCriticalError = 4,
            Aborted = 5,
            UserCancel = 6,
            DeviceReturnValueHandsetFirmwareUpdated = 7,
            ForceSwapIn = 8,
            ForceSwapOut = 9,
            /// <summary>
            /// A failed calibration returns SwapDevice when FailedStabilityCausesSwap is set.
            /// </summary>
            SwapDevice = 10,
            SwapSkipRecall = 11
        }

        /// <summary>Success is 0 and Failed 1, as LSA_DeviceCommon.eEventLogDLResult, which callers compare with.</summary>
        public enum eEventLogDownloadResult
        {
            /// <summary>
            /// Visits go on only when the download reports Success (0); Partial and Cancelled stop
            /// them just as Failed does.
            /// </summary>
            Success = 0,
            Successful = Success,
            Complete = Success,
            Completed = Success,
            Full = Success,
            Failed = 1,
            Partial = 2,
            Cancelled = 3
        }

        public enum eCalibrationResult
        {
            /// <summary>
            /// Only the success spellings share 0. UNSTABLE and the other failures each have their
            /// own value, and the visits treat all of them alike.
            /// </summary>
            Success = 0,
            PASS_ALL = Success,
            NoErrorDetected = Success,
            Completed = Success,
            Failure = 1,
            UNSTABLE = 2,
            Aborted = 3,
            CalibrationFail_CommunicationError = 4,
            FullScaleBlankGasFailure = 5
        }

        public enum eFirmwareUpdateResult
        {
            /// <summary>
            /// None is the default, so an unset result reads as not started. Success here is 1, not
            /// 0, unlike the other result enums in this file.
            /// </summary>
            None = 0,
            NotApplicable = None,
            NOT_STARTED = None,
            Success = 1,
            Complete = Success,
            Failed = 2,
            Unsuccessful = Failed,
            FailedDevicesExist = 3,
            OutOfDate = 4,
            aReconnectNeeded = 5,
            /// <summary>A repository was checked and every connected part runs its firmware (None: not started, no repository).</summary>
            NoUpdatesFound = 6
        }

        public enum eMessageBoxType
        {
            /// <summary>
            /// Implicit numbering gives OK_BOX 0, OK_CANCEL_BOX 1 and YES_NO_BOX 2, so inserting a
            /// member shifts the later values.
            /// </summary>
            OK_BOX,
            OK_CANCEL_BOX,
            YES_NO_BOX
        }

        /// <summary>Numbered as TalvaTix.eServiceStepResult (Fail = 0, so a Boolean False reads as Fail).</summary>
        public enum eServiceStepResult
        {
            Fail = 0,
            Success = 1,
            FailWithContinue = 2,
            Skip = 3,
            InProcess = 4
        }
        #endregion

        #region Event arguments
        /// <summary>What every device notification carries: a message (and its detail), counts and an image.</summary>
        public class DeviceEventArgs : EventArgs
        {
            /// <summary>
            /// Starts as an empty string, so Message reads empty rather than null until set;
            /// Message and sMessage are one field.
            /// </summary>
            public string sMessage = "";
            public string Message { get { return sMessage; } set { sMessage = value; } }
            public string detail;
            public bool bReplaceLastLine;
            public int iCount;
            public int iEvent;
            public int iImage;
            public int iPercentComplete;
            public Image lastImage;
            public bool bShowLastImage;
            public string sFile;
        }

        /// <summary>
        /// These subclasses add nothing; each is a separate type so handlers and event signatures
        /// can tell the notifications apart.
        /// </summary>
        public class StatusMessageEventArgs : DeviceEventArgs { }
        public class LogDownloadArgs : DeviceEventArgs { }
        public class CountDownTimeArgs : DeviceEventArgs { }
        public class DebugPrintArgs : DeviceEventArgs { }
        public class PhotoLogArgs : DeviceEventArgs { }
        public class EventLogArgs : DeviceEventArgs { }
        public class OptionsUploadArgs : DeviceEventArgs { }
        public class OptionsDownloadArgs : DeviceEventArgs { }
        public class FirmwareUpdateArgs : DeviceEventArgs { }
        public class InfoDownloadArgs : DeviceEventArgs { }

        public class ForceSwapoutArgs : DeviceEventArgs
        {
            /// <summary>
            /// The relay and camera serials that a forced swap out concerns.
            /// </summary>
            public string relaySerialNumber;
            public string cameraSerialNumber;
        }

        /// <summary>
        /// Carries calibration readings and, through DeviceFailureArgs, failure reports, where
        /// IsPass and FailedDeviceSerial tell which part failed.
        /// </summary>
        public class CalibrateResultArgs : EventArgs
        {
            /// <summary>The calibration type id; 0 outside a calibration.</summary>
            public int iTestType;
            public decimal dBrValue;
            public decimal dSolutionValue;
            public decimal dTestTemp;
            public int GainFC;
            public bool IsPass;
            public string FailedDeviceSerial;
            public int ProgressPercentage;
            public string message;
            public string detail;
        }

        public class DeviceFailureArgs : CalibrateResultArgs
        {
            public DeviceFailureArgs() { }

            /// <summary>
            /// Fills the shared message, detail and failed serial; the reading fields stay at zero
            /// and IsPass stays false.
            /// </summary>
            public DeviceFailureArgs(string sMessage, string sDetail, string sSerial)
            {
                message = sMessage;
                detail = sDetail;
                FailedDeviceSerial = sSerial;
            }

            /// <summary>
            /// Reads and writes the inherited message field, matching the sMessage spelling that
            /// DeviceEventArgs uses.
            /// </summary>
            public string sMessage { get { return message; } set { message = value; } }
        }

        public class MessageBoxArgs : EventArgs
        {
            public string Message;
            public string Title;
            public eMessageBoxType MessageBoxType;
            /// <summary>
            /// Filled in by the handler of the show-message-box event, and read by the asking code
            /// after it raises the event. An unhandled event leaves DialogResult.None.
            /// </summary>
            public DialogResult DialogResult;
            public bool ForceOnTop;
            public bool IsFatal;
            public bool Cancel;
        }

        public class FirmwareVersionReadArgs : EventArgs
        {
            public int UnitID;
            public string Serial;
            public int FirmwareRevisionID;
            public string PropertyName;
        }

        /// <summary>The UserState of UpdateProgress: which step runs.</summary>
        public class ServiceProgressState
        {
            public string name;
            public bool isRunning;
        }

        public class cDownloadEventLogResult
        {
            /// <summary>
            /// Only Success lets a visit continue past the download.
            /// </summary>
            public eEventLogDownloadResult result;
            /// <summary>The file the log was written to.</summary>
            public string sFileName;
        }

        public class DeviceSet
        {
            /// <summary>
            /// The serials of one installed set; installedDevices on a visit holds the set found
            /// before the service.
            /// </summary>
            public string HandsetSerial;
            public string RelaySerial;
            public string CameraSerial;
        }
        #endregion

        #region Service argument sets
        /// <summary>What a quick service needs to know about the client, vehicle, unit and location.</summary>
        public class QuickServiceArgs
        {
            public QSServiceID ServiceID;
            public EventLogServiceID EventLogServiceID;
            public long ClientID;
            public string ClientFirstName;
            public string ClientLastName;
            public BrandID ClientBrandID;
            public int clientProgramType;
            public long VehicleID;
            public int Odometer;
            public long SwapToVehicleID;
            public int SwapToOdometer;
            public bool IsVehicleSwap;
            public int AppointmentID;
            public int JurisdictionID;
            public int StateOfConvictionID;
            public int LocationID;
            public int LocationMonitorInterval;
            public string location_address1;
            public string location_address2;
            public string location_cityStateZip;
            public string location_phone;
            public int WebUserID;
            public string HandsetSerial;
            public string RelaySerial;
            public string CameraSerial;
            public bool IsHandsetOnlyService;
            public bool InCameraFeeGroupType;
            public bool bForceCameraSwap;
            public DateTime NextServiceDate;
            public SerDeviceComm.cCalibrationProperties CalibrationInfo;
            public bool SkipCalibration;
            public bool ForceCalibration;
            public bool bDoIgnitionTest;
            public bool bDoHornTest;
            public bool bDoLightTest;
            /// <summary>
            /// Option values keyed by name and kept sorted by key; being dynamic, each value's type
            /// is checked only when it is used.
            /// </summary>
            public SortedDictionary<string, dynamic> Options;
            public cClientOptionDR ClientOptions;
            public UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository FirmwareRepo;
        }

        /// <summary>What an MMU (PAM) service needs to know about the client, account and units.</summary>
        public class MMUServiceArgs
        {
            public int ServiceID;
            public long ClientID;
            public string ClientFirstName;
            public string ClientMiddleName;
            public string ClientLastName;
            public decimal ClientAccountBalance;
            public bool ClientHasActiveCard;
            public int FeeGroupID;
            public long VehicleID;
            public int AppointmentID;
            public int JurisdictionID;
            public int LocationID;
            public int WebUserID;
            public string MMU_BaseSerial;
            public string MMU_HandsetSerial;
            public string PAMV3_SamplerBoardSerial;
            public bool MMU_LossProtection;
            public int MMU_MonitorInterval;
            public string MMU_MonitorIntervalUnit;
            public DateTime MMU_NextServiceDate;
            /// <summary>Paid-to date of the client's monitoring; none when the snapshot has none.</summary>
            public DateTime? MMU_PaidToDate;
            /// <summary>Whether the service calibrates the unit.</summary>
            public bool CalibrationRequired;
            /// <summary>The client's programmed test times the options step writes.</summary>
            public List<cProgramTestTime> ProgramTestTimes = new List<cProgramTestTime>();
            public SerDeviceComm.cCalibrationProperties CalibrationInfo;
            public L250_DLL.Protocol.ServiceProvider ServiceProviderInfo;
        }

        /// <summary>What a service visit (install, monitor, swap, send mail, early recall) is run with.</summary>
        public class cIIDServiceObjs
        {
            public long iClientID;
            public long iVehicleID;
            public int iAppointmentID;
            public int iFeeGroupTypeID;
            public int iOdometer;
            public int brandID;
            public string sSerialNumber;
            public string sHandsetSerial;
            public string sRelaySerial;
            public string sFirstName;
            public string sMiddleName;
            public string sLastName;
            /// <summary>
            /// Setup uses sSuffixName and falls back to sNameSuffix only when sSuffixName is null.
            /// </summary>
            public string sSuffixName;
            public string sNameSuffix;
            public string sPhoneNumber;
            public string spAddress1;
            public string spAddress2;
            public string spCityStateZip;
            public string spPhone;
            /// <summary>
            /// Left at DateTime.MinValue, no next service date is written by Setup or Visit.
            /// </summary>
            public DateTime dtNextServiceDate;
            public SerDeviceComm.cCalibrationProperties oCal;
            public cClientOptionDR oClientOptions;
            public cDeviceOptionDR oDeviceOptions;
            /// <summary>
            /// Calibration runs only when this is true and oCal is set.
            /// </summary>
            public bool bIncludeCalibration;
            public bool bServiceRetry;
            public bool bStarterTest;
            public bool bHornTest;
            public bool bDownloadPhotos;
            /// <summary>
            /// Setup and Visit pass this to the log download, while the removals use the live
            /// CameraConnected instead.
            /// </summary>
            public bool bHasCameraInstalled;
            /// <summary>
            /// When set, a failed calibration returns SwapDevice instead of eDataError.
            /// </summary>
            public bool FailedStabilityCausesSwap;
            /// <summary>The parts installed on the vehicle before this service.</summary>
            public DeviceSet installedDevices;
        }

        /// <summary>
        /// Empty subclasses give each public visit its own argument type, while Setup and Visit
        /// read only the shared base.
        /// </summary>
        public class cIIDInstallObjs : cIIDServiceObjs { }
        public class cIIDMonitorObjs : cIIDServiceObjs { }
        public class cIIDSendMailObjs : cIIDServiceObjs { }
        public class cIIDEarlyRecallObjs : cIIDServiceObjs { }
        public class cIIDSwapInObjs : cIIDServiceObjs { }

        /// <summary>
        /// The removal visits read only oCal and bIncludeStabilityTest from here, and a stability
        /// test needs both.
        /// </summary>
        public class cIIDReceiveMailObjs
        {
            public SerDeviceComm.cCalibrationProperties oCal;
            public bool bIncludeStabilityTest;
        }

        public class cIIDUninstallObjs : cIIDReceiveMailObjs
        {
            public int iAppointmentID;
            public bool bServiceRetry;
            public bool bDownloadPhotos;
        }

        public class SwapOutInfo
        {
            public bool ForceSwapHandset;
            public bool DownloadPhotos;
        }
        #endregion
    }
}
