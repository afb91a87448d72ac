/*
 * Declares the enumerations the domain stores and passes around, each member pinned to a
 * written-out integer, so a number read back or cast from an int maps straight to a member name.
 * Most of them carry DataContract, where only [EnumMember] names form the serialized contract.
 * Alias members without that attribute share another member's value and only add a second name in
 * code. Only ConvictionStateID takes its value from outside this file. Several enums leave 0
 * unnamed, so an unset field of that type holds a value with no member.
 */
using System;
using System.Runtime.Serialization;

namespace PlusDomain
{
    // Enums the callers name, with the members they use; values are DB keys, numbered in order where no code fixes them.
    [Serializable, DataContract]
    public enum ApptTypeID
    {
        /// <summary>
        /// Sole member: an unset ApptTypeID is 0, which has no name here, and casting any other int
        /// also yields an unnamed value without an error.
        /// </summary>
        [EnumMember] Reinstall = 1,
    }

    [Serializable, DataContract]
    public enum BypassCodeTypeID
    {
        /// <summary>
        /// Numbered 1 to 3 with no 0 member, so default(BypassCodeTypeID) matches none of the
        /// codes.
        /// </summary>
        [EnumMember] MechanicsCode = 1,
        [EnumMember] OverrideCode = 2,
        [EnumMember] NaturalDisasterCode = 3,
    }

    [Serializable, DataContract]
    public enum BypassMeasurementTypeID
    {
        /// <summary>
        /// CalendarTime and CumulativeTime are the only two values; any other int, 0 included,
        /// casts to an unnamed value.
        /// </summary>
        [EnumMember] CalendarTime = 1,
        [EnumMember] CumulativeTime = 2,
    }

    [Serializable, DataContract]
    public enum BypassUnitsTypeID
    {
        /// <summary>
        /// Like the other bypass enums, these units start at 1, so 0 is no unit.
        /// </summary>
        [EnumMember] NumberOfStarts = 1,
        [EnumMember] OneHourIncrements = 2,
        [EnumMember] OneDayIncrements = 3,
    }

    [Serializable, DataContract]
    public enum CountryID
    {
        /// <summary>
        /// All, at -1, lies outside the positive keys; 0 and 1 have no member, so
        /// default(CountryID) is 0 and matches neither All nor a country.
        /// </summary>
        [EnumMember] All = -1,
        [EnumMember] AUS = 2,
        [EnumMember] UnitedStates = 3,
    }

    [Serializable, DataContract]
    public enum CreditCardStatusID
    {
        /// <summary>
        /// The single-letter names are the serialized names too, since [EnumMember] without a Value
        /// uses the member name.
        /// </summary>
        [EnumMember] A = 1,
        [EnumMember] I = 2,
    }

    [Serializable, DataContract]
    public enum DeviceTypeID
    {
        /// <summary>
        /// Seven device kinds numbered 1 to 7 in listed order; 0 is unnamed.
        /// </summary>
        [EnumMember] C3 = 1,
        [EnumMember] FC250 = 2,
        [EnumMember] Handset = 3,
        [EnumMember] ND_Ser100 = 4,
        [EnumMember] ND_Ser200 = 5,
        [EnumMember] ND_Ser250 = 6,
        [EnumMember] R2 = 7,
    }

    [Serializable, DataContract]
    public enum eRegionRuleID
    {
        /// <summary>
        /// Each number is written out, so a new rule needs the next free value, 12, rather than a
        /// place in the alphabetical run.
        /// </summary>
        [EnumMember] CauGuardDetailHireChange = 1,
        [EnumMember] CheckForCamera = 2,
        [EnumMember] CheckInstallServiceCameraType = 3,
        [EnumMember] COSpeakerUpOnCamera = 4,
        [EnumMember] FinalDownload = 5,
        [EnumMember] FinalDownloadCaptureXRangeAllRecs = 6,
        [EnumMember] NAL250V1CalFailRetries = 7,
        [EnumMember] QuickService_VerifyBacteriaSuppressorStartup = 8,
        [EnumMember] QuickService_VerifyPressurePrompt = 9,
        /// <summary>
        /// The spelling is part of the serialized name, so renaming this member stops data written
        /// under the old name from reading back.
        /// </summary>
        [EnumMember] REQIUIRE_STATE_OF_CONVICTION = 10,
        [EnumMember] SvcClientOptions = 11,
    }

    [Serializable, DataContract]
    public enum eServicePayment
    {
        [EnumMember] InstallService = 1,
        [EnumMember] VehicleSwap = 2,
    }

    // The event-log reports cast the handset's event code to this enum: a member tied to a device event carries its number;
    // the others sit from 2001 on, where the device has no event.
    [Serializable, DataContract]
    public enum EventLogCodeID
    {
        /// <summary>
        /// Each member with no device code is numbered 2000 plus its place in this alphabetical
        /// list, not counting None. AlarmNoReset is first, so 2001; BufferError is seventeenth, so
        /// 2017. Places held by device-code members leave their 2000-range numbers unused.
        /// </summary>
        [EnumMember] AlarmNoReset = 2001,
        [EnumMember] AlcoholFail = 2002,
        [EnumMember] AlcoholHighTemp = 2003,
        [EnumMember] AlcoholLowTemp = 2004,
        [EnumMember] AlcoholSaturation = 2005,
        [EnumMember] AlcoholWarning = 2006,
        [EnumMember] BatteryHigh = 2007,
        [EnumMember] BatteryLow = 2008,
        [EnumMember] BatteryRemovedWarning = 2009,
        [EnumMember] BlowInterrupted = 2010,
        [EnumMember] BlowTooShort = 2011,
        [EnumMember] BreathTempHigh = 2012,
        [EnumMember] BreathTempLow = 2013,
        /// <summary>
        /// With these three at places 14 to 16, 2014, 2015 and 2016 name nothing; the same gap
        /// opens at 2025, 2033, 2034, 2037, 2046, 2047, 2050, 2058, 2061, 2072, 2083 and 2085.
        /// </summary>
        [EnumMember] BreathTestFail = 25, // EVENT_HS_HIGH_BAC_VIOLATION
        [EnumMember] BreathTestFailAttempt = 26, // EVENT_HS_BAC_FAILED
        [EnumMember] BreathTestWarn = 56, // EVENT_HS_BAC_WARN
        [EnumMember] BufferError = 2017,
        [EnumMember] BypassStart = 2018,
        [EnumMember] CanBusConnectionLost = 2019,
        [EnumMember] CanLimiterExpired = 2020,
        [EnumMember] CaptiveReset = 2021,
        [EnumMember] ClientAtTOCDisconnect = 2022,
        [EnumMember] CurrentStart = 2023,
        [EnumMember] DirectStart = 2024,
        [EnumMember] DisconnectViolation = 44, // EVENT_DISCONNECT_VIOLATION
        [EnumMember] DisconnectViolation_HolderDisconnect = 2026,
        [EnumMember] DisconnectViolationLogon = 2027,
        [EnumMember] DSFail = 2028,
        [EnumMember] EngineRunningNoStart = 2029,
        [EnumMember] EngineStopLong = 2030,
        [EnumMember] EngineStopped = 2031,
        [EnumMember] EngineStopUnexpected = 2032,
        /// <summary>
        /// FeatureLLFErrorBeg and FeatureLLFErrorEnd are two separate codes, not range bounds: a
        /// test for values between 24 and 533 would also take in 25, 26, 30, 32, 44, 52, 56, 61,
        /// 62, 72 and 282.
        /// </summary>
        [EnumMember] FeatureLLFErrorBeg = 24, // EVENT_TEMPORARY_LOCKOUT
        [EnumMember] FeatureLLFErrorEnd = 533, // EVENT_HS_TEMPORARY_LOCKOUT_ENDS
        [EnumMember] FSAStartFail = 2035,
        [EnumMember] FSAStartPass = 2036,
        [EnumMember] HighBrAC = 32, // EVENT_HS_LOCKOUT_HIGH_BAC
        [EnumMember] HolderDisconnectViolation = 2038,
        [EnumMember] HolderRetestTSTFailViolation = 2039,
        [EnumMember] HolderStartMissedRetest1Viol_ServiceRstPend = 2040,
        [EnumMember] HolderStartMissedRetest1Viol_ServiceRstReq = 2041,
        [EnumMember] HolderStartTSTFail_AwaitingServiceRestart = 2042,
        [EnumMember] HolderStartTSTFailViolation = 2043,
        [EnumMember] IgnitionHookup = 2044,
        [EnumMember] IgnitionRetestResult = 2045,
        [EnumMember] InitialBreathTestFail = 61, // EVENT_HS_INITIAL_TESTS_VIOLATION
        [EnumMember] InvalidSample = 62, // EVENT_HS_INVALID_SAMPLE_ABORT
        [EnumMember] LanguageChgEntryNotAccepted = 2048,
        [EnumMember] LockoutFailAttempt = 2049,
        [EnumMember] LockoutViolation = 30, // EVENT_HS_LOCKOUT_VIOLATION
        [EnumMember] Logon = 2051,
        [EnumMember] Logout = 2052,
        [EnumMember] ManualRetestResult = 2053,
        [EnumMember] MissedRetestViolation = 2054,
        [EnumMember] NDIRClosedness = 2055,
        /// <summary>
        /// None takes no place in the 2000 numbering and is 0, so an unset EventLogCodeID and a
        /// device code of 0 both read as None.
        /// </summary>
        [EnumMember] None = 0,
        [EnumMember] NotUsedForLongTime = 2056,
        [EnumMember] PowerOnMECondition = 2057,
        [EnumMember] PowerOnTooManyTestFailures = 52, // EVENT_HS_TOO_MANY_FAILS_VIOLATION
        [EnumMember] PowerRemoved = 2059,
        [EnumMember] PowerResent = 2060,
        [EnumMember] PowerReset = 282, // EVENT_RELAY_POWER_RESET
        [EnumMember] PwdResetEsc = 2062,
        [EnumMember] PwrOn = 2063,
        [EnumMember] RandomRetestSkip = 2064,
        [EnumMember] RelayReboot = 2065,
        [EnumMember] RemoteStart = 2066,
        [EnumMember] RetestFail = 2067,
        [EnumMember] RetestMissed = 2068,
        [EnumMember] RetestNoStart = 2069,
        [EnumMember] RetestPass = 2070,
        [EnumMember] RetestRefused = 2071,
        [EnumMember] RollingRetestResult = 1007, // the driving-retest BrAC reading the eligibility check reads as 1007
        [EnumMember] RunningFeatureMissedRetest1 = 2073,
        [EnumMember] RunningFeatureMissedRetest1ViolationAndHorn = 2074,
        [EnumMember] RunningFeatureMissedRetest2 = 2075,
        [EnumMember] RunningFeatureMissedRetest2ViolationAndHorn = 2076,
        [EnumMember] RunningFeatureTooManyClientTSTFailures = 2077,
        [EnumMember] RunningFeatureTooManyTestFailures = 2078,
        [EnumMember] ServiceStart = 2079,
        [EnumMember] StartAttempt = 2080,
        [EnumMember] StartFail = 2081,
        [EnumMember] StartNoViolationCode = 2082,
        [EnumMember] StartPass = 72, // EVENT_HS_BAC_PASS
        [EnumMember] StartPwrOn = 2084,
        /// <summary>
        /// A device code with no member here, such as 27, still casts without error; the result has
        /// no name, and Enum.IsDefined returns false for it.
        /// </summary>
        [EnumMember] TamperingAttempt = 1003, // EVENT_EQUIPMENT_TAMPERING
        [EnumMember] TempAlarm = 2086,
        [EnumMember] TempStart = 2087,
        [EnumMember] UserEndTest = 2088,
    }

    /// <summary>
    /// No members: every value of this type is unnamed, and default(EventLogReportID) is 0.
    /// </summary>
    [Serializable, DataContract]
    public enum EventLogReportID
    {
    }

    // The numbers index PlusData.EventLogServiceToService (the ServiceID each is billed as); installs and de-installs
    // as in PlusData.EventLogServiceInstalls {0,5,11,7} and EventLogServiceDeinstalls {2,3,6}; services past 12 have no ServiceID.
    [Serializable, DataContract]
    public enum EventLogServiceID
    {
        /// <summary>
        /// Values past 12 start here at 14 and follow the list's order up to 54; 12 and 13 belong
        /// to no member.
        /// </summary>
        [EnumMember] AlcoholTest = 14,
        [EnumMember] BypassCalCor = 15,
        [EnumMember] Calibration = 16,
        [EnumMember] Clean = 17,
        [EnumMember] DATADOWNLOADEND = 18,
        [EnumMember] Deinstall = 2,
        [EnumMember] DeinstallNonactivation = 6,
        [EnumMember] DeinstallOtherVehicle = 3,
        /// <summary>
        /// Alias of EarlyRecall (4) without [EnumMember]; C# lets an enum member refer to one
        /// declared below it, so this order compiles.
        /// </summary>
        Early_Recall = EarlyRecall,
        [EnumMember] EarlyRecall = 4,
        EarlyRecallReset = EarlyRecall,
        [EnumMember] eGasSensorCheck = 19,
        [EnumMember] ePonsse54Calibration = 20,
        ERecall = EarlyRecall,
        [EnumMember] ErrorLog = 10,
        [EnumMember] eSensorCalibration = 21,
        [EnumMember] EventLogService = 22,
        [EnumMember] FinalDownload = 23,
        [EnumMember] FinalRemoval = 24,
        [EnumMember] FirmwareUpgrade = 25,
        [EnumMember] FSTest = 26,
        [EnumMember] GeneralService = 27,
        [EnumMember] GlobalEventLog = 28,
        [EnumMember] GPSTracking = 29,
        [EnumMember] Ind = 30,
        [EnumMember] Initial = 31,
        [EnumMember] Inspection = 32,
        [EnumMember] InspSvcCam = 33,
        [EnumMember] InspSvcVeh = 34,
        /// <summary>
        /// Install is 0, so an unset EventLogServiceID reads as Install and indexes the first entry
        /// of the service mapping.
        /// </summary>
        [EnumMember] Install = 0,
        /// <summary>
        /// Resolves through SwapIn to Other, value 5, which is one of the install numbers.
        /// </summary>
        InterlockExchange = SwapIn,
        [EnumMember] InventoryReceive = 8,
        [EnumMember] L3 = 35,
        [EnumMember] LOBSetup = 36,
        [EnumMember] LOF = 37,
        [EnumMember] LOFU = 38,
        [EnumMember] ManualDownloadReport = 39,
        [EnumMember] Misc = 40,
        [EnumMember] Monitor = 1,
        MonitoringCheck = Monitor,
        MonthlyMonitor = Monitor,
        [EnumMember] NO_SERVICE = 41,
        [EnumMember] NoCommDeInstall = 42,
        [EnumMember] NoCommSwapOut = 43,
        /// <summary>
        /// None here is 44, not 0: a zero value means Install, and a test against None compares
        /// with 44.
        /// </summary>
        [EnumMember] None = 44,
        [EnumMember] Normal = 45,
        [EnumMember] Other = 5,
        [EnumMember] PrecisionTest = 46,
        QS_MONITOR = Monitor,
        // Quick Service's monitor and recall start under the names its appointment lookup compares.
        Monitor_Start = QS_MONITOR,
        [EnumMember] RANDOM = 47,
        [EnumMember] Recall = 7,
        Recall_Start = Recall,
        Receive_from_Factory = InventoryReceive,
        /// <summary>
        /// ReceiveMail is DeinstallNonactivation's 6, a de-install number, while SendMail below is
        /// Recall's 7, an install number.
        /// </summary>
        ReceiveMail = DeinstallNonactivation,
        /// <summary>
        /// ReInstall resolves to 11, ReinstallSameVehicle's install number.
        /// </summary>
        ReInstall = ReinstallSameVehicle,
        [EnumMember] ReinstallSameVehicle = 11,
        [EnumMember] Removal = 48,
        [EnumMember] Repair = 49,
        [EnumMember] Reset = 50,
        SendMail = Recall,
        [EnumMember] Service = 51,
        [EnumMember] ServiceStart = 9,
        Swap_Out = SwapOut,
        SwapdeviceOut = SwapOut,
        /// <summary>
        /// SwapIn and InterlockExchange both end at Other's 5, so which of the three names ToString
        /// or Enum.GetName returns for 5 is not fixed.
        /// </summary>
        SwapIn = Other,
        /// <summary>
        /// SwapOut, Swap_Out and SwapdeviceOut all resolve to DeinstallOtherVehicle's 3, a
        /// de-install number.
        /// </summary>
        SwapOut = DeinstallOtherVehicle,
        [EnumMember] Tampering = 52,
        [EnumMember] V25 = 53,
        [EnumMember] VehicleUpgrade = 54,
    }

    [Serializable, DataContract]
    public enum Fc250HumID
    {
        /// <summary>
        /// NotPresent is 0, so a default Fc250HumID already reads as NotPresent.
        /// </summary>
        [EnumMember] NotPresent = 0,
    }

    [Serializable, DataContract]
    public enum FeeGroupTypeID
    {
        /// <summary>
        /// Thirteen groups numbered 1 to 13 in listed order, so a new group needs 14.
        /// </summary>
        [EnumMember] BUS = 1,
        [EnumMember] CaliforniaSCRAM = 2,
        [EnumMember] CM40 = 3,
        [EnumMember] FC250 = 4,
        [EnumMember] Impact = 5,
        [EnumMember] OffRoadCA = 6,
        [EnumMember] OH = 7,
        [EnumMember] SD = 8,
        [EnumMember] Special = 9,
        [EnumMember] TAS = 10,
        [EnumMember] VID = 11,
        [EnumMember] VIDR = 12,
        [EnumMember] VIR = 13,
    }

    [Serializable, DataContract]
    public enum FileArea
    {
        /// <summary>
        /// Twelve areas numbered 1 to 12; 0 names no area.
        /// </summary>
        [EnumMember] ClientCameraCaptureImage = 1,
        [EnumMember] ClientDiagnostics = 2,
        [EnumMember] CompanyLogo = 3,
        [EnumMember] CrystalReport = 4,
        [EnumMember] ErrorLog = 5,
        [EnumMember] EventLogError = 6,
        [EnumMember] Failed = 7,
        [EnumMember] Llf = 8,
        [EnumMember] OfflineFirmware = 9,
        [EnumMember] Other = 10,
        [EnumMember] ServerProfiled = 11,
        [EnumMember] ServerUnprofiled = 12,
    }

    /// <summary>
    /// Declared without members, so any value cast to it, 0 included, is unnamed.
    /// </summary>
    [Serializable, DataContract]
    public enum HornSettingID
    {
    }

    [Serializable, DataContract]
    public enum HumID
    {
    }

    [Serializable, DataContract]
    public enum InstallStatusID
    {
        /// <summary>
        /// 4 and 10 are skipped in this numbering, so a stored 4 or 10 casts to an unnamed status;
        /// 0 has no member either.
        /// </summary>
        [EnumMember] AlreadyInstalled = 1,
        [EnumMember] Available = 2,
        [EnumMember] AvailableForInstall = 3,
        [EnumMember] Deinstall = 5,
        [EnumMember] DiffClient = 6,
        [EnumMember] Error_ = 7,
        [EnumMember] FULL_INSTALL = 8,
        [EnumMember] InInventory = 9,
        [EnumMember] INSTALL_COMPLETE = 11,
        [EnumMember] Installed = 12,
        // The unit is installed (on this client): the service console's and the MMU appointment's names for Installed.
        Install = Installed,
        /// <summary>
        /// Install and ClientInstalled equal Installed's 12 but lack [EnumMember], so only
        /// Installed is in the data contract, while ToString on 12 may give any of the three names.
        /// </summary>
        ClientInstalled = Installed,
        [EnumMember] MultipleClientMatch = 13,
        [EnumMember] NA = 14,
        [EnumMember] NoSpot = 15,
        [EnumMember] NotAvailableForInstall = 16,
        [EnumMember] NotInstalled = 17,
        [EnumMember] ReInstall = 18,
        [EnumMember] RemovedFromInstalledVehicle = 19,
        [EnumMember] ToBeInstalled = 20,
        [EnumMember] Uninstalled = 21,
        [EnumMember] UsedOnAnotherClient = 22,
    }

    [Serializable, DataContract]
    public enum ProductID
    {
        [EnumMember] Breathalyzer = 1,
    }

    [Serializable, DataContract]
    public enum SecTokID
    {
        /// <summary>
        /// Tokens 1 to 51 with no 0; the numbers are written out, so reordering the list changes no
        /// key.
        /// </summary>
        [EnumMember] AllowCleanDevice = 1,
        [EnumMember] AllowEditServiceDate = 2,
        [EnumMember] AllowEventLogAccess = 3,
        [EnumMember] AllowFirmwareUpdate = 4,
        [EnumMember] AllowModifyNonCCPayment = 5,
        [EnumMember] AllowOptionDownload = 6,
        [EnumMember] AllowRemoveFinancialAssistancePayments = 7,
        [EnumMember] AllowRemoveTaldeToPayments = 8,
        [EnumMember] AllowTaldeToPayment = 9,
        [EnumMember] AllowZeroQuantitiesForDefaults = 10,
        [EnumMember] aUD_CanSendEngineFingerPrint = 11,
        [EnumMember] CanChangeServiceType = 12,
        [EnumMember] CanChangeServiceTypeInvoice = 13,
        [EnumMember] CanEditPrice = 14,
        [EnumMember] CanEditServiceDate = 15,
        [EnumMember] CanRemoveInvoice = 16,
        [EnumMember] CanSkipMAReturnDateValidation = 17,
        [EnumMember] CanViewAdjustments = 18,
        [EnumMember] CleanDevice = 19,
        [EnumMember] ClientDebugOptions = 20,
        [EnumMember] ClientView = 21,
        [EnumMember] Debug = 22,
        [EnumMember] Disable_Time_Sync = 23,
        [EnumMember] DriveTimeRestriction = 24,
        [EnumMember] eCanRunOptionSimulator = 25,
        [EnumMember] eServiceL250 = 26,
        [EnumMember] FleetService = 27,
        [EnumMember] HmuService = 28,
        [EnumMember] InvoiceAllowPriceChange = 29,
        [EnumMember] InvoicePermitToRemove = 30,
        [EnumMember] InvoicePermitToView = 31,
        [EnumMember] IsAllowedToOpenOptionSimulator = 32,
        [EnumMember] ManualUpload = 33,
        [EnumMember] NonCCPayments = 34,
        [EnumMember] OfflineClientEnroll = 35,
        [EnumMember] OptionUpdates = 36,
        [EnumMember] QB = 37,
        [EnumMember] QSvcSelectPrimary = 38,
        [EnumMember] ReInstall = 39,
        [EnumMember] serviceCam = 40,
        [EnumMember] SetClientInForm = 41,
        [EnumMember] SetOption = 42,
        [EnumMember] SwitchToL250 = 43,
        [EnumMember] tFC250Calibration = 44,
        [EnumMember] tok_630_SetDeviceVehicleID = 45,
        [EnumMember] TurnONBYP = 46,
        [EnumMember] UpdateFirmware = 47,
        [EnumMember] ViewEventLog = 48,
        [EnumMember] WarmupSettings = 49,
        [EnumMember] WarmupTimes = 50,
        [EnumMember] WizAddNewClient = 51,
    }

    // Install and Deinstall as in PlusData.InstallServices {1,13} and RemovalServices {52,6}.
    [Serializable, DataContract]
    public enum ServiceID
    {
        /// <summary>
        /// Numbered from 2 in listed order up to 123, with exceptions: Install is fixed at 1,
        /// Deinstall at 52 and FirstTimeInstall at 124. The run skips 35 and 52, and 0 names
        /// nothing, so default(ServiceID) is unnamed.
        /// </summary>
        [EnumMember] addMonitorIsLps = 2,
        [EnumMember] AddMonitorVaLP = 3,
        [EnumMember] Allowance = 4,
        [EnumMember] CableLocationChange = 5,
        [EnumMember] CableRepositioning = 6,
        [EnumMember] CalibrationOnTheSpot = 7,
        [EnumMember] CalService = 8,
        [EnumMember] CameraTamper = 9,
        [EnumMember] CompanyChangeOut = 10,
        [EnumMember] CompleteSystem = 11,
        /// <summary>
        /// Deinstall's 52 is outside its alphabetical place; moving it into the run would change
        /// its key.
        /// </summary>
        [EnumMember] Deinstall = 52,
        [EnumMember] DEVICE_CALIBRATION = 12,
        [EnumMember] DeviceEMS = 13,
        [EnumMember] DeviceServiceFEP_NC1_Monitor = 14,
        [EnumMember] Disable = 15,
        [EnumMember] DTC = 16,
        [EnumMember] EarlyRecall = 17,
        [EnumMember] EarlySetupFee = 18,
        [EnumMember] ECMCalibration = 19,
        [EnumMember] Exchange = 20,
        [EnumMember] FC250Calibration = 21,
        [EnumMember] Final = 22,
        [EnumMember] FleetInstall = 23,
        [EnumMember] FleetSwap = 24,
        [EnumMember] Function_Simulator = 25,
        [EnumMember] Hopkins = 26,
        [EnumMember] IgnitionInterlock = 27,
        [EnumMember] Install = 1,
        [EnumMember] Install_IE = 28,
        [EnumMember] Installation = 29,
        [EnumMember] InstallInspection = 30,
        [EnumMember] InstallModule = 31,
        [EnumMember] InstallOnSpotLearn = 32,
        [EnumMember] InstallPrimary = 33,
        [EnumMember] InstallPrimaryCellular = 34,
        // Quick Service's name for the install service.
        InstallService = Install,
        [EnumMember] InstVssLps = 36,
        [EnumMember] Interlock_Exchange = 37,
        [EnumMember] InvoiceCorrection = 38,
        [EnumMember] KEY_LOG_IN = 39,
        [EnumMember] LampReplace = 40,
        [EnumMember] LDVCreationOnly = 41,
        [EnumMember] LeaseServices = 42,
        [EnumMember] LIMITED_TIME_SERVICE = 43,
        [EnumMember] LkverTake = 44,
        [EnumMember] LOAD_KEY_CARD = 45,
        [EnumMember] MissedAppointment = 46,
        [EnumMember] MissedAppt = 47,
        [EnumMember] MN_MVDTITLEADM = 48,
        [EnumMember] MN_MVDTITLEFEE = 49,
        [EnumMember] ModuleTesting = 50,
        [EnumMember] monitor = 51,
        [EnumMember] Monitoring = 53,
        [EnumMember] MonitorInvoice = 54,
        [EnumMember] MonitorLP = 55,
        [EnumMember] MonitorNoActivationFee = 56,
        [EnumMember] MonitorWaterfallSwap = 57,
        [EnumMember] NewVehicleSetup = 58,
        [EnumMember] NII_Combined = 59,
        [EnumMember] NII_Medicaid = 60,
        [EnumMember] NII_TANF = 61,
        [EnumMember] NMServiceBatchFee = 62,
        [EnumMember] NoCharge = 63,
        [EnumMember] NonCommunication = 64,
        [EnumMember] OBD = 65,
        [EnumMember] OBDNoCAN = 66,
        [EnumMember] OH_ADMINFEE = 67,
        [EnumMember] OH_FLOATVERIFY = 68,
        [EnumMember] OH_NONUSEPERMIT = 69,
        [EnumMember] OH_TITLE = 70,
        [EnumMember] OHDUPLICATE = 71,
        [EnumMember] OHTITLEVOID = 72,
        [EnumMember] PackageMMU = 73,
        [EnumMember] PAM_DailyMonitor = 74,
        [EnumMember] PAM_Deinstall = 75,
        [EnumMember] PAM_EarlyRecallReset = 76,
        [EnumMember] PAM_Install = 77,
        [EnumMember] PAM_InterlockExchange = 78,
        [EnumMember] PAM_MonthlyMonitor = 79,
        [EnumMember] PortableBreathTestKit = 80,
        [EnumMember] ProcessDIEM_ActiveUserONLY = 81,
        [EnumMember] PROGRAM_REGULAR_SERVICE = 82,
        [EnumMember] QSEarlyRecall = 83,
        [EnumMember] Recallap = 84,
        [EnumMember] RECEIVEMAIL = 85,
        [EnumMember] Reinstall = 86,
        [EnumMember] ReinstallService = 87,
        [EnumMember] Reinstate = 88,
        [EnumMember] ReinstateService = 89,
        [EnumMember] RemoveFromDevice = 90,
        [EnumMember] ReplaceCamera = 91,
        [EnumMember] ReplaceEquipment = 92,
        [EnumMember] ReplacementModule = 93,
        [EnumMember] ReplaceRelay = 94,
        [EnumMember] SCHEDULED_CAL = 95,
        [EnumMember] SCRAM = 96,
        [EnumMember] SendMail = 97,
        [EnumMember] ServiceCheck = 98,
        [EnumMember] ServiceReminder = 99,
        [EnumMember] StaticRamp = 100,
        [EnumMember] SWAP_GAS = 101,
        [EnumMember] Swap_Install_Fee_Required = 102,
        [EnumMember] Swap_Install_No_Fee = 103,
        [EnumMember] SwapCamera = 104,
        [EnumMember] SwapFromDeviceToDevice = 105,
        [EnumMember] SwapIn = 106,
        [EnumMember] SwapOut = 107,
        [EnumMember] TaldeTo = 108,
        [EnumMember] TamperService = 109,
        [EnumMember] ToC = 110,
        [EnumMember] ToRetest = 111,
        [EnumMember] Undefined = 112,
        [EnumMember] ValidationData = 113,
        [EnumMember] VEH_TRANSFER_DWN = 114,
        [EnumMember] VEHICLE_SWAP = 115,
        [EnumMember] VehicleImmobilization = 116,
        [EnumMember] VehicleImmobilizationReset = 117,
        [EnumMember] VehicleLogServices = 118,
        [EnumMember] VehicleReset = 119,
        [EnumMember] VehicleSearch = 120,
        [EnumMember] VehicleTracking = 121,
        [EnumMember] VideoMonitoring = 122,
        [EnumMember] WINTER_SERVICE_CALL = 123,
        /// <summary>
        /// FirstTimeInstall sits at the end with 124, one past WINTER_SERVICE_CALL, out of
        /// alphabetical order.
        /// </summary>
        [EnumMember] FirstTimeInstall = 124,
    }

    [Serializable, DataContract]
    public enum StateID
    {
        /// <summary>
        /// Only CO and MA, 1 and 2; any other state's key casts to an unnamed value.
        /// </summary>
        [EnumMember] CO = 1,
        [EnumMember] MA = 2,
    }

    [Serializable, DataContract]
    public enum SystemMessageTypeID
    {
        /// <summary>
        /// Ten message types numbered 1 to 10 in listed order; 0 is unnamed.
        /// </summary>
        [EnumMember] Alert_Client = 1,
        [EnumMember] Alert_Vehicle = 2,
        [EnumMember] Client = 3,
        [EnumMember] CLIENT_INSTALL = 4,
        [EnumMember] QuickServiceClient = 5,
        [EnumMember] QuickServiceVehicle = 6,
        [EnumMember] StartupMessage = 7,
        [EnumMember] User = 8,
        [EnumMember] Vehicle = 9,
        [EnumMember] VEHICLE_INSTALL = 10,
    }

    [Serializable, DataContract]
    public enum UnitTypeID
    {
        [EnumMember] BLESampleHead250AlreMex = 1,
        [EnumMember] BLESAMPLEHEAD250G = 2,
        [EnumMember] BLESAMPLEHEAD250L = 3,
        [EnumMember] BLESampleHead250WiFi = 4,
        [EnumMember] Camera = 5,
        [EnumMember] CameraFW = 6,
        [EnumMember] CB = 7,
        [EnumMember] CM500_70 = 8,
        [EnumMember] Handset = 9,
        [EnumMember] HandsetFW = 10,
        [EnumMember] MMU = 11,
        [EnumMember] MMU_Base = 12,
        [EnumMember] PAMV3_Controller = 13,
        [EnumMember] PAMV3_Sampler = 14,
        [EnumMember] Protocol = 15,
        [EnumMember] Relay = 16,
        [EnumMember] Relay2 = 17,
        [EnumMember] Relay_Old = 18,
        [EnumMember] RelayFW = 19,
        [EnumMember] RTU = 20,
        [EnumMember] Sampler = 21,
        [EnumMember] ServerUI = 22,
        [EnumMember] SL_500_70 = 23,
        /// <summary>
        /// CLIC takes 24 at the end instead of its alphabetical place after CB, while the members
        /// above run 1 to 23 in listed order.
        /// </summary>
        [EnumMember] CLIC = 24,
    }

    /// <summary>A unit's stock status; 1 is the in-stock status inventory receiving sets.</summary>
    [Serializable, DataContract]
    public enum UnitStatusID
    {
        [EnumMember] Available = 1,
    }

    /// <summary>
    /// No members, like HornSettingID and HumID; default(VehicleMakeID) is 0 and unnamed.
    /// </summary>
    [Serializable, DataContract]
    public enum VehicleMakeID
    {
    }

    [Serializable, DataContract]
    public enum WebUserID
    {
        [EnumMember] Application = 1,
        [EnumMember] Empty = 2,
        /// <summary>
        /// None is 0, so an unset WebUserID reads as None; the other five run 1 to 5 alphabetically
        /// around it.
        /// </summary>
        [EnumMember] None = 0,
        [EnumMember] NotSet = 3,
        [EnumMember] System = 4,
        [EnumMember] Undefined = 5,
    }

    [Serializable, DataContract]
    public enum WebUserTypeID
    {
        [EnumMember] Technician = 1,
    }

    /// <summary>The kind of clients a location serves.</summary>
    public enum LocationClientTypeID
    {
        /// <summary>
        /// Without DataContract, data-contract serialization writes every member by its name with
        /// no [EnumMember] needed; 0 is unnamed.
        /// </summary>
        Correctional = 1,
    }

    /// <summary>Conviction states with rules of their own (Oregon's install restriction).</summary>
    public enum ConvictionStateID
    {
        /// <summary>
        /// Takes RegionID.OR_STATE's value, so the two compare equal once both are cast to int;
        /// changing that RegionID member changes this one.
        /// </summary>
        ConvictionState_OregonRest = RegionID.OR_STATE,
    }
}
