using System;
using System.Collections.Generic;

using PlusDomain;

namespace L250_DLL
{
    public partial class Protocol
    {
        #region unified device features

        /// <summary>Unified communications between units features configuration.</summary>
        public partial class HandsetOptions
        {
            /// <summary>Unified post test photo feature.</summary>
            [PlusDeviceHandler.UnifiedOption("Post Test Photo", typeof(bool))]
            public bool postTestPhoto { get; set; }
            /// <summary> Unified recallToneRetest feature. </summary>
            [PlusDeviceHandler.UnifiedOption("recallToneRetest", typeof(bool))]
            public bool recallToneRetest { get; set; }
            /// <summary>Unified tester options enable running retests option.</summary>
            [PlusDeviceHandler.UnifiedOption("Running Retest Enabled", typeof(bool))]
            public bool runningRetestEnabled { get; set; }
            /// <summary>Unified tester options enable horn option.</summary>
            [PlusDeviceHandler.UnifiedOption("Horn Enabled", typeof(bool))]
            public bool hornEnabled { get; set; }
            /// <summary>Unified tester options enable breath temperature abort option.</summary>
            [PlusDeviceHandler.UnifiedOption("Breath Temperature Abort Enabled", typeof(bool))]
            public bool enableBreathTempAbort { get; set; }
            /// <summary>Unified tester options enable BrAC fail horn until engine off option.</summary>
            [PlusDeviceHandler.UnifiedOption("Brac Fail Horn Until Engine Off Enabled", typeof(bool))]
            public bool bracFailEngineOffHornOff { get; set; }
            /// <summary>Unified tester options enable RRT immobilize warning option.</summary>
            [PlusDeviceHandler.UnifiedOption("Immobilize Message Enabled", typeof(bool))]
            public bool rrtImmobilizeWarning { get; set; }
            /// <summary>Unified tester options enable repeated retest option.</summary>
            [PlusDeviceHandler.UnifiedOption("Repeat Retest Enabled", typeof(bool))]
            public bool repeatedRetest { get; set; }
            /// <summary>Unified tester options enable dst option.</summary>
            [PlusDeviceHandler.UnifiedOption("DST Enabled", typeof(bool))]
            public bool dstEnabled { get; set; }
            /// <summary>Unified tester options enable relay override.</summary>
            [PlusDeviceHandler.UnifiedOption("Operate Without Relay Enabled", typeof(bool))]
            public bool canOperateWithoutRelay { get; set; }
            /// <summary>Unified tester options enable high temperature cell abort option.</summary>
            [PlusDeviceHandler.UnifiedOption("High Temperature Cell Abort Enabled", typeof(bool))]
            public bool highCellTempAbort { get; set; }
            /// <summary>Unified tester options enable log temperature data to protocol option.</summary>
            [PlusDeviceHandler.UnifiedOption("Log Breath Temperatures Enabled", typeof(bool))]
            public bool logBreathTempData { get; set; }
            /// <summary>Unified tester options enable breath signature option.</summary>
            [PlusDeviceHandler.UnifiedOption("Breath Signature Abort Enabled", typeof(bool))]
            public bool fcBreathSignatureAbortEnable { get; set; }
            /// <summary>Unified tester options HUM overrides signature option.</summary>
            [PlusDeviceHandler.UnifiedOption("Hum Overrides Signature Enabled", typeof(bool))]
            public bool humOverrideBreathSignatureAbort { get; set; }
            /// <summary>Unified tester options one valid signature accepts sample option.</summary>
            [PlusDeviceHandler.UnifiedOption("One Valid Signature Accepts Sample Enabled", typeof(bool))]
            public bool oneValidBreathSignatureAcceptsSample { get; set; }
            /// <summary>Unified tester options BrAC fail horn option.</summary>
            [PlusDeviceHandler.UnifiedOption("Brac Fail Horn Enabled", typeof(bool))]
            public bool bracFailHornEnable { get; set; }
            /// <summary>Unified tester options RRT engine off option.</summary>
            [PlusDeviceHandler.UnifiedOption("Retest Engine Off Violation Enabled", typeof(bool))]
            public bool rrtEngineOffViolation { get; set; }
            /// <summary>Unified tester options enable target detection.</summary>
            [PlusDeviceHandler.UnifiedOption("Target Detect Enabled", typeof(bool))]
            public bool targetDetectEnabled { get; set; }
            /// <summary>Unified tester options enable target tracking.</summary>
            [PlusDeviceHandler.UnifiedOption("Target Track Enabled", typeof(bool))]
            public bool targetTrackEnabled { get; set; }
            /// <summary>Unified tester options enable show passed brac option.</summary>
            [PlusDeviceHandler.UnifiedOption("Show Passed Brac Enabled", typeof(bool))]
            public bool dispPassBrac { get; set; }
            /// <summary>Unified tester options enable warning brac option.</summary>
            [PlusDeviceHandler.UnifiedOption("Show Warn Brac Enabled", typeof(bool))]
            public bool dispWarnBrac { get; set; }
            /// <summary>Unified tester options enable show failed brac option.</summary>
            [PlusDeviceHandler.UnifiedOption("Show Fail Brac Enabled", typeof(bool))]
            public bool dispFailBrac { get; set; }
            /// <summary>Unified tester options brac format option.</summary>
            [PlusDeviceHandler.UnifiedOption("Brac Display Type", typeof(int))]
            public BracDisplayFormat bracDisplayType { get; set; }
            /// <summary>Unified tester valid test confirmation option.</summary>
            [PlusDeviceHandler.UnifiedOption("Valid Test Confirmation Enabled", typeof(bool))]
            public bool vtcStartEnable { get; set; }
            /// <summary>Unified tester options valid retest confirmation option.</summary>
            [PlusDeviceHandler.UnifiedOption("Valid Retest Confirmation Enabled", typeof(bool))]
            public bool vtcRetestEnable { get; set; }
            /// <summary>Unified tester options valid test confirmation period option.</summary>
            [PlusDeviceHandler.UnifiedOption("Valid Test Confirmation Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt16 vtcStartWaitTime { get; set; }
            /// <summary>Unified tester options valid retest confirmation period option.</summary>
            [PlusDeviceHandler.UnifiedOption("Valid Retest Confirmation Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt16 vtcRetestWaitTime { get; set; }
            /// <summary>Unified tester options after max abort period option.</summary>
            [PlusDeviceHandler.UnifiedOption("Wait Period After Max Aborts", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt32 mabtWaitAbortsTimeSec { get; set; }
            /// <summary>Unified tester options blow wait period.</summary>
            [PlusDeviceHandler.UnifiedOption("Blow Wait Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt32 blowWaitSec { get; set; }
            /// <summary>Unified tester options startup wait period.</summary>
            [PlusDeviceHandler.UnifiedOption("Startup Wait Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt32 startupWaitSec { get; set; }
            /// <summary>Unified tester options stall protect period option.</summary>
            [PlusDeviceHandler.UnifiedOption("Stall Protect Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt32 stallProtectSec { get; set; }
            /// <summary>Unified tester options start sanction violation time.</summary>
            [PlusDeviceHandler.UnifiedOption("Violation Recorded After Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt32 startSanctionToneSec { get; set; }
            /// <summary>Unified tester options start sanction horn period option.</summary>
            [PlusDeviceHandler.UnifiedOption("Start Sanction Horn Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt32 startSanctionHornBlowsSec { get; set; }
            /// <summary>Unified tester options start sanction violation period option.</summary>
            [PlusDeviceHandler.UnifiedOption("Start Sanction Violation Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt32 startSanctionHornViolationSec { get; set; }
            /// <summary>Unified tester options timed fails period option.</summary>
            [PlusDeviceHandler.UnifiedOption("Fail Brac Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Minutes)]
            public UInt16 timedFailsMin { get; set; }
            /// <summary>Unified tester options timed high brac retest fail period option.</summary>
            [PlusDeviceHandler.UnifiedOption("High Brac Period IL", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Minutes)]
            public UInt16 timedHighBracFailsMin { get; set; }
            /// <summary>Unified tester options retest wait period option.</summary>
            [PlusDeviceHandler.UnifiedOption("Retest Wait Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt16 initialFailWaitSec { get; set; }
            /// <summary>Unified tester options retest wait period after a retest failed option.</summary>
            [PlusDeviceHandler.UnifiedOption("Wait Period After Retest Fail Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt16 retestFailWaitSec { get; set; }
            /// <summary>Unified tester options startup test exit wait period option.</summary>
            [PlusDeviceHandler.UnifiedOption("Startup Test Abort Retest Wait Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt16 abortIntervalSec { get; set; }
            /// <summary>Unified tester options retest exit wait period option.</summary>
            [PlusDeviceHandler.UnifiedOption("Retest Abort Wait Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt16 abortIntervalRunningSec { get; set; }
            /// <summary>Unified tester options sample volume option.</summary>
            [PlusDeviceHandler.UnifiedOption("Breath Volume (L)", typeof(double), PlusDeviceHandler.DbStorageUnitType.Mult10)]
            public float minBreathSampleVolume { get; set; }
            /// <summary>Unified tester options user defined run
            /// vehicle battery voltage level option.
            /// If battery voltage is not above the value specified
            /// by this option then run detection will not occur
            /// and the engine is determined to be off.</summary>
            [PlusDeviceHandler.UnifiedOption("Battery Run Voltage", typeof(double))]
            public float run12VoltAltLevel { get; set; }
            /// <summary>Unified tester options run RPM level option.</summary>
            [PlusDeviceHandler.UnifiedOption("Minimum Tach Frequency", typeof(int))]
            public uint minTachFreq { get; set; }
            /// <summary>Unified tester options run methods available option.</summary>
            [PlusDeviceHandler.UnifiedOption("Run Method List", typeof(EngineRunTypeID))]
            public RunMethod L250_runMethod { get; set; }
            /// <summary>Unified settings for maximum handset disconnect time</summary>
            [PlusDeviceHandler.UnifiedOption("Max Handset Disconnect Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt32 maxHandsetDisconnectTime { get; set; }
            /// <summary>Unified settings for maximum camera disconnect time</summary>
            [PlusDeviceHandler.UnifiedOption("Max Camera Disconnect Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt32 maxCameraDisconnectTime { get; set; }
            /// <summary>Unified settings for handset relay serial number mate flag</summary>
            [PlusDeviceHandler.UnifiedOption("RelaySerialNumberMate", typeof(int))]
            public UInt32 relaySerialNumberMate { get; set; }
            /// <summary>Unified settings for handset camera serial number mate flag</summary>
            [PlusDeviceHandler.UnifiedOption("CameraSerialNumberMate", typeof(int))]
            public UInt32 cameraSerialNumberMate { get; set; }
            /// <summary>Returns setting for maximum idle time before stopping power to the relay</summary>
            [PlusDeviceHandler.UnifiedOption("Low Power Idle Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Minutes)]
            public byte lowPowerIdleMinutes { get; set; }
            /// <summary>Returns setting for enabling power management</summary>
            [PlusDeviceHandler.UnifiedOption("Power Management List", typeof(int))]
            public PowerManagementSetting powerManagementEnabled { get; set; }
            /// <summary>Minimum maintain voltage</summary>
            [PlusDeviceHandler.UnifiedOption("Minimum Maintain Voltage", typeof(double))]
            public float minMaintainVolt { get; set; }
            /// <summary>Event clear start date</summary>
            [PlusDeviceHandler.UnifiedOption("EventClearStart Date", typeof(DateTime))]
            public DateTime250 eventClearStart { get; set; }
            /// <summary>Event clear end date</summary>
            [PlusDeviceHandler.UnifiedOption("EventClearEnd Date", typeof(DateTime))]
            public DateTime250 eventClearEnd { get; set; }
            /// <summary>Unified tester config: emergency override bypass setting list.</summary>
            [PlusDeviceHandler.UnifiedOption("Emergency Bypass List", typeof(int))]
            public OverrideSetting overrideBypassSetting { get; set; }
            /// <summary>Unified tester config: system type setting list.</summary>
            [PlusDeviceHandler.UnifiedOption("System Type", typeof(int))]
            public SystemType L250_systemType { get; set; }
            /// <summary>Unified send handset disconnect violation after time
            /// disconnect occurs code.</summary>
            [PlusDeviceHandler.UnifiedOption("Handset Disconnect Violations Horn Period", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public UInt32 handsetDisconnectViolationHornTime { get; set; }
            /// <summary>Unified tester options enable handset disconnect horn option</summary>
            [PlusDeviceHandler.UnifiedOption("Handset Disconnect Horn Enabled", typeof(bool))]
            public bool handsetDisconnectHornEnable { get; set; }
            /// <summary>Unified tester options enable RRT engine off option.</summary>
            [PlusDeviceHandler.UnifiedOption("Retest Engine Off No Horn Enabled", typeof(bool))]
            public bool rrtEngineOffHornOff { get; set; }
            /// <summary>Unified tester options timed fail startup only option.</summary>
            [PlusDeviceHandler.UnifiedOption("Timed Fail Startup Only", typeof(bool))]
            public bool timedFailStartupOnly { get; set; }
            /// <summary>Unified tester options timed high brac retest fail startup only option.</summary>
            [PlusDeviceHandler.UnifiedOption("Timed High Brac Fail Startup Only", typeof(bool))]
            public bool timedHighBracFailStartupOnly { get; set; }
            /// <summary>Unified tester options enable operate tests horn if engine off option.</summary>
            [PlusDeviceHandler.UnifiedOption("Test Refused Engine Off Horn Off", typeof(bool))]
            public bool testRefusedEngineOffHornOff { get; set; }
            /// <summary>EngineRunLevelRiseVoltage</summary>
            [PlusDeviceHandler.UnifiedOption("Engine Run Rise Voltage", typeof(double))]
            public float engineRunRiseVolt { get; set; }
            /// <summary>EngineRunLevelMaxVoltage</summary>
            [PlusDeviceHandler.UnifiedOption("Engine Run Max Voltage", typeof(double))]
            public float engineRunMaxVolt { get; set; }
            /// <summary>runningRetestEngineOffGrace</summary>
            [PlusDeviceHandler.UnifiedOption("Running Retest Engine Off Grace", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Seconds)]
            public uint runningRetestEngineOffGrace { get; set; }
            /// <summary>noReattemptsUntilRetest</summary>
            [PlusDeviceHandler.UnifiedOption("No Attempts Until Retest", typeof(bool))]
            public bool noReattemptsUntilRetest { get; set; }
            /// <summary>maxVtcStartupAttempts</summary>
            [PlusDeviceHandler.UnifiedOption("Max Vtc Start Attempts", typeof(int))]
            public byte maxVtcStartupAttempts { get; set; }
            /// <summary>maxVtcRetestAttempts</summary>
            [PlusDeviceHandler.UnifiedOption("Max Vtc Retest Attempts", typeof(int))]
            public byte maxVtcRetestAttempts { get; set; }
            /// <summary>displayVtcAttemptsRemaining</summary>
            [PlusDeviceHandler.UnifiedOption("Display Vtc Attempts Remaining", typeof(bool))]
            public bool displayVtcAttemptsRemaining { get; set; }
            /// <summary>vehicleId</summary>
            [PlusDeviceHandler.UnifiedOption("Vehicle ID", typeof(long))]
            public ulong vehicleId { get; set; }
            /// <summary>jurisdictionId</summary>
            [PlusDeviceHandler.UnifiedOption("Jurisdiction ID", typeof(int))]
            public ushort jurisdictionId { get; set; }
            /// <summary>gracePeriodProgramTestFailed</summary>
            [PlusDeviceHandler.UnifiedOption("gracePeriodProgramTestFailed", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Days)]
            public DateTime250 gracePeriodProgramTestFailed { get; set; }
            /// <summary>gracePeriodProgramTestRefused</summary>
            [PlusDeviceHandler.UnifiedOption("gracePeriodProgramTestRefused", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Days)]
            public DateTime250 gracePeriodProgramTestRefused { get; set; }
            /// <summary>gracePeriodRandomTestFailed</summary>
            [PlusDeviceHandler.UnifiedOption("gracePeriodRandomTestFailed", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Days)]
            public DateTime250 gracePeriodRandomTestFailed { get; set; }
            /// <summary>gracePeriodRandomTestRefused</summary>
            [PlusDeviceHandler.UnifiedOption("gracePeriodRandomTestRefused", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Days)]
            public DateTime250 gracePeriodRandomTestRefused { get; set; }
            /// <summary>vioProgramTestFailedCountToOverall</summary>
            [PlusDeviceHandler.UnifiedOption("vioProgramTestFailedCountToOverall", typeof(bool))]
            public bool vioProgramTestFailedCountToOverall { get; set; }
            /// <summary>vioProgramTestRefusedCountToOverall</summary>
            [PlusDeviceHandler.UnifiedOption("vioProgramTestRefusedCountToOverall", typeof(bool))]
            public bool vioProgramTestRefusedCountToOverall { get; set; }
            /// <summary>vioRandomTestFailedCountToOverall</summary>
            [PlusDeviceHandler.UnifiedOption("vioRandomTestFailedCountToOverall", typeof(bool))]
            public bool vioRandomTestFailedCountToOverall { get; set; }
            /// <summary>vioRandomTestRefusedCountToOverall</summary>
            [PlusDeviceHandler.UnifiedOption("vioRandomTestRefusedCountToOverall", typeof(bool))]
            public bool vioRandomTestRefusedCountToOverall { get; set; }
            /// <summary>maxVioProgramTestFailed</summary>
            public byte maxVioProgramTestFailed { get; set; }
            /// <summary>maxVioProgramTestRefused</summary>
            public byte maxVioProgramTestRefused { get; set; }
            /// <summary>maxVioRandomTestFailed</summary>
            public byte maxVioRandomTestFailed { get; set; }
            /// <summary>maxVioRandomTestRefused</summary>
            public byte maxVioRandomTestRefused { get; set; }
            /// <summary>alertRecordedViolation</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedViolation", typeof(bool))]
            public bool alertRecordedViolation { get; set; }
            /// <summary>alertRecordedFails</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedFails", typeof(bool))]
            public bool alertRecordedFails { get; set; }
            /// <summary>alertRecordedViolation2ndAttempts</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedViolation2ndAttempts", typeof(bool))]
            public bool alertRecordedViolation2ndAttempts { get; set; }
            /// <summary>alertRecordedStart</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedStart", typeof(bool))]
            public bool alertRecordedStart { get; set; }
            /// <summary>alertRecordedStartRefused</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedStartRefused", typeof(bool))]
            public bool alertRecordedStartRefused { get; set; }
            /// <summary>alertRecordedStartFailed</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedStartFailed", typeof(bool))]
            public bool alertRecordedStartFailed { get; set; }
            /// <summary>alertRecordedRunningRetest</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedRunningRetest", typeof(bool))]
            public bool alertRecordedRunningRetest { get; set; }
            /// <summary>alertRecordedRrtRefused</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedRrtRefused", typeof(bool))]
            public bool alertRecordedRrtRefused { get; set; }
            /// <summary>alertRecordedRrtFailed</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedRrtFailed", typeof(bool))]
            public bool alertRecordedRrtFailed { get; set; }
            /// <summary>alertRecordedRrtEngineOff</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedRrtEngineOff", typeof(bool))]
            public bool alertRecordedRrtEngineOff { get; set; }
            /// <summary>alertRecordedHighBac</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedHighBac", typeof(bool))]
            public bool alertRecordedHighBac { get; set; }
            /// <summary>alertRecordedLockout</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedLockout", typeof(bool))]
            public bool alertRecordedLockout { get; set; }
            /// <summary>alertRecordedHandsetDisconnect</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedHandsetDisconnect", typeof(bool))]
            public bool alertRecordedHandsetDisconnect { get; set; }
            /// <summary>alertRecordedRelayDisconnect</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedRelayDisconnect", typeof(bool))]
            public bool alertRecordedRelayDisconnect { get; set; }
            /// <summary>alertRecordedCameraDisconnect</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedCameraDisconnect", typeof(bool))]
            public bool alertRecordedCameraDisconnect { get; set; }
            /// <summary>alertRecordedArrivalTest</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedArrivalTest", typeof(bool))]
            public bool alertRecordedArrivalTest { get; set; }
            /// <summary>alertRecordedTimedFail</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedTimedFail", typeof(bool))]
            public bool alertRecordedTimedFail { get; set; }
            /// <summary>alertRecordedTimedHighBracFail</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedTimedHighBracFail", typeof(bool))]
            public bool alertRecordedTimedHighBracFail { get; set; }
            /// <summary>alertRecordedProgramTestFailed</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedProgramTestFailed", typeof(bool))]
            public bool alertRecordedProgramTestFailed { get; set; }
            /// <summary>alertRecordedProgramTestRefused</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedProgramTestRefused", typeof(bool))]
            public bool alertRecordedProgramTestRefused { get; set; }
            /// <summary>alertRecordedRandomTestFailed</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedRandomTestFailed", typeof(bool))]
            public bool alertRecordedRandomTestFailed { get; set; }
            /// <summary>alertRecordedRandomTestRefused</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedRandomTestRefused", typeof(bool))]
            public bool alertRecordedRandomTestRefused { get; set; }
            /// <summary>countStartAbortAsAttempt</summary>
            [PlusDeviceHandler.UnifiedOption("countStartAbortAsAttempt", typeof(bool))]
            public bool countStartAbortAsAttempt { get; set; }

            /// <summary>noAttempts</summary>
            [PlusDeviceHandler.UnifiedOption("noAttempts", typeof(bool))]
            public bool noAttempts { get; set; }
            /// <summary>noAttemptsTimer</summary>
            [PlusDeviceHandler.UnifiedOption("noAttemptsTimer", typeof(int))]
            public uint noAttemptsTimer { get; set; }
            /// <summary>noAttemptsHornandLightActive</summary>
            [PlusDeviceHandler.UnifiedOption("noAttemptsHornandLightActive", typeof(bool))]
            public bool noAttemptsHornandLightActive { get; set; }
            /// <summary>noAttemptsCounter</summary>
            [PlusDeviceHandler.UnifiedOption("noAttemptsCounter", typeof(int))]
            public byte noAttemptsCounter { get; set; }
            /// <summary>noAttemptsRefusalCounter</summary>
            [PlusDeviceHandler.UnifiedOption("noAttemptsRefusalCounter", typeof(int))]
            public byte noAttemptsRefusalCounter { get; set; }

            /// <summary>highBracVtcStartEnabled</summary>
            [PlusDeviceHandler.UnifiedOption("highBracVtcStartEnabled", typeof(bool))]
            public bool highBracVtcStartEnabled { get; set; }
            /// <summary>highBracVtcRetestEnabled</summary>
            [PlusDeviceHandler.UnifiedOption("highBracVtcRetestEnabled", typeof(bool))]
            public bool highBracVtcRetestEnabled { get; set; }

            /// <summary>quickTestEnabled</summary>
            [PlusDeviceHandler.UnifiedOption("quickTestEnabled", typeof(bool))]
            public bool quickTestEnabled { get; set; }

            /// <summary>bracCompensationEnabled</summary>
            [PlusDeviceHandler.UnifiedOption("bracCompensationEnabled", typeof(bool))]
            public bool bracCompensationEnabled { get; set; }
            /// <summary>adjustInternalCalOnStability</summary>
            [PlusDeviceHandler.UnifiedOption("adjustInternalCalOnStability", typeof(bool))]
            public bool adjustInternalCalOnStability { get; set; }
            /// <summary>countAbortsTowardNoAttempts</summary>
            [PlusDeviceHandler.UnifiedOption("countAbortsTowardNoAttempts", typeof(bool))]
            public bool countAbortsTowardNoAttempts { get; set; }
            /// <summary>retestForEngineOnStallProtect</summary>
            [PlusDeviceHandler.UnifiedOption("retestForEngineOnStallProtect", typeof(bool))]
            public bool retestForEngineOnStallProtect { get; set; }
            /// <summary>noAttemptsForStartup</summary>
            [PlusDeviceHandler.UnifiedOption("noAttemptsForStartup", typeof(bool))]
            public bool noAttemptsForStartup { get; set; }
            /// <summary>stallProtectEnabledWithNoAttempts</summary>
            [PlusDeviceHandler.UnifiedOption("stallProtectEnabledWithNoAttempts", typeof(bool))]
            public bool stallProtectEnabledWithNoAttempts { get; set; }
            /// <summary>powerDisconnectMinutes</summary>
            [PlusDeviceHandler.UnifiedOption("powerDisconnectMinutes", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Minutes)]
            public byte powerDisconnectMinutes { get; set; }
            /// <summary>lockoutAfterRetestRefused</summary>
            [PlusDeviceHandler.UnifiedOption("lockoutAfterRetestRefused", typeof(bool))]
            public bool lockoutAfterRetestRefused { get; set; }
            /// <summary>temporaryLockoutRetestMinutes</summary>
            [PlusDeviceHandler.UnifiedOption("temporaryLockoutRetestMinutes", typeof(TimeSpan), PlusDeviceHandler.DbStorageUnitType.Minutes)]
            public byte temporaryLockoutRetestMinutes { get; set; }

            /// <summary>abortIfSuckAfterTest</summary>
            [PlusDeviceHandler.UnifiedOption("abortIfSuckAfterTest", typeof(bool))]
            public bool abortIfSuckAfterTest { get; set; }
            /// <summary>alwaysPlayVioAlert</summary>
            [PlusDeviceHandler.UnifiedOption("alwaysPlayVioAlert", typeof(bool))]
            public bool alwaysPlayVioAlert { get; set; }
            /// <summary>endStallProtectOnHandsetDisconnect</summary>
            [PlusDeviceHandler.UnifiedOption("endStallProtectOnHandsetDisconnect", typeof(bool))]
            public bool endStallProtectOnHandsetDisconnect { get; set; }
            /// <summary>playNyAlertOnRetestFail</summary>
            [PlusDeviceHandler.UnifiedOption("playNyAlertOnRetestFail", typeof(bool))]
            public bool playNyAlertOnRetestFail { get; set; }
            /// <summary>emiCorrectionAbortEnabled</summary>
            [PlusDeviceHandler.UnifiedOption("emiCorrectionAbortEnabled", typeof(bool))]
            public bool emiCorrectionAbortEnabled { get; set; }
            /// <summary>vtcHornDelay</summary>
            [PlusDeviceHandler.UnifiedOption("vtcHornDelay", typeof(bool))]
            public bool vtcHornDelay { get; set; }
            /// <summary>vtcHoldoffSec</summary>
            [PlusDeviceHandler.UnifiedOption("vtcHoldoffSec", typeof(Int16))]
            public UInt16 vtcHoldoffSec { get; set; }
            /// <summary>noBlowWaitRefresh</summary>
            [PlusDeviceHandler.UnifiedOption("noBlowWaitRefresh", typeof(bool))]
            public bool noBlowWaitRefresh { get; set; }
            /// <summary>logStallProtectDisallowed</summary>
            [PlusDeviceHandler.UnifiedOption("logStallProtectDisallowed", typeof(bool))]
            public bool logStallProtectDisallowed { get; set; }
            /// <summary>maxVioConsecutiveFails</summary>
            [PlusDeviceHandler.UnifiedOption("maxVioConsecutiveFails", typeof(int))]
            public byte maxVioConsecutiveFails { get; set; }

            /// <summary>vioConsecutiveFailsCountToOverall</summary>
            [PlusDeviceHandler.UnifiedOption("vioConsecutiveFailsCountToOverall", typeof(bool))]
            public bool vioConsecutiveFailsCountToOverall { get; set; }

            /// <summary>alertRecordedConsecutiveFails</summary>
            [PlusDeviceHandler.UnifiedOption("alertRecordedConsecutiveFails", typeof(bool))]
            public bool alertRecordedConsecutiveFails{ get; set; }
        }

        #endregion // unified device features


    }
}
