/*
 * Declares part of the nested HandsetOptions class as plain auto-properties with no logic, shared
 * state or required call order. Nearly every property carries a UnifiedOption attribute that pairs
 * it with a display name, a declared value type, a DbStorageUnitType and a trailing integer.
 * Regions group violation limits and their flags, handset switches, grace periods, lockout and
 * service periods, two sets of allowed drive times, warmup and retest timing, and locale and hum
 * settings. The attribute's declared type often differs from the property's own type, such as int
 * against byte, TimeSpan against DateTime250 or uint, and bool against byte, so neither can be
 * inferred from the other.
 */
using PlusDeviceHandler;
using PlusDomain;
using System;
using System.Collections.Generic;

namespace L250_DLL
{
    public partial class Protocol
    {
        public partial class HandsetOptions
        {
            #region Violations

            // Handset userFlags
            [UnifiedOption("Startup Test Failed List", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioStartFailed { get; set; }

            /// <summary>
            /// This count is held in a byte although the attribute declares int, so it can only
            /// hold 0 to 255. Every maxVio limit in this region works the same way.
            /// </summary>
            [UnifiedOption("Max Violations Running Retest", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioRunningRetest { get; set; }

            /// <summary>
            /// The Rrt stem ties this limit to vioRrtRefusedCountToOverall and
            /// gracePeriodRrtRefused further down. The three are matched only by name, and nothing
            /// in this class links them.
            /// </summary>
            [UnifiedOption("Max Violations Retest Refused", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioRrtRefused { get; set; }

            /// <summary>
            /// Pairs by stem with vioRrtFailedCountToOverall and gracePeriodRrtFailed, whose
            /// display names use the same 'Retest Failed' wording.
            /// </summary>
            [UnifiedOption("Max Violations Retest Failed", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioRrtFailed { get; set; }

            /// <summary>
            /// Its display name drops the 'Max' wording used by its neighbours, but it is a byte
            /// count like them. It pairs with vioRrtEngineOffCountToOverall and
            /// gracePeriodRrtEngineOff.
            /// </summary>
            [UnifiedOption("Retest Engine Off Violations", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioRrtEngineOff { get; set; }

            /// <summary>
            /// The property stem is HighBac while the display name says 'High Brac'. The same split
            /// recurs in vioHighBacCountToOverall and gracePeriodHighBac, so search by both
            /// spellings when tracing this option.
            /// </summary>
            [UnifiedOption("Max Violations High Brac", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioHighBac { get; set; }

            /// <summary>
            /// Pairs by stem with vioLockoutCountToOverall and gracePeriodLockout. It is separate
            /// from the four periodLockout durations further down.
            /// </summary>
            [UnifiedOption("Max Violations Lockout", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioLockout { get; set; }

            /// <summary>
            /// Pairs by stem with vioHandsetDisconnectCountToOverall and
            /// gracePeriodHandsetDisconnect, whose display names are written as unspaced
            /// identifiers.
            /// </summary>
            [UnifiedOption("Max Violations Handset Disconnect", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioHandsetDisconnect { get; set; }

            /// <summary>
            /// The display name 'Max Disconnects' leaves out the word Relay that the property name
            /// carries. Its flag and grace period use the same 'Max Disconnects' wording.
            /// </summary>
            [UnifiedOption("Max Disconnects", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioRelayDisconnect { get; set; }

            /// <summary>
            /// Its matching flag and grace period are displayed as 'Camera Power Disconnect' rather
            /// than with the 'Max ... Violations' wording used here.
            /// </summary>
            [UnifiedOption("Max Camera Disconnect Violations", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioCameraDisconnect { get; set; }

            /// <summary>
            /// Pairs by stem with vioArrivalTestCountToOverall and gracePeriodArrivalTest.
            /// </summary>
            [UnifiedOption("Max Violations Arrival Test", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioArrivalTest { get; set; }

            /// <summary>
            /// The two Timed limits are the last byte counts in the region, and each has a matching
            /// flag and grace period.
            /// </summary>
            [UnifiedOption("Timed Fail Violations", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioTimedFail { get; set; }

            /// <summary>
            /// The display name uses Brac, matching its property stem TimedHighBracFail, unlike the
            /// HighBac limit above.
            /// </summary>
            [UnifiedOption("Timed High Brac Violations", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioTimedHighBracFail { get; set; }

            /// <summary>
            /// Seventeen vio...CountToOverall flags follow, each with a same-stem gracePeriod
            /// property below. Thirteen of them also match a maxVio byte above. Fails, 2ndAttempts,
            /// Start and StartRefused have no maxVio byte among those limits.
            /// </summary>
            [UnifiedOption("Too Many Fails Applied Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioFailsCountToOverall { get; set; }

            /// <summary>
            /// The display name 'Max Subsequent Lockouts Applied Enabled' shares no wording with
            /// the 2ndAttempts stem. Its grace period is gracePeriodViolation2ndAttempts.
            /// </summary>
            [UnifiedOption("Max Subsequent Lockouts Applied Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vio2ndAttemptsCountToOverall { get; set; }

            /// <summary>
            /// Shown as 'Max Startup Enabled'. It has no maxVio byte of its own, but has
            /// gracePeriodStart.
            /// </summary>
            [UnifiedOption("Max Startup Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioStartCountToOverall { get; set; }

            [UnifiedOption("Startup Test Refused Applied Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioStartRefusedCountToOverall { get; set; }

            /// <summary>
            /// This is the only Startup flag with a matching byte limit, maxVioStartFailed.
            /// </summary>
            [UnifiedOption("Startup Test Failed Applied Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioStartFailedCountToOverall { get; set; }

            [UnifiedOption("Max Retest Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioRunningRetestCountToOverall { get; set; }

            [UnifiedOption("Retest Refused Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioRrtRefusedCountToOverall { get; set; }

            [UnifiedOption("Retest Failed Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioRrtFailedCountToOverall { get; set; }

            [UnifiedOption("Retest Engine Off Applied Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioRrtEngineOffCountToOverall { get; set; }

            [UnifiedOption("Max High Brac Applied Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioHighBacCountToOverall { get; set; }

            [UnifiedOption("Max Lockout Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioLockoutCountToOverall { get; set; }

            /// <summary>
            /// The display name is an unspaced identifier rather than the spaced wording the other
            /// flags use. Keep the exact text when searching by name.
            /// </summary>
            [UnifiedOption("ViolationsHandsetDisconnectCountToOverall Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioHandsetDisconnectCountToOverall { get; set; }

            [UnifiedOption("Max Disconnects Applied Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioRelayDisconnectCountToOverall { get; set; }

            [UnifiedOption("Camera Power Disconnect Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioCameraDisconnectCountToOverall { get; set; }

            /// <summary>
            /// Like the HandsetDisconnect flag, this display name is written as an unspaced
            /// identifier.
            /// </summary>
            [UnifiedOption("ViolationsArrivalTestCountToOverall Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioArrivalTestCountToOverall { get; set; }

            [UnifiedOption("Timed Fail Applied Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioTimedFailCountToOverall { get; set; }

            /// <summary>
            /// This is the last flag, and it matches maxVioTimedHighBracFail and
            /// gracePeriodTimedHighBracFail.
            /// </summary>
            [UnifiedOption("Timed High Brac Applied Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioTimedHighBracFailCountToOverall { get; set; }

            /// <summary>
            /// This is a byte although the attribute declares int, so as a mask it can carry at
            /// most eight bits. No bit meanings are defined in this class.
            /// </summary>
            [UnifiedOption("Banked Lockout Mask", typeof(int), DbStorageUnitType.Default, 1)]
            public byte bankedLockoutMask { get; set; }

            #endregion

            #region Handset Options

            //// Handset Options
            [UnifiedOption("displayStallProtectTime", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool displayStallProtectTime { get; set; }

            /// <summary>
            /// In this region each display name repeats the property name exactly, instead of using
            /// a spaced label.
            /// </summary>
            [UnifiedOption("clearRelayLog", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool clearRelayLog { get; set; }

            [UnifiedOption("hornPulsOnBracFail", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool hornPulsOnBracFail { get; set; }

            /// <summary>
            /// The unit is Default rather than a time unit, so the attribute does not say what the
            /// number measures. As a byte it still ranges from 0 to 255.
            /// </summary>
            [UnifiedOption("hornPulsOnBracFailDuration", typeof(int), DbStorageUnitType.Default, 1)]
            public byte hornPulsOnBracFailDuration { get; set; }

            [UnifiedOption("retestStopDrivingPrompt", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool retestStopDrivingPrompt { get; set; }

            /// <summary>
            /// The name says seconds, but the attribute uses Default with int. As a byte the
            /// longest wait it can hold is 255 seconds, which is 4 minutes 15 seconds.
            /// </summary>
            [UnifiedOption("waitForLocationSeconds", typeof(int), DbStorageUnitType.Default, 1)]
            public byte waitForLocationSeconds { get; set; }

            [UnifiedOption("accelerometerEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool accelerometerEnabled { get; set; }

            [UnifiedOption("displayViolationTimer", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool displayViolationTimer { get; set; }

            [UnifiedOption("overrideActiveAfterLockout", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool overrideActiveAfterLockout { get; set; }

            [UnifiedOption("startupWaitForPhoto", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool startupWaitForPhoto { get; set; }

            [UnifiedOption("safeDisconnectMenu", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool safeDisconnectMenu { get; set; }

            private byte unused1 { get; set; }

            private byte unused2 { get; set; }

            private byte unused3 { get; set; }

            private byte unused4 { get; set; }

            private byte unused5 { get; set; }

            #endregion

            #region Grace Periods
            // Grace Periods
            [UnifiedOption("Grace Failure Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodFailure { get; set; }

            /// <summary>
            /// Grace periods hold durations in DateTime250, and the attribute declares TimeSpan
            /// with a unit, here Days. The same DateTime250 type also stores absolute times below,
            /// such as immobilizationEndTime and the drive-time bounds.
            /// </summary>
            [UnifiedOption("Grace Service Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodServiceDate { get; set; }

            [UnifiedOption("Grace Log Full Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodEventLogFull { get; set; }

            /// <summary>
            /// This period uses Seconds, unlike the Days of the grace periods around it.
            /// </summary>
            [UnifiedOption("Max Attempts Period", typeof(TimeSpan), DbStorageUnitType.Seconds, 1)]
            public DateTime250 maxAttemptsResetSetting { get; set; }

            /// <summary>
            /// The name says Date, but the attribute treats it as a TimeSpan measured in Minutes.
            /// </summary>
            [UnifiedOption("High Brac Lockout Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public DateTime250 highBacLockoutDateSetting { get; set; }

            // Violations Feature Grace Periods
            [UnifiedOption("Grace After Violation Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodViolation { get; set; }

            /// <summary>
            /// From here each grace period pairs by stem with a vio...CountToOverall flag. The
            /// gracePeriodViolation property just above has no such flag.
            /// </summary>
            [UnifiedOption("Too Many Fails Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodFails { get; set; }

            [UnifiedOption("Max Subsequent Lockouts Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodViolation2ndAttempts { get; set; }

            [UnifiedOption("Max Startup Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodStart { get; set; }

            [UnifiedOption("Startup Test Refused Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodStartRefused { get; set; }

            [UnifiedOption("Startup Test Failed Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodStartFailed { get; set; }

            [UnifiedOption("Max Retest Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodRunningRetest { get; set; }

            [UnifiedOption("Retest Refused Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodRrtRefused { get; set; }

            [UnifiedOption("Retest Failed Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodRrtFailed { get; set; }

            [UnifiedOption("Retest Engine Off Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodRrtEngineOff { get; set; }

            [UnifiedOption("Max High Brac Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodHighBac { get; set; }

            [UnifiedOption("Max Lockout Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodLockout { get; set; }

            /// <summary>
            /// The display name is an unspaced identifier, the same as gracePeriodArrivalTest
            /// further down.
            /// </summary>
            [UnifiedOption("GracePeriodHandsetDisconnect", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodHandsetDisconnect { get; set; }

            [UnifiedOption("Max Disconnects Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodRelayDisconnect { get; set; }

            [UnifiedOption("Camera Power Disconnect Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodCameraDisconnect { get; set; }

            [UnifiedOption("GracePeriodArrivalTest", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodArrivalTest { get; set; }

            [UnifiedOption("Timed Fail Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodTimedFail { get; set; }

            /// <summary>
            /// This is the last grace period. Like every grace period in this region except the two
            /// using Seconds and Minutes, it is measured in Days.
            /// </summary>
            [UnifiedOption("Timed High Brac Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodTimedHighBracFail { get; set; }

            #endregion

            #region Lockouts and Service Reminder

            /// <summary>
            /// There are four numbered lockout periods, all in Minutes. This class holds them only
            /// as independent values and does not enforce any order or relation between them.
            /// </summary>
            [UnifiedOption("Lockout 1 Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public DateTime250 periodLockout1 { get; set; }

            [UnifiedOption("Lockout 2 Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public DateTime250 periodLockout2 { get; set; }

            [UnifiedOption("Lockout 3 Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public DateTime250 periodLockout3 { get; set; }

            [UnifiedOption("Lockout 4 Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public DateTime250 periodLockout4 { get; set; }

            /// <summary>
            /// Unlike the Minutes-based lockout periods just above, this period is measured in
            /// Days.
            /// </summary>
            [UnifiedOption("Service Reminder Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 periodServiceReminder { get; set; }

            /// <summary>
            /// Boolean and bool are the same type, so the mixed spelling in this class has no
            /// effect.
            /// </summary>
            [UnifiedOption("Immobilize Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public Boolean immobilizationEnabled { get; set; }

            /// <summary>
            /// This is the only option whose attribute declares DateTime instead of TimeSpan, so
            /// its DateTime250 holds a point in time rather than a duration.
            /// </summary>
            [UnifiedOption("Immobilize End Date", typeof(DateTime), DbStorageUnitType.Default, 1)]
            public DateTime250 immobilizationEndTime { get; set; }

            #endregion

            #region Restricted Times (Drive Times)

            // Restricted Times
            [UnifiedOption("Allowed Drive Times Grace Period", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 restrictedServiceSetting { get; set; }

            /// <summary>
            /// This switch sits beside sixteen time bounds and fourteen day flags. Set A and Set B
            /// each have four start/end slots and seven day flags.
            /// </summary>
            [UnifiedOption("Allowed Drive Times Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public Boolean restrictedEnabled { get; set; }

            /// <summary>
            /// Drive-time bounds use the DateTime1900Rule unit instead of a plain time unit. Set A
            /// starts are restrictedOnTime1 to 4 and Set B starts are restrictedOnTime5 to 8.
            /// </summary>
            [UnifiedOption("Allowed Drive Times Set A - Start Time 1", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOnTime1 { get; set; }

            [UnifiedOption("Allowed Drive Times Set A - Start Time 2", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOnTime2 { get; set; }

            [UnifiedOption("Allowed Drive Times Set A - Start Time 3", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOnTime3 { get; set; }

            [UnifiedOption("Allowed Drive Times Set A - Start Time 4", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOnTime4 { get; set; }

            /// <summary>
            /// The slot index runs on across sets. For example, Set B start 2 is restrictedOnTime6
            /// and pairs with restrictedOffTime6.
            /// </summary>
            [UnifiedOption("Allowed Drive Times Set B - Start Time 1", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOnTime5 { get; set; }

            [UnifiedOption("Allowed Drive Times Set B - Start Time 2", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOnTime6 { get; set; }

            [UnifiedOption("Allowed Drive Times Set B - Start Time 3", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOnTime7 { get; set; }

            [UnifiedOption("Allowed Drive Times Set B - Start Time 4", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOnTime8 { get; set; }

            /// <summary>
            /// End times use the same numbering as start times. restrictedOffTime1 to 4 end Set A
            /// slots 1 to 4, and restrictedOffTime5 to 8 end Set B slots 1 to 4.
            /// </summary>
            [UnifiedOption("Allowed Drive Times Set A - End Time 1", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOffTime1 { get; set; }

            [UnifiedOption("Allowed Drive Times Set A - End Time 2", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOffTime2 { get; set; }

            [UnifiedOption("Allowed Drive Times Set A - End Time 3", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOffTime3 { get; set; }

            [UnifiedOption("Allowed Drive Times Set A - End Time 4", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOffTime4 { get; set; }

            [UnifiedOption("Allowed Drive Times Set B - End Time 1", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOffTime5 { get; set; }

            [UnifiedOption("Allowed Drive Times Set B - End Time 2", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOffTime6 { get; set; }

            [UnifiedOption("Allowed Drive Times Set B - End Time 3", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOffTime7 { get; set; }

            /// <summary>
            /// This is Set B end 4, the partner of restrictedOnTime8.
            /// </summary>
            [UnifiedOption("Allowed Drive Times Set B - End Time 4", typeof(TimeSpan), DbStorageUnitType.DateTime1900Rule, 1)]
            public DateTime250 restrictedOffTime8 { get; set; }

            /// <summary>
            /// Day flags are bytes although the attribute declares bool. Here the suffix numbers
            /// the set, 1 for Set A and 2 for Set B, not the slot as in restrictedOnTime.
            /// </summary>
            [UnifiedOption("Allowed Drive Times Set A - Sunday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysSun1 { get; set; }

            [UnifiedOption("Allowed Drive Times Set A - Monday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysMon1 { get; set; }

            [UnifiedOption("Allowed Drive Times Set A - Tuesday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysTue1 { get; set; }

            [UnifiedOption("Allowed Drive Times Set A - Wednesday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysWed1 { get; set; }

            [UnifiedOption("Allowed Drive Times Set A - Thursday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysThu1 { get; set; }

            [UnifiedOption("Allowed Drive Times Set A - Friday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysFri1 { get; set; }

            [UnifiedOption("Allowed Drive Times Set A - Saturday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysSat1 { get; set; }

            /// <summary>
            /// Set B's seven day flags end in 2. For example, restrictedDaysMon2 enables Monday for
            /// Set B.
            /// </summary>
            [UnifiedOption("Allowed Drive Times Set B - Sunday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysSun2 { get; set; }

            [UnifiedOption("Allowed Drive Times Set B - Monday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysMon2 { get; set; }

            [UnifiedOption("Allowed Drive Times Set B - Tuesday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysTue2 { get; set; }

            [UnifiedOption("Allowed Drive Times Set B - Wednesday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysWed2 { get; set; }

            [UnifiedOption("Allowed Drive Times Set B - Thursday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysThu2 { get; set; }

            [UnifiedOption("Allowed Drive Times Set B - Friday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysFri2 { get; set; }

            /// <summary>
            /// This is the last day flag, Saturday for Set B.
            /// </summary>
            [UnifiedOption("Allowed Drive Times Set B - Saturday Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public byte restrictedDaysSat2 { get; set; }

            #endregion

            #region Warmup

            // Warm up times
            [UnifiedOption("Warmup 1 Time", typeof(TimeSpan), DbStorageUnitType.Hours, 1)]
            public DateTime250 warmupTime1 { get; set; }

            /// <summary>
            /// Warmup times are measured in Hours, the only Hours unit in this class.
            /// </summary>
            [UnifiedOption("Warmup 2 Time", typeof(TimeSpan), DbStorageUnitType.Hours, 1)]
            public DateTime250 warmupTime2 { get; set; }

            [UnifiedOption("Warmup 3 Time", typeof(TimeSpan), DbStorageUnitType.Hours, 1)]
            public DateTime250 warmupTime3 { get; set; }
            #endregion

            #region Retest Sanction

            // Handset Setup Times
            [UnifiedOption("Tone Period", typeof(TimeSpan), DbStorageUnitType.Seconds, 1)]
            public uint rrtSanctionToneSec { get; set; }

            /// <summary>
            /// The retest sanction times are uint rather than DateTime250, even though the
            /// attribute declares TimeSpan in Seconds. The Sec suffix matches that unit, and uint
            /// allows up to 4294967295.
            /// </summary>
            [UnifiedOption("Retest Sanction Horn Period", typeof(TimeSpan), DbStorageUnitType.Seconds, 1)]
            public uint rrtSanctionHornBlowsSec { get; set; }

            [UnifiedOption("Retest Sanction Violation Period", typeof(TimeSpan), DbStorageUnitType.Seconds, 1)]
            public uint rrtSanctionHornViolationSec { get; set; }

            #endregion
            /// <summary>
            /// These running-retest periods sit outside any region. There are three low/high pairs,
            /// all in Minutes, and nothing here checks that each low is below its high.
            /// </summary>
            [UnifiedOption("First Running Retest Low Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public DateTime250 firstRunningRetestLow { get; set; }

            [UnifiedOption("First Running Retest High Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public DateTime250 firstRunningRetestHigh { get; set; }

            [UnifiedOption("Second Running Retest Low Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public DateTime250 secondRunningRetestLow { get; set; }

            [UnifiedOption("Second Running Retest High Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public DateTime250 secondRunningRetestHigh { get; set; }

            [UnifiedOption("Third Running Retest Low Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public DateTime250 thirdRunningRetestLow { get; set; }

            [UnifiedOption("Third Running Retest High Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public DateTime250 thirdRunningRetestHigh { get; set; }

            #region Hum Detection

            // Hum Settings
            [UnifiedOption("Hum List", typeof(Fc250HumID), DbStorageUnitType.Default, 1)]
            public HumMethod humEnabled { get; set; }
            #endregion

            #region Audio Setting

            // Audio settings
            [UnifiedOption("Speaker Enabled", typeof(int), DbStorageUnitType.Default, 1)]
            public byte audioLevel { get; set; }

            #endregion

            #region Language Setting

            // Language Setting
            [UnifiedOption("Language",typeof(int),DbStorageUnitType.Default, 1)]
            public LanguageSetting languageSelect { get; set; }

            #endregion

            #region Date Format

            // Date Format
            [UnifiedOption("Date Format", typeof(int), DbStorageUnitType.Default, 1)]
            public DateFormat L250_dateFormat { get; set; }

            #endregion

            #region Time Format

            // Time Format
            [UnifiedOption("Time Format",typeof(int),DbStorageUnitType.Default, 1)]
            public TimeFormat L250_timeFormat { get; set; }

            #endregion

            #region Time Zone

            // Time Zone Setting
            [UnifiedOption("Time Zone Base Offset", typeof(int), DbStorageUnitType.Default, -1)]
            public byte timeZone { get; set; }

            #endregion

            #region ClearCamera Handset Option

            /// <summary>
            /// This is the only public option in the class without a UnifiedOption attribute.
            /// </summary>
            public bool clearCameraLog { get; set; }

            #endregion

        }
    }
}
