/*
 * Builds a new HandsetOptions from an existing one by reading each setting off the source and
 * writing it onto the instance being constructed. Most settings are taken over by plain
 * assignment. Date, time and period settings instead go through the DateTime250 constructor that
 * takes the source's value. The constructor reads only the source object's fields and calls no
 * method on the new object, so the assignments do not depend on each other's order. Settings of
 * the same kind are scattered through the sequence rather than kept in one place, so finding every
 * member that belongs to one feature means scanning the whole constructor.
 */
using PlusDeviceHandler;

namespace L250_DLL
{
    public partial class Protocol
    {
        #region ClassSerialize
        /*****************************************************
        * Helper Classes for Serializiation
        *****************************************************/

        public partial class HandsetOptions
        {
            /// <summary>
            /// Builds a member-by-member copy of another handset configuration. Nothing is
            /// validated or clamped on the way, so the copy is exactly as valid as its source. Any
            /// field added to HandsetOptions must also be added here, or copies will silently keep
            /// that field's initializer or default value instead of the source's.
            /// </summary>
            public HandsetOptions(HandsetOptions opt)
            {
                // opt must not be null. A null argument throws NullReferenceException on this
                // first read, before anything is assigned.
                this.preamble = opt.preamble;
                // warnLevel, failLevel and highBacLevel are three independent thresholds. Whatever
                // ordering the source has between them is carried over exactly, and nothing here
                // re-derives one threshold from another.
                this.warnLevel = opt.warnLevel;
                this.failLevel = opt.failLevel;
                // failLevelRrt is a separate field from failLevel and has its own assignment.
                // Changing one in the source does not affect the other in the copy.
                this.failLevelRrt = opt.failLevelRrt;
                this.highBacLevel = opt.highBacLevel;
                // The high BRAC switches are split across highBracEnabled here,
                // highBracLockoutEnabled two lines down and the highBracVtc flags much further on.
                // All of them must be copied for the copy to behave the same way on a high
                // reading.
                this.highBracEnabled = opt.highBracEnabled;
                this.lockoutViolationEnabled = opt.lockoutViolationEnabled;
                this.lockoutAfterRetestEnabled = opt.lockoutAfterRetestEnabled;
                this.highBracLockoutEnabled = opt.highBracLockoutEnabled;
                // countAbortsAsAttempts, countStartAbortAsAttempt and countAbortsTowardNoAttempts
                // are three distinct fields, each with its own assignment further down.
                this.countAbortsAsAttempts = opt.countAbortsAsAttempts;
                // The violation settings come in parallel sets sharing a suffix (Fails, Start,
                // RrtRefused, HighBac and so on): a maxVio limit, a vio...CountToOverall flag, an
                // alertRecorded flag and a gracePeriod period. When a suffix is added or removed,
                // update all four groups here.
                this.maxLockoutHighBacs = opt.maxLockoutHighBacs;
                // These attempt and lockout counters are separate from the maxVio limits that
                // follow. For example, maxLockoutHighBacs and maxVioHighBac are two fields with
                // two assignments.
                this.maxAborts = opt.maxAborts;
                this.maxStartupAttempts = opt.maxStartupAttempts;
                this.maxRetestAttempts = opt.maxRetestAttempts;
                this.maxLockouts = opt.maxLockouts;
                // maxTimedFails and maxTimedHighBracFails sit apart from their companions
                // timedFailsMin, timedHighBracFailsMin, timedFailStartupOnly and
                // timedHighBracFailStartupOnly, which are assigned much later.
                this.maxTimedFails = opt.maxTimedFails;
                this.maxTimedHighBracFails = opt.maxTimedHighBracFails;
                // maxVio has no suffix, so it has no CountToOverall partner. Its alert flag and
                // grace period are spelled alertRecordedViolation and gracePeriodViolation. Search
                // for the word Violation, not Vio, to find them.
                this.maxVio = opt.maxVio;
                // From maxVioFails down to maxVioRandomTestRefused there are 21 suffixes in this
                // run. ConsecutiveFails and WarnRetest use the same pattern but are assigned far
                // below, not in this block.
                this.maxVioFails = opt.maxVioFails;
                // The 2ndAttempts suffix is spelled differently across its group:
                // vio2ndAttemptsCountToOverall, but alertRecordedViolation2ndAttempts and
                // gracePeriodViolation2ndAttempts. A plain search for the suffix misses two of the
                // four members.
                this.maxVio2ndAttempts = opt.maxVio2ndAttempts;
                this.maxVioStart = opt.maxVioStart;
                this.maxVioStartRefused = opt.maxVioStartRefused;
                this.maxVioStartFailed = opt.maxVioStartFailed;
                this.maxVioRunningRetest = opt.maxVioRunningRetest;
                this.maxVioRrtRefused = opt.maxVioRrtRefused;
                this.maxVioRrtFailed = opt.maxVioRrtFailed;
                // maxVioRrtEngineOff is only the limit. The rrtEngineOffViolation,
                // rrtEngineOffHornOff and runningRetestEngineOffGrace settings are separate fields
                // assigned later.
                this.maxVioRrtEngineOff = opt.maxVioRrtEngineOff;
                this.maxVioHighBac = opt.maxVioHighBac;
                this.maxVioLockout = opt.maxVioLockout;
                this.maxVioHandsetDisconnect = opt.maxVioHandsetDisconnect;
                this.maxVioRelayDisconnect = opt.maxVioRelayDisconnect;
                // maxVioCameraDisconnect is a violation count limit. maxCameraDisconnectTime,
                // copied further down, is a different field that sets a time rather than a count.
                this.maxVioCameraDisconnect = opt.maxVioCameraDisconnect;
                this.maxVioArrivalTest = opt.maxVioArrivalTest;
                this.maxVioTimedFail = opt.maxVioTimedFail;
                this.maxVioTimedHighBracFail = opt.maxVioTimedHighBracFail;
                this.maxVioProgramTestFailed = opt.maxVioProgramTestFailed;
                this.maxVioProgramTestRefused = opt.maxVioProgramTestRefused;
                this.maxVioRandomTestFailed = opt.maxVioRandomTestFailed;
                this.maxVioRandomTestRefused = opt.maxVioRandomTestRefused;
                // Each CountToOverall flag pairs with the maxVio limit of the same suffix above.
                // Keep the two lists in step when editing.
                this.vioFailsCountToOverall = opt.vioFailsCountToOverall;
                // This list follows the same suffix order as the maxVio list above. Checking the
                // two side by side is the quickest way to spot a suffix present in one group but
                // not the other.
                this.vio2ndAttemptsCountToOverall = opt.vio2ndAttemptsCountToOverall;
                this.vioStartCountToOverall = opt.vioStartCountToOverall;
                this.vioStartRefusedCountToOverall = opt.vioStartRefusedCountToOverall;
                this.vioStartFailedCountToOverall = opt.vioStartFailedCountToOverall;
                this.vioRunningRetestCountToOverall = opt.vioRunningRetestCountToOverall;
                this.vioRrtRefusedCountToOverall = opt.vioRrtRefusedCountToOverall;
                this.vioRrtFailedCountToOverall = opt.vioRrtFailedCountToOverall;
                this.vioRrtEngineOffCountToOverall = opt.vioRrtEngineOffCountToOverall;
                this.vioHighBacCountToOverall = opt.vioHighBacCountToOverall;
                this.vioLockoutCountToOverall = opt.vioLockoutCountToOverall;
                this.vioHandsetDisconnectCountToOverall = opt.vioHandsetDisconnectCountToOverall;
                this.vioRelayDisconnectCountToOverall = opt.vioRelayDisconnectCountToOverall;
                this.vioCameraDisconnectCountToOverall = opt.vioCameraDisconnectCountToOverall;
                this.vioArrivalTestCountToOverall = opt.vioArrivalTestCountToOverall;
                this.vioTimedFailCountToOverall = opt.vioTimedFailCountToOverall;
                this.vioTimedHighBracFailCountToOverall = opt.vioTimedHighBracFailCountToOverall;
                this.vioTimedHighBracFailCountToOverall = opt.vioTimedHighBracFailCountToOverall;
                this.vioProgramTestFailedCountToOverall = opt.vioProgramTestFailedCountToOverall;
                this.vioProgramTestRefusedCountToOverall = opt.vioProgramTestRefusedCountToOverall;
                this.vioRandomTestFailedCountToOverall = opt.vioRandomTestFailedCountToOverall;
                this.vioRandomTestRefusedCountToOverall = opt.vioRandomTestRefusedCountToOverall;
                // bankedLockoutMask is taken over as a single value, so every bit set in the
                // source is set in the copy.
                this.bankedLockoutMask = opt.bankedLockoutMask;
                // displayStallProtectTime is separate from stallProtectSec and from the
                // stall-protect flags assigned later. Copying one does not set the others.
                this.displayStallProtectTime = opt.displayStallProtectTime;
                this.clearRelayLog = opt.clearRelayLog;
                // The horn pulse flag and its duration are a pair. The duration is copied even
                // when the flag is off in the source, so switching the flag on in the copy reuses
                // the source's duration.
                this.hornPulsOnBracFail = opt.hornPulsOnBracFail;
                this.hornPulsOnBracFailDuration = opt.hornPulsOnBracFailDuration;
                this.retestStopDrivingPrompt = opt.retestStopDrivingPrompt;
                this.waitForLocationSeconds = opt.waitForLocationSeconds;
                this.accelerometerEnabled = opt.accelerometerEnabled;
                this.displayViolationTimer = opt.displayViolationTimer;
                this.overrideActiveAfterLockout = opt.overrideActiveAfterLockout;
                this.startupWaitForPhoto = opt.startupWaitForPhoto;
                this.safeDisconnectMenu = opt.safeDisconnectMenu;
                // The unused fields are copied like the rest, so a copy differs from its source in
                // none of the fields listed here.
                this.unused1 = opt.unused1;
                this.unused2 = opt.unused2;
                this.unused3 = opt.unused3;
                this.unused4 = opt.unused4;
                this.unused5 = opt.unused5;

                // DateTime250 members are passed through new DateTime250(...) rather than
                // assigned. This way the copy and the source never refer to the same DateTime250
                // instance, and changing one object's period or time leaves the other's alone. Any
                // new DateTime250 field needs the same treatment.
                this.gracePeriodFailure = new DateTime250(opt.gracePeriodFailure);
                // gracePeriodServiceDate and periodServiceReminder are different DateTime250
                // fields, both copied. Editing the reminder period on the copy leaves this grace
                // period unchanged.
                this.gracePeriodServiceDate = new DateTime250(opt.gracePeriodServiceDate);
                this.gracePeriodEventLogFull = new DateTime250(opt.gracePeriodEventLogFull);
                // Despite the Setting suffix, these two hold DateTime250 values, since they go
                // through the DateTime250 constructor. restrictedServiceSetting below is the same,
                // so a search by name alone will not find every DateTime250 member.
                this.maxAttemptsResetSetting = new DateTime250(opt.maxAttemptsResetSetting);
                this.highBacLockoutDateSetting = new DateTime250(opt.highBacLockoutDateSetting);
                // The gracePeriod list for violation types starts here with gracePeriodViolation.
                // It then runs through the same suffixes as the maxVio limits. The three grace
                // periods above it belong to no violation type.
                this.gracePeriodViolation = new DateTime250(opt.gracePeriodViolation);
                this.gracePeriodFails = new DateTime250(opt.gracePeriodFails);
                this.gracePeriodViolation2ndAttempts = new DateTime250(opt.gracePeriodViolation2ndAttempts);
                this.gracePeriodStart = new DateTime250(opt.gracePeriodStart);
                this.gracePeriodStartRefused = new DateTime250(opt.gracePeriodStartRefused);
                this.gracePeriodStartFailed = new DateTime250(opt.gracePeriodStartFailed);
                this.gracePeriodRunningRetest = new DateTime250(opt.gracePeriodRunningRetest);
                this.gracePeriodRrtRefused = new DateTime250(opt.gracePeriodRrtRefused);
                this.gracePeriodRrtFailed = new DateTime250(opt.gracePeriodRrtFailed);
                this.gracePeriodRrtEngineOff = new DateTime250(opt.gracePeriodRrtEngineOff);
                this.gracePeriodHighBac = new DateTime250(opt.gracePeriodHighBac);
                this.gracePeriodLockout = new DateTime250(opt.gracePeriodLockout);
                this.gracePeriodHandsetDisconnect = new DateTime250(opt.gracePeriodHandsetDisconnect);
                this.gracePeriodRelayDisconnect = new DateTime250(opt.gracePeriodRelayDisconnect);
                this.gracePeriodCameraDisconnect = new DateTime250(opt.gracePeriodCameraDisconnect);
                this.gracePeriodArrivalTest = new DateTime250(opt.gracePeriodArrivalTest);
                this.gracePeriodTimedFail = new DateTime250(opt.gracePeriodTimedFail);
                this.gracePeriodTimedHighBracFail = new DateTime250(opt.gracePeriodTimedHighBracFail);
                this.gracePeriodTimedHighBracFail = new DateTime250(opt.gracePeriodTimedHighBracFail);
                this.gracePeriodProgramTestFailed = new DateTime250(opt.gracePeriodProgramTestFailed);
                this.gracePeriodProgramTestRefused = new DateTime250(opt.gracePeriodProgramTestRefused);
                this.gracePeriodRandomTestFailed = new DateTime250(opt.gracePeriodRandomTestFailed);
                this.gracePeriodRandomTestRefused = new DateTime250(opt.gracePeriodRandomTestRefused);
                // The four lockout periods are copied independently. Nothing here checks their
                // order or that they differ.
                this.periodLockout1 = new DateTime250(opt.periodLockout1);
                this.periodLockout2 = new DateTime250(opt.periodLockout2);
                this.periodLockout3 = new DateTime250(opt.periodLockout3);
                this.periodLockout4 = new DateTime250(opt.periodLockout4);
                this.periodServiceReminder = new DateTime250(opt.periodServiceReminder);
                // immobilizationEnabled is copied by assignment, while immobilizationEndTime on
                // the next line is a DateTime250. The copy therefore keeps both the switch and the
                // end time of the source.
                this.immobilizationEnabled = opt.immobilizationEnabled;
                this.immobilizationEndTime = new DateTime250(opt.immobilizationEndTime);
                this.restrictedServiceSetting = new DateTime250(opt.restrictedServiceSetting);
                // restrictedEnabled is the switch. restrictedServiceSetting above, the on/off
                // times and the weekday flags below all carry over whether or not it is set.
                this.restrictedEnabled = opt.restrictedEnabled;
                // There are eight restricted-driving on times and eight off times, matched by
                // numeric suffix. Adding a window means adding both an on and an off entry.
                this.restrictedOnTime1 = new DateTime250(opt.restrictedOnTime1);
                this.restrictedOnTime2 = new DateTime250(opt.restrictedOnTime2);
                this.restrictedOnTime3 = new DateTime250(opt.restrictedOnTime3);
                this.restrictedOnTime4 = new DateTime250(opt.restrictedOnTime4);
                this.restrictedOnTime5 = new DateTime250(opt.restrictedOnTime5);
                this.restrictedOnTime6 = new DateTime250(opt.restrictedOnTime6);
                this.restrictedOnTime7 = new DateTime250(opt.restrictedOnTime7);
                this.restrictedOnTime8 = new DateTime250(opt.restrictedOnTime8);
                this.restrictedOffTime1 = new DateTime250(opt.restrictedOffTime1);
                this.restrictedOffTime2 = new DateTime250(opt.restrictedOffTime2);
                this.restrictedOffTime3 = new DateTime250(opt.restrictedOffTime3);
                this.restrictedOffTime4 = new DateTime250(opt.restrictedOffTime4);
                this.restrictedOffTime5 = new DateTime250(opt.restrictedOffTime5);
                this.restrictedOffTime6 = new DateTime250(opt.restrictedOffTime6);
                this.restrictedOffTime7 = new DateTime250(opt.restrictedOffTime7);
                this.restrictedOffTime8 = new DateTime250(opt.restrictedOffTime8);
                // Two sets of weekday flags, Sun to Sat, each marked by a suffix of 1 or 2. All
                // fourteen must be copied for a copy to keep the same restricted days.
                this.restrictedDaysSun1 = opt.restrictedDaysSun1;
                this.restrictedDaysMon1 = opt.restrictedDaysMon1;
                this.restrictedDaysTue1 = opt.restrictedDaysTue1;
                this.restrictedDaysWed1 = opt.restrictedDaysWed1;
                this.restrictedDaysThu1 = opt.restrictedDaysThu1;
                this.restrictedDaysFri1 = opt.restrictedDaysFri1;
                this.restrictedDaysSat1 = opt.restrictedDaysSat1;
                this.restrictedDaysSun2 = opt.restrictedDaysSun2;
                this.restrictedDaysMon2 = opt.restrictedDaysMon2;
                this.restrictedDaysTue2 = opt.restrictedDaysTue2;
                this.restrictedDaysWed2 = opt.restrictedDaysWed2;
                this.restrictedDaysThu2 = opt.restrictedDaysThu2;
                this.restrictedDaysFri2 = opt.restrictedDaysFri2;
                this.restrictedDaysSat2 = opt.restrictedDaysSat2;
                // Three warmup times are copied as DateTime250 values. Unlike the restricted
                // windows, they have no on/off partners.
                this.warmupTime1 = new DateTime250(opt.warmupTime1);
                this.warmupTime2 = new DateTime250(opt.warmupTime2);
                this.warmupTime3 = new DateTime250(opt.warmupTime3);

                // Running retest sanction timings come as tone, horn blows and horn violation
                // seconds. The start sanction timings further down have the same three parts,
                // while the arrival sanction timings have only tone and horn violation.
                this.rrtSanctionToneSec = opt.rrtSanctionToneSec;
                this.rrtSanctionHornBlowsSec = opt.rrtSanctionHornBlowsSec;
                this.rrtSanctionHornViolationSec = opt.rrtSanctionHornViolationSec;
                // The running retest schedule is held as low/high pairs for the first, second and
                // third retest. The copy keeps each pair as given, with no check that low is below
                // high.
                this.firstRunningRetestLow = new DateTime250(opt.firstRunningRetestLow);
                this.firstRunningRetestHigh = new DateTime250(opt.firstRunningRetestHigh);
                this.secondRunningRetestLow = new DateTime250(opt.secondRunningRetestLow);
                this.secondRunningRetestHigh = new DateTime250(opt.secondRunningRetestHigh);
                this.thirdRunningRetestLow = new DateTime250(opt.thirdRunningRetestLow);
                this.thirdRunningRetestHigh = new DateTime250(opt.thirdRunningRetestHigh);
                // humEnabled is copied by assignment next to the audio and language settings. Any
                // hum mode detail beyond this field is not part of the sequence.
                this.humEnabled = opt.humEnabled;
                this.audioLevel = opt.audioLevel;
                // languageSelect and the two L250 format fields are copied as stored values. No
                // mapping or conversion takes place here.
                this.languageSelect = opt.languageSelect;
                this.L250_dateFormat = opt.L250_dateFormat;
                this.L250_timeFormat = opt.L250_timeFormat;
                // timeZone and timeZoneMinutes are both copied as stored. Nothing here checks that
                // the two agree, so a mismatch in the source carries into the copy.
                this.timeZone = opt.timeZone;
                // Both clear-log flags carry over: clearCameraLog here and clearRelayLog further
                // up. A copy made from a source with either flag set keeps that flag set.
                this.clearCameraLog = opt.clearCameraLog;
                this.postTestPhoto = opt.postTestPhoto;
                this.recallToneRetest = opt.recallToneRetest;
                // runningRetestEnabled, repeatedRetest and the low/high retest schedule are
                // separate members. Turning retests on in a copy reuses whatever schedule the
                // source held.
                this.runningRetestEnabled = opt.runningRetestEnabled;
                this.hornEnabled = opt.hornEnabled;
                this.enableBreathTempAbort = opt.enableBreathTempAbort;
                this.bracFailEngineOffHornOff = opt.bracFailEngineOffHornOff;
                this.rrtImmobilizeWarning = opt.rrtImmobilizeWarning;
                this.repeatedRetest = opt.repeatedRetest;
                // dstEnabled is only the switch. The DST boundary dates are copied much later,
                // next to timeZoneMinutes.
                this.dstEnabled = opt.dstEnabled;
                this.canOperateWithoutRelay = opt.canOperateWithoutRelay;
                this.highCellTempAbort = opt.highCellTempAbort;
                this.logBreathTempData = opt.logBreathTempData;
                this.fcBreathSignatureAbortEnable = opt.fcBreathSignatureAbortEnable;
                this.humOverrideBreathSignatureAbort = opt.humOverrideBreathSignatureAbort;
                this.oneValidBreathSignatureAcceptsSample = opt.oneValidBreathSignatureAcceptsSample;
                this.bracFailHornEnable = opt.bracFailHornEnable;
                this.rrtEngineOffViolation = opt.rrtEngineOffViolation;
                this.targetDetectEnabled = opt.targetDetectEnabled;
                this.targetTrackEnabled = opt.targetTrackEnabled;
                // The three BRAC display flags and bracDisplayType are four separate assignments.
                // All four must match for a copy to show readings the same way.
                this.dispPassBrac = opt.dispPassBrac;
                this.dispWarnBrac = opt.dispWarnBrac;
                this.dispFailBrac = opt.dispFailBrac;
                this.bracDisplayType = opt.bracDisplayType;
                // The start and retest switches and wait times appear here. Their attempt limits
                // are assigned further down as maxVtcStartupAttempts and maxVtcRetestAttempts. The
                // arrival counterparts come later still, next to the arrival sanction timings.
                this.vtcStartEnable = opt.vtcStartEnable;
                this.vtcRetestEnable = opt.vtcRetestEnable;
                this.vtcStartWaitTime = opt.vtcStartWaitTime;
                this.vtcRetestWaitTime = opt.vtcRetestWaitTime;
                // Names ending in Sec or Min are copied as raw numbers with no unit conversion.
                // For example, a source blowWaitSec of 30 gives a copy blowWaitSec of 30.
                this.mabtWaitAbortsTimeSec = opt.mabtWaitAbortsTimeSec;
                this.blowWaitSec = opt.blowWaitSec;
                this.startupWaitSec = opt.startupWaitSec;
                this.stallProtectSec = opt.stallProtectSec;
                this.startSanctionToneSec = opt.startSanctionToneSec;
                this.startSanctionHornBlowsSec = opt.startSanctionHornBlowsSec;
                this.startSanctionHornViolationSec = opt.startSanctionHornViolationSec;
                this.timedFailsMin = opt.timedFailsMin;
                this.timedHighBracFailsMin = opt.timedHighBracFailsMin;
                this.initialFailWaitSec = opt.initialFailWaitSec;
                this.retestFailWaitSec = opt.retestFailWaitSec;
                this.abortIntervalSec = opt.abortIntervalSec;
                this.abortIntervalRunningSec = opt.abortIntervalRunningSec;
                this.minBreathSampleVolume = opt.minBreathSampleVolume;
                // Settings for detecting a running engine are split up: run12VoltAltLevel,
                // minTachFreq and L250_runMethod here, then engineRunRiseVolt and engineRunMaxVolt
                // further down. Changing how the run is detected on a copy may mean editing
                // several of them.
                this.run12VoltAltLevel = opt.run12VoltAltLevel;
                this.minTachFreq = opt.minTachFreq;
                this.L250_runMethod = opt.L250_runMethod;
                // There are disconnect time limits for the handset and the camera. No relay
                // counterpart is assigned anywhere in this constructor.
                this.maxHandsetDisconnectTime = opt.maxHandsetDisconnectTime;
                this.maxCameraDisconnectTime = opt.maxCameraDisconnectTime;
                // Pairing serial numbers are copied unchanged. A copy used as a starting point for
                // a different unit still names the source's paired relay, camera and RTU until
                // they are overwritten.
                this.relaySerialNumberMate = opt.relaySerialNumberMate;
                // cameraSerialNumberMate is paired with relaySerialNumberMate above and
                // rtuSerialNumberMate at the very end of the constructor.
                this.cameraSerialNumberMate = opt.cameraSerialNumberMate;
                // Power settings are spread out: these three, then powerDisconnectMinutes and
                // powerDisconnectedVioTimeMinutes later. Each is copied independently.
                this.lowPowerIdleMinutes = opt.lowPowerIdleMinutes;
                this.powerManagementEnabled = opt.powerManagementEnabled;
                this.minMaintainVolt = opt.minMaintainVolt;
                // The event clear start and end are copied as a pair. No check is made that start
                // precedes end.
                this.eventClearStart = new DateTime250(opt.eventClearStart);
                this.eventClearEnd = new DateTime250(opt.eventClearEnd);
                // overrideBypassSetting and L250_systemType are both copied by assignment. Their
                // meanings and allowed values are not checked here.
                this.overrideBypassSetting = opt.overrideBypassSetting;
                this.L250_systemType = opt.L250_systemType;
                // The handset disconnect horn time and its enable flag are a pair. Like the other
                // horn pairs, the time carries over even when the flag is off.
                this.handsetDisconnectViolationHornTime = opt.handsetDisconnectViolationHornTime;
                this.handsetDisconnectHornEnable = opt.handsetDisconnectHornEnable;
                this.rrtEngineOffHornOff = opt.rrtEngineOffHornOff;
                this.timedFailStartupOnly = opt.timedFailStartupOnly;
                this.timedHighBracFailStartupOnly = opt.timedHighBracFailStartupOnly;
                this.testRefusedEngineOffHornOff = opt.testRefusedEngineOffHornOff;
                this.engineRunRiseVolt = opt.engineRunRiseVolt;
                this.engineRunMaxVolt = opt.engineRunMaxVolt;
                // runningRetestEngineOffGrace is assigned directly rather than through the
                // DateTime250 constructor, unlike the gracePeriod members. Despite its name, it is
                // not one of the DateTime250 fields.
                this.runningRetestEngineOffGrace = opt.runningRetestEngineOffGrace;
                this.noReattemptsUntilRetest = opt.noReattemptsUntilRetest;
                // The VTC attempt limits and the display flag carry over together. The arrival
                // limit, maxVtcArrivalAttempts, is copied separately with the other arrival
                // settings.
                this.maxVtcStartupAttempts = opt.maxVtcStartupAttempts;
                this.maxVtcRetestAttempts = opt.maxVtcRetestAttempts;
                this.displayVtcAttemptsRemaining = opt.displayVtcAttemptsRemaining;
                // vehicleId and jurisdictionId carry over as well. Change them on the copy if it
                // is meant for another vehicle or jurisdiction.
                this.vehicleId = opt.vehicleId;
                this.jurisdictionId = opt.jurisdictionId;
                // alertRecordedViolation is the alert flag for the suffixless maxVio limit. The
                // entries after it follow the same suffix order as the maxVio and CountToOverall
                // lists.
                this.alertRecordedViolation = opt.alertRecordedViolation;
                this.alertRecordedFails = opt.alertRecordedFails;
                this.alertRecordedViolation2ndAttempts = opt.alertRecordedViolation2ndAttempts;
                this.alertRecordedStart = opt.alertRecordedStart;
                this.alertRecordedStartRefused = opt.alertRecordedStartRefused;
                this.alertRecordedStartFailed = opt.alertRecordedStartFailed;
                this.alertRecordedRunningRetest = opt.alertRecordedRunningRetest;
                this.alertRecordedRrtRefused = opt.alertRecordedRrtRefused;
                this.alertRecordedRrtFailed = opt.alertRecordedRrtFailed;
                this.alertRecordedRrtEngineOff = opt.alertRecordedRrtEngineOff;
                this.alertRecordedHighBac = opt.alertRecordedHighBac;
                this.alertRecordedLockout = opt.alertRecordedLockout;
                this.alertRecordedHandsetDisconnect = opt.alertRecordedHandsetDisconnect;
                this.alertRecordedRelayDisconnect = opt.alertRecordedRelayDisconnect;
                this.alertRecordedCameraDisconnect = opt.alertRecordedCameraDisconnect;
                this.alertRecordedArrivalTest = opt.alertRecordedArrivalTest;
                this.alertRecordedTimedFail = opt.alertRecordedTimedFail;
                this.alertRecordedTimedHighBracFail = opt.alertRecordedTimedHighBracFail;
                this.alertRecordedProgramTestFailed = opt.alertRecordedProgramTestFailed;
                this.alertRecordedProgramTestRefused = opt.alertRecordedProgramTestRefused;
                this.alertRecordedRandomTestFailed = opt.alertRecordedRandomTestFailed;
                this.alertRecordedRandomTestRefused = opt.alertRecordedRandomTestRefused;
                // The noAttempts group is copied one field at a time. It covers the switch, timer,
                // horn-and-light flag and two counters, plus noAttemptsForStartup and
                // stallProtectEnabledWithNoAttempts further down.
                this.countStartAbortAsAttempt = opt.countStartAbortAsAttempt;
                this.noAttempts = opt.noAttempts;
                this.noAttemptsTimer = opt.noAttemptsTimer;
                this.noAttemptsHornandLightActive = opt.noAttemptsHornandLightActive;
                this.noAttemptsCounter = opt.noAttemptsCounter;
                this.noAttemptsRefusalCounter = opt.noAttemptsRefusalCounter;
                // These two high BRAC VTC flags are separate from vtcStartEnable and
                // vtcRetestEnable. Enabling one pair on a copy does not change the other.
                this.highBracVtcStartEnabled = opt.highBracVtcStartEnabled;
                this.highBracVtcRetestEnabled = opt.highBracVtcRetestEnabled;
                this.quickTestEnabled = opt.quickTestEnabled;
                this.bracCompensationEnabled = opt.bracCompensationEnabled;
                this.adjustInternalCalOnStability = opt.adjustInternalCalOnStability;
                this.countAbortsTowardNoAttempts = opt.countAbortsTowardNoAttempts;
                this.retestForEngineOnStallProtect = opt.retestForEngineOnStallProtect;
                this.noAttemptsForStartup = opt.noAttemptsForStartup;
                this.stallProtectEnabledWithNoAttempts = opt.stallProtectEnabledWithNoAttempts;
                this.powerDisconnectMinutes = opt.powerDisconnectMinutes;
                this.lockoutAfterRetestRefused = opt.lockoutAfterRetestRefused;
                // temporaryLockoutRetestMinutes is copied as a raw number, next to the
                // lockout-after-refusal flag it sits beside.
                this.temporaryLockoutRetestMinutes = opt.temporaryLockoutRetestMinutes;
                this.abortIfSuckAfterTest = opt.abortIfSuckAfterTest;
                this.alwaysPlayVioAlert = opt.alwaysPlayVioAlert;
                this.endStallProtectOnHandsetDisconnect = opt.endStallProtectOnHandsetDisconnect;
                this.playNyAlertOnRetestFail = opt.playNyAlertOnRetestFail;
                this.emiCorrectionAbortEnabled = opt.emiCorrectionAbortEnabled;
                // vtcHornDelay and vtcHoldoffSec are two separate timing fields. They are not
                // derived from each other or from the VTC wait times.
                this.vtcHornDelay = opt.vtcHornDelay;
                this.vtcHoldoffSec = opt.vtcHoldoffSec;
                this.noBlowWaitRefresh = opt.noBlowWaitRefresh;
                this.logStallProtectDisallowed = opt.logStallProtectDisallowed;
                // maxVioConsecutiveFails is the violation limit, while maxConsecutiveFails a few
                // lines down is a different field. The same split exists between maxVioTimedFail
                // and maxTimedFails.
                this.maxVioConsecutiveFails = opt.maxVioConsecutiveFails;
                this.vioConsecutiveFailsCountToOverall = opt.vioConsecutiveFailsCountToOverall;
                this.alertRecordedConsecutiveFails = opt.alertRecordedConsecutiveFails;
                // The consecutive-fails settings follow the same four-part pattern as the other
                // violation types. This grace period is built the same way as the other
                // DateTime250 members.
                this.gracePeriodConsecutiveFails = new DateTime250(opt.gracePeriodConsecutiveFails);
                this.maxConsecutiveFails = opt.maxConsecutiveFails;
                // recallAfterBypass is copied by assignment, and its grace period on the next line
                // goes through the DateTime250 constructor like the other grace periods.
                this.recallAfterBypass = opt.recallAfterBypass;
                // Built like the other DateTime250 members, so the copy holds its own instance.
                this.gracePeriodAfterBypass = new DateTime250(opt.gracePeriodAfterBypass);
                // overrideStartsHoursLimit is a plain assigned value. It does not depend on the
                // override or bypass setting copied earlier.
                this.overrideStartsHoursLimit = opt.overrideStartsHoursLimit;
                // DST boundaries for the current and next period are copied as stored values, not
                // recalculated. A copy therefore carries the source's dates even if they no longer
                // apply.
                this.dstStartCurrent = new DateTime250(opt.dstStartCurrent);
                this.dstEndCurrent = new DateTime250(opt.dstEndCurrent);
                this.dstStartNext = new DateTime250(opt.dstStartNext);
                this.dstEndNext = new DateTime250(opt.dstEndNext);
                this.timeZoneMinutes = opt.timeZoneMinutes;
                // The ten repeated-event recall slots each pair an event with a per-minute count
                // under the same index. Copy both members of a slot together.
                this.repeatedEventRecallEvent1 = opt.repeatedEventRecallEvent1;
                this.repeatedEventRecallNumPerMin1 = opt.repeatedEventRecallNumPerMin1;
                this.repeatedEventRecallEvent2 = opt.repeatedEventRecallEvent2;
                this.repeatedEventRecallNumPerMin2 = opt.repeatedEventRecallNumPerMin2;
                this.repeatedEventRecallEvent3 = opt.repeatedEventRecallEvent3;
                this.repeatedEventRecallNumPerMin3 = opt.repeatedEventRecallNumPerMin3;
                this.repeatedEventRecallEvent4 = opt.repeatedEventRecallEvent4;
                this.repeatedEventRecallNumPerMin4 = opt.repeatedEventRecallNumPerMin4;
                this.repeatedEventRecallEvent5 = opt.repeatedEventRecallEvent5;
                this.repeatedEventRecallNumPerMin5 = opt.repeatedEventRecallNumPerMin5;
                this.repeatedEventRecallEvent6 = opt.repeatedEventRecallEvent6;
                this.repeatedEventRecallNumPerMin6 = opt.repeatedEventRecallNumPerMin6;
                this.repeatedEventRecallEvent7 = opt.repeatedEventRecallEvent7;
                this.repeatedEventRecallNumPerMin7 = opt.repeatedEventRecallNumPerMin7;
                this.repeatedEventRecallEvent8 = opt.repeatedEventRecallEvent8;
                this.repeatedEventRecallNumPerMin8 = opt.repeatedEventRecallNumPerMin8;
                this.repeatedEventRecallEvent9 = opt.repeatedEventRecallEvent9;
                this.repeatedEventRecallNumPerMin9 = opt.repeatedEventRecallNumPerMin9;
                this.repeatedEventRecallEvent10 = opt.repeatedEventRecallEvent10;
                this.repeatedEventRecallNumPerMin10 = opt.repeatedEventRecallNumPerMin10;
                // These logging flags switch individual log entries and are copied by assignment.
                // They are unrelated to the clear-log flags above.
                this.logIgnitionSwitchChange = opt.logIgnitionSwitchChange;
                this.logAlertStateRetest = opt.logAlertStateRetest;
                this.logVoltageOnEngineStateChange = opt.logVoltageOnEngineStateChange;
                // Arrival VTC settings are the enable flag, two sanction timings, the wait time
                // and the attempt limit. Unlike start and retest, no horn blows timing is copied
                // for arrival.
                this.vtcArrivalEnabled = opt.vtcArrivalEnabled;
                this.arrivalSanctionToneSec = opt.arrivalSanctionToneSec;
                this.arrivalSanctionHornViolationSec = opt.arrivalSanctionHornViolationSec;
                this.arrivalVtcWaitTime = opt.arrivalVtcWaitTime;
                this.maxVtcArrivalAttempts = opt.maxVtcArrivalAttempts;
                // noLockoutForVtcRefusal and logWaitAfterStartArrivalFail are separate flags, each
                // copied by assignment.
                this.noLockoutForVtcRefusal = opt.noLockoutForVtcRefusal;
                this.logWaitAfterStartArrivalFail = opt.logWaitAfterStartArrivalFail;
                // The warn retest settings are the newest violation set. Like the others, a maxVio
                // limit, count flag, alert flag and grace period belong together.
                this.warnRetestRequiresRetest = opt.warnRetestRequiresRetest;
                this.warnStartupRequiresRetest = opt.warnStartupRequiresRetest;
                this.warnAdditionalTestTimerMinutes = opt.warnAdditionalTestTimerMinutes;
                this.maxVioWarnRetest = opt.maxVioWarnRetest;
                this.vioWarnRetestCountToOverall = opt.vioWarnRetestCountToOverall;
                this.alertRecordedWarnRetest = opt.alertRecordedWarnRetest;
                this.gracePeriodWarnRetest = new DateTime250(opt.gracePeriodWarnRetest);
                // powerDisconnectedVioTimeMinutes is distinct from powerDisconnectMinutes above,
                // and both are copied as raw numbers.
                this.powerDisconnectedVioTimeMinutes = opt.powerDisconnectedVioTimeMinutes;
                // soundHornOnOverrideExpire is a plain flag. It is copied independently of the
                // override settings and overrideStartsHoursLimit.
                this.soundHornOnOverrideExpire = opt.soundHornOnOverrideExpire;
                // Last field copied. New settings belong below this line and must also be mirrored
                // wherever HandsetOptions is otherwise filled.
                this.rtuSerialNumberMate = opt.rtuSerialNumberMate;

            }
        }
        #endregion

    }
}
