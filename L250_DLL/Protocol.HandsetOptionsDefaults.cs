/*************
Syvenex protocol unified options mapping Data Layer
 ************/
using System;
using System.Linq;
using PlusDeviceHandler;

namespace L250_DLL
{
    public partial class Protocol
    {
        #region DEVICE OPTIONS DATA STRUCTURE
        //---------------------------------------------------------------------------------
        // E250 OPTIONS
        //---------------------------------------------------------------------------------
        /// <summary>
        /// Handset Options data block
        /// </summary>
        ///
        public partial class HandsetOptions
        {
            #region ENUMERATORS

            #endregion

            /// <summary>
            /// Private value whose fourth field, the hour slot (the 4 am comment on
            /// maxAttemptsResetSetting shows this), holds 99, which no clock hour reaches. The
            /// constructor gives warmupTime1 through warmupTime3 an equal value, so all three
            /// warmup slots start at this marker.
            /// </summary>
            private DateTime250 WARMUP_DISABLED = new DateTime250(0, 0, 0, 99, 0, 0);

            #region CONSTRUCTORS
            /// <summary>
            /// Parameterless constructor that gives every option its out-of-box value, so a new
            /// block is complete before any caller overwrites single fields. DateTime250 arguments
            /// follow the order the existing comments here show: the third field carries days (7
            /// days for the service date) and the fourth carries hours (4 for 4 am). The durations
            /// below are described by those slots. Every value is a plain assignment with no range
            /// check, so nothing here rejects an out-of-range setting.
            /// </summary>
            public HandsetOptions()
            {
                // The header is built first from a fresh BlockPreamble. Its magic number tags the
                // block as handset options, while layout and length are literal constants. The
                // constructor never derives them from the fields it sets afterwards, so adding or
                // removing a field leaves these numbers unchanged.
                preamble = new BlockPreamble();
                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_HANDSET_OPTIONS;
                preamble.layout = 22;
                preamble.length = 823;

                // The default thresholds keep warnLevel (200) below failLevel (250), give the
                // running-retest fail level the same 250 as the startup one, and put highBacLevel
                // (800) above both. Keep that order when editing defaults so a rising value
                // crosses warn before fail.
                warnLevel = 200;
                failLevel = 250;
                failLevelRrt = 250;
                highBacLevel = 800;
                // highBracEnabled and highBracLockoutEnabled are both off, so the high-BrAC
                // counters set below (maxLockoutHighBacs 3, maxTimedHighBracFails 3) start with
                // values but with their switches off. lockoutAfterRetestEnabled is the only
                // lockout switch in this group that starts on.
                highBracEnabled = false;
                lockoutViolationEnabled = false;
                lockoutAfterRetestEnabled = true;
                highBracLockoutEnabled = false;
                countAbortsAsAttempts = false;
                // Startup and retest each allow a single attempt by default, against five aborts,
                // three lockouts and three timed fails. countAbortsAsAttempts is off, so these
                // limits start as separate counts.
                maxLockoutHighBacs = 3;
                maxAborts = 5;
                maxStartupAttempts = 1;
                maxRetestAttempts = 1;
                maxLockouts = 3;
                maxTimedFails = 3;
                maxTimedHighBracFails = 3;
                // In this run only maxVio (5), maxVioStart (1) and maxVioRunningRetest (1) get
                // small limits. Every other per-type limit is 255, the same value given to
                // maxVioWarnRetest and maxVioConsecutiveFails, which are declared as byte and so
                // can hold nothing higher.
                maxVio = 5;
                maxVioFails = 255;
                maxVio2ndAttempts = 255;
                maxVioStart = 1;
                maxVioStartRefused = 255;
                maxVioStartFailed = 255;
                maxVioRunningRetest = 1;
                maxVioRrtRefused = 255;
                maxVioRrtFailed = 255;
                maxVioRrtEngineOff = 255;
                maxVioHighBac = 255;
                maxVioLockout = 255;
                maxVioHandsetDisconnect = 255;
                maxVioRelayDisconnect = 255;
                maxVioCameraDisconnect = 255;
                maxVioArrivalTest = 255;
                maxVioTimedFail = 255;
                maxVioTimedHighBracFail = 255;
                maxVioProgramTestFailed = 255;
                maxVioProgramTestRefused = 255;
                maxVioRandomTestFailed = 255;
                maxVioRandomTestRefused = 255;
                // Of the per-type count-to-overall flags in this run, only fails, second attempts
                // and camera disconnect start false, and every other type starts true. The two
                // types added later, consecutive fails and warn retest, also start true.
                vioFailsCountToOverall = false;
                vio2ndAttemptsCountToOverall = false;
                vioStartCountToOverall = true;
                vioStartRefusedCountToOverall = true;
                vioStartFailedCountToOverall = true;
                vioRunningRetestCountToOverall = true;
                vioRrtRefusedCountToOverall = true;
                vioRrtFailedCountToOverall = true;
                vioRrtEngineOffCountToOverall = true;
                vioHighBacCountToOverall = true;
                vioLockoutCountToOverall = true;
                vioHandsetDisconnectCountToOverall = true;
                vioRelayDisconnectCountToOverall = true;
                vioCameraDisconnectCountToOverall = false;
                vioArrivalTestCountToOverall = true;
                vioTimedFailCountToOverall = true;
                vioTimedHighBracFailCountToOverall = true;
                vioProgramTestFailedCountToOverall = true;
                vioProgramTestRefusedCountToOverall = true;
                vioRandomTestFailedCountToOverall = true;
                vioRandomTestRefusedCountToOverall = true;
                // 17 is binary 10001, so bits 0 and 4 of the mask are set and every other bit
                // starts clear.
                bankedLockoutMask = 17;			// Bank fail and abort out-of-box.
                displayStallProtectTime = false;
                clearRelayLog = false;
                hornPulsOnBracFail = false;
                // The horn pulse duration is preset to 30 even though hornPulsOnBracFail is off,
                // so turning the flag on alone already has a duration to use.
                hornPulsOnBracFailDuration = 30;
                retestStopDrivingPrompt = false;
                waitForLocationSeconds = 0;
                accelerometerEnabled = false;
                displayViolationTimer = false;
                overrideActiveAfterLockout = false;
                startupWaitForPhoto = false;
                safeDisconnectMenu = false;
                unused1 = 0;	/* Unused bit */
                unused2 = 0;	/* Unused bit */
                unused3 = 0;	/* Unused bit */
                unused4 = 0;	/* Unused bit */
                unused5 = 0;	/* Unused bit */
                // The failure grace is 3 days, the same as the full-event-log grace set below,
                // while the service-date grace is 7 days.
                gracePeriodFailure = new DateTime250(0, 0, 3, 0, 0, 0);
                // Default grace period 7 days instead of 30 days for service due date and unit serivce because
                // our media storage usage can add up fast.
                gracePeriodServiceDate = new DateTime250(0, 0, 7, 0, 0, 0);
                // Change from 30 to 3 days for grace period before notification of full log because
                // our media storage usage can add up fast.
                gracePeriodEventLogFull = new DateTime250(0, 0, 3, 0, 0, 0);
                maxAttemptsResetSetting = new DateTime250(0, 0, 0, 4, 0, 0); // 4 am default setting.
                // Like maxAttemptsResetSetting above, this setting uses only the hour slot, here
                // 8, and leaves the day slot at 0.
                highBacLockoutDateSetting = new DateTime250(0, 0, 0, 8, 0, 0);
                // Every per-type violation grace period from here through
                // gracePeriodRandomTestRefused is 5 days in the day slot.
                // gracePeriodConsecutiveFails and gracePeriodWarnRetest, set later, use the same 5
                // days, so a change meant for all types must touch each of these lines.
                gracePeriodViolation = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodFails = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodViolation2ndAttempts = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodStart = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodStartRefused = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodStartFailed = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodRunningRetest = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodRrtRefused = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodRrtFailed = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodRrtEngineOff = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodHighBac = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodLockout = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodHandsetDisconnect = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodRelayDisconnect = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodCameraDisconnect = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodArrivalTest = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodTimedFail = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodTimedHighBracFail = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodProgramTestFailed = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodProgramTestRefused = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodRandomTestFailed = new DateTime250(0, 0, 5, 0, 0, 0);
                gracePeriodRandomTestRefused = new DateTime250(0, 0, 5, 0, 0, 0);
                // The four lockout periods use the fifth field, the slot after the hour, with
                // values 5, 15, 5 and 5. Only the second period differs from the others.
                periodLockout1 = new DateTime250(0, 0, 0, 0, 5, 0);
                periodLockout2 = new DateTime250(0, 0, 0, 0, 15, 0);
                periodLockout3 = new DateTime250(0, 0, 0, 0, 5, 0);
                periodLockout4 = new DateTime250(0, 0, 0, 0, 5, 0);
                // The service reminder period of 7 days equals gracePeriodServiceDate set above.
                periodServiceReminder = new DateTime250(0, 0, 7, 0, 0, 0);
                immobilizationEnabled = false;
                // Immobilization starts off, and its end time is only default-constructed, so no
                // end moment is set here.
                immobilizationEndTime = new DateTime250();
                // 0x01 is 1 written in hex, placed in the hour slot, with the day slot left at 0.
                restrictedServiceSetting = new DateTime250(0, 0, 0, 0x01, 0, 0);
                // Restricted driving starts off. All eight on/off time pairs below are
                // default-constructed, and every weekday flag in both day sets is 0, so no
                // restriction window is defined by default.
                restrictedEnabled = false;
                restrictedOnTime1 = new DateTime250();
                restrictedOnTime2 = new DateTime250();
                restrictedOnTime3 = new DateTime250();
                restrictedOnTime4 = new DateTime250();
                restrictedOnTime5 = new DateTime250();
                restrictedOnTime6 = new DateTime250();
                restrictedOnTime7 = new DateTime250();
                restrictedOnTime8 = new DateTime250();
                restrictedOffTime1 = new DateTime250();
                restrictedOffTime2 = new DateTime250();
                restrictedOffTime3 = new DateTime250();
                restrictedOffTime4 = new DateTime250();
                restrictedOffTime5 = new DateTime250();
                restrictedOffTime6 = new DateTime250();
                restrictedOffTime7 = new DateTime250();
                restrictedOffTime8 = new DateTime250();
                // Two sets of seven weekday flags, Sunday through Saturday, with suffixes 1 and 2;
                // all fourteen start at 0.
                restrictedDaysSun1 = 0;
                restrictedDaysMon1 = 0;
                restrictedDaysTue1 = 0;
                restrictedDaysWed1 = 0;
                restrictedDaysThu1 = 0;
                restrictedDaysFri1 = 0;
                restrictedDaysSat1 = 0;
                restrictedDaysSun2 = 0;
                restrictedDaysMon2 = 0;
                restrictedDaysTue2 = 0;
                restrictedDaysWed2 = 0;
                restrictedDaysThu2 = 0;
                restrictedDaysFri2 = 0;
                restrictedDaysSat2 = 0;

                // Each warmup slot gets its own new instance carrying the same 99-hour value as
                // WARMUP_DISABLED, not a shared reference to that field.
                warmupTime1 = new DateTime250(0, 0, 0, 99, 0, 0);
                warmupTime2 = new DateTime250(0, 0, 0, 99, 0, 0);
                warmupTime3 = new DateTime250(0, 0, 0, 99, 0, 0);
                // Running-retest sanction timings rise from tone (30) to horn blows (300) to horn
                // violation (360). These are the same three values the startup sanction receives
                // later in this constructor.
                rrtSanctionToneSec = 30;
                rrtSanctionHornBlowsSec = 300;
                rrtSanctionHornViolationSec = 360;
                // Three running-retest windows each get a low of 5 and a high of 30 in the fifth
                // field. Each low stays below its high, so each pair describes a range.
                firstRunningRetestLow = new DateTime250(0, 0, 0, 0, 5, 0);
                firstRunningRetestHigh = new DateTime250(0, 0, 0, 0, 30, 0);
                secondRunningRetestLow = new DateTime250(0, 0, 0, 0, 5, 0);
                secondRunningRetestHigh = new DateTime250(0, 0, 0, 0, 30, 0);
                thirdRunningRetestLow = new DateTime250(0, 0, 0, 0, 5, 0);
                thirdRunningRetestHigh = new DateTime250(0, 0, 0, 0, 30, 0);

                // Presentation defaults are chosen through enums, so only named members of
                // HumMethod, LanguageSetting, DateFormat and TimeFormat can be set here.
                // audioLevel is the one plain number in this group.
                humEnabled = HumMethod.CONTINUOUS;
                audioLevel = 7; // (Max value of 0-9, default to 7 yeilds 70 decibels)
                languageSelect = LanguageSetting.ENGLISH;
                L250_dateFormat = DateFormat.MM_DD_YY;
                L250_timeFormat = TimeFormat.AM_PM;
                timeZone = 5;
                clearCameraLog = false;
                postTestPhoto = false;
                recallToneRetest = false;
                runningRetestEnabled = true;
                hornEnabled = true;
                enableBreathTempAbort = false;
                bracFailEngineOffHornOff = false;
                rrtImmobilizeWarning = false;
                repeatedRetest = false;
                dstEnabled = true;
                canOperateWithoutRelay = false;
                highCellTempAbort = true;
                logBreathTempData = false;
                // All three breath-signature flags start true, while enableBreathTempAbort above
                // starts false.
                fcBreathSignatureAbortEnable = true;
                humOverrideBreathSignatureAbort = true;
                oneValidBreathSignatureAcceptsSample = true;
                bracFailHornEnable = true;
                rrtEngineOffViolation = false;
                targetDetectEnabled = false;
                targetTrackEnabled = false;
                // Showing pass, warn and fail BrAC readings is off, yet bracDisplayType is still
                // set. Turning on any display flag therefore finds a format already chosen.
                dispPassBrac = false;
                dispWarnBrac = false;
                dispFailBrac = false;
                bracDisplayType = BracDisplayFormat.G_PER_210L;
                // VTC starts off for both start and retest. The wait times of 360 and 240 seconds,
                // and the single attempts set later in maxVtcStartupAttempts and
                // maxVtcRetestAttempts, are preset anyway.
                vtcStartEnable = false;
                vtcRetestEnable = false;
                vtcStartWaitTime = 360;
                vtcRetestWaitTime = 240;
                mabtWaitAbortsTimeSec = 300;
                blowWaitSec = 60;
                startupWaitSec = 60;
                stallProtectSec = 120;
                startSanctionToneSec = 30; //300	240	180	120	30 (etc.)	30
                startSanctionHornBlowsSec = 300; //300	240	180	120	30 (etc.)	30
                startSanctionHornViolationSec = 360; //360	300	240	180	60
                timedFailsMin = 0;
                timedHighBracFailsMin = 0;
                // The initial and retest fail waits are both 45 seconds. The abort intervals are
                // 30 seconds for both startup and running.
                initialFailWaitSec = 45;
                retestFailWaitSec = 45;
                abortIntervalSec = 30;
                abortIntervalRunningSec = 30;
                minBreathSampleVolume = 1.5f;
                // run12VoltAltLevel (13.2) lies below engineRunMaxVolt (13.8), set later, and
                // engineRunRiseVolt (0.35) is a separate rise step. minTachFreq also gets a value
                // although the run method chosen next is VOLT, so switching the method finds the
                // tach setting already filled in.
                run12VoltAltLevel = 13.2f;
                minTachFreq = 27;
                L250_runMethod = RunMethod.VOLT;
                // Handset and camera disconnect limits share the value 30. The relay and camera
                // mate serial numbers that follow start at 0, as rtuSerialNumberMate does at the
                // end.
                maxHandsetDisconnectTime = 30;
                maxCameraDisconnectTime = 30;
                relaySerialNumberMate = 0;
                cameraSerialNumberMate = 0;
                lowPowerIdleMinutes = 5;
                // Power management starts OFF, yet lowPowerIdleMinutes (5) and minMaintainVolt
                // (5.0) are preset for when it is turned on.
                powerManagementEnabled = PowerManagementSetting.OFF;
                minMaintainVolt = 5.0f;
                // The event-clear start and end are both default-constructed, so the window starts
                // with equal ends.
                eventClearStart = new DateTime250();
                eventClearEnd = new DateTime250();
                overrideBypassSetting = OverrideSetting.BOTH_ENABLED; // default for XML parsing
                L250_systemType = SystemType.WIRELESS_CAMERA;
                // The handset-disconnect violation horn time is 30, but the horn flag that follows
                // starts false.
                handsetDisconnectViolationHornTime = 30;
                handsetDisconnectHornEnable = false;
                rrtEngineOffHornOff = false;
                timedFailStartupOnly = false;
                timedHighBracFailStartupOnly = false;
                testRefusedEngineOffHornOff = false;
                engineRunRiseVolt = 0.35f;
                engineRunMaxVolt = 13.8f;
                runningRetestEngineOffGrace = 5;
                noReattemptsUntilRetest = false;
                maxVtcStartupAttempts = 1;
                maxVtcRetestAttempts = 1;
                displayVtcAttemptsRemaining = false;
                // Vehicle and jurisdiction ids start at 0.
                vehicleId = 0;
                jurisdictionId = 0;
                // All 22 per-type alertRecorded flags in this run start false, as do
                // alertRecordedConsecutiveFails and alertRecordedWarnRetest set later.
                alertRecordedViolation = false;
                alertRecordedFails = false;
                alertRecordedViolation2ndAttempts = false;
                alertRecordedStart = false;
                alertRecordedStartRefused = false;
                alertRecordedStartFailed = false;
                alertRecordedRunningRetest = false;
                alertRecordedRrtRefused = false;
                alertRecordedRrtFailed = false;
                alertRecordedRrtEngineOff = false;
                alertRecordedHighBac = false;
                alertRecordedLockout = false;
                alertRecordedHandsetDisconnect = false;
                alertRecordedRelayDisconnect = false;
                alertRecordedCameraDisconnect = false;
                alertRecordedArrivalTest = false;
                alertRecordedTimedFail = false;
                alertRecordedTimedHighBracFail = false;
                alertRecordedProgramTestFailed = false;
                alertRecordedProgramTestRefused = false;
                alertRecordedRandomTestFailed = false;
                alertRecordedRandomTestRefused = false;
                // The no-attempts feature starts off, but its timer (100) and both counters (3)
                // are preset.
                countStartAbortAsAttempt = false;
                noAttempts = false;
                noAttemptsTimer = 100;
                noAttemptsHornandLightActive = false;
                noAttemptsCounter = 3;
                noAttemptsRefusalCounter = 3;
                quickTestEnabled = false;
                bracCompensationEnabled = false;
                adjustInternalCalOnStability = false;
                countAbortsTowardNoAttempts = false;
                retestForEngineOnStallProtect = false;
                noAttemptsForStartup = false;
                stallProtectEnabledWithNoAttempts = false;
                // powerDisconnectMinutes of 5 equals powerDisconnectedVioTimeMinutes, set near the
                // end.
                powerDisconnectMinutes = 5;
                lockoutAfterRetestRefused = false;
                temporaryLockoutRetestMinutes = 0;
                abortIfSuckAfterTest = false;
                alwaysPlayVioAlert = false;
                endStallProtectOnHandsetDisconnect = false;
                playNyAlertOnRetestFail = false;
                emiCorrectionAbortEnabled = false;
                vtcHornDelay = false;
                vtcHoldoffSec = 0;
                noBlowWaitRefresh = false;
                logStallProtectDisallowed = false;
                // The consecutive-fails group follows the older violation types: limit 255, counts
                // to overall, no recorded alert, 5-day grace. maxConsecutiveFails itself starts at
                // 0.
                maxVioConsecutiveFails = 255;
                vioConsecutiveFailsCountToOverall = true;
                alertRecordedConsecutiveFails = false;
                gracePeriodConsecutiveFails = new DateTime250(0, 0, 5, 0, 0, 0);
                maxConsecutiveFails = 0;
                recallAfterBypass = false;
                // The bypass grace is 1 day in the day slot, shorter than the 5 days used by the
                // per-type violation graces.
                gracePeriodAfterBypass = new DateTime250(0, 0, 1, 0, 0, 0);
                overrideStartsHoursLimit = 0;
                // All four DST dates get the same value, 1 in the second and third fields and 0
                // elsewhere, so by default each start equals its end. These four properties carry
                // no UnifiedOption attribute.
                dstStartCurrent = new DateTime250(0, 1, 1, 0, 0, 0);
                dstEndCurrent = new DateTime250(0, 1, 1, 0, 0, 0);
                dstStartNext = new DateTime250(0, 1, 1, 0, 0, 0);
                dstEndNext = new DateTime250(0, 1, 1, 0, 0, 0);
                // timeZoneMinutes is a byte starting at 0, so it can hold only 0 through 255 and
                // no negative offset.
                timeZoneMinutes = 0;
                // Each of the ten event/threshold pairs starts with event 0 and a per-minute count
                // of 255. 255 is the largest value a byte holds, and byte is the declared type of
                // every NumPerMin property.
                repeatedEventRecallEvent1 = 0;
                repeatedEventRecallNumPerMin1 = 255;
                repeatedEventRecallEvent2 = 0;
                repeatedEventRecallNumPerMin2 = 255;
                repeatedEventRecallEvent3 = 0;
                repeatedEventRecallNumPerMin3 = 255;
                repeatedEventRecallEvent4 = 0;
                repeatedEventRecallNumPerMin4 = 255;
                repeatedEventRecallEvent5 = 0;
                repeatedEventRecallNumPerMin5 = 255;
                repeatedEventRecallEvent6 = 0;
                repeatedEventRecallNumPerMin6 = 255;
                repeatedEventRecallEvent7 = 0;
                repeatedEventRecallNumPerMin7 = 255;
                repeatedEventRecallEvent8 = 0;
                repeatedEventRecallNumPerMin8 = 255;
                repeatedEventRecallEvent9 = 0;
                repeatedEventRecallNumPerMin9 = 255;
                repeatedEventRecallEvent10 = 0;
                repeatedEventRecallNumPerMin10 = 255;
                // All three strobe and notification logging flags start off.
                logIgnitionSwitchChange = false;
                logAlertStateRetest = false;
                logVoltageOnEngineStateChange = false;
                // Arrival VTC starts off. Its tone (30) and horn violation (360) match the startup
                // sanction pair, but it waits 600 seconds and allows 3 attempts, against single
                // attempts for startup and retest VTC.
                vtcArrivalEnabled = false;
                arrivalSanctionToneSec = 30; //300	240	180	120	30 (etc.)	30
                arrivalSanctionHornViolationSec = 360; //360	300	240	180	60
                arrivalVtcWaitTime = 600;
                maxVtcArrivalAttempts = 3;
                noLockoutForVtcRefusal = false;
                logWaitAfterStartArrivalFail = false;
                // Warn-driven retests start off for both retest and startup, with the 15-minute
                // additional test timer preset.
                warnRetestRequiresRetest = false;
                warnStartupRequiresRetest = false;
                warnAdditionalTestTimerMinutes = 15;
                maxVioWarnRetest = 255;
                vioWarnRetestCountToOverall = true;
                alertRecordedWarnRetest = false;
                gracePeriodWarnRetest = new DateTime250(0, 0, 5, 0, 0, 0);
                // The power-disconnect violation time is 5 minutes, and the override-expiry horn
                // starts off.
                powerDisconnectedVioTimeMinutes = 5;
                soundHornOnOverrideExpire = false;
                rtuSerialNumberMate = 0;
            }
            #endregion

            #region PROPERTIES DEFINITION

            /// <summary>
            /// Each option below carries a UnifiedOption attribute whose first argument is a string
            /// literal equal to the property name. Renaming a property does not change that string.
            /// Grace periods are DateTime250 but tagged typeof(TimeSpan) with
            /// DbStorageUnitType.Days, and byte or UInt16 counters are tagged typeof(int), so the
            /// attribute's type need not match the property's type.
            /// </summary>
            [UnifiedOption("gracePeriodConsecutiveFails", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodConsecutiveFails { get; set; }
            /******************
            * maximum number of consecutive failed attempts without a start or retest pass
            *******************/
            [UnifiedOption("maxConsecutiveFails", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxConsecutiveFails { get; set; }
            /***************
            * Recall Test After Bypass
            * false - lock the unit after the operator bypasses a fail.
            * true - use the recall tone timer to force another test attempt after the operator bypasses a fail.
            ***************/
            [UnifiedOption("recallAfterBypass", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool recallAfterBypass { get; set; }
            /*********************
            * Additional verification delay after the operator overrides a lockout.
            * During this time a tampering flag。will be set in the device status. 
            ********************/
            [UnifiedOption("gracePeriodAfterBypass", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodAfterBypass { get; set; }
            /*********************
            * The number of hours past the time the recallTest should occur and still allow the recall test operation to override attempts when the test has not been taken.
            * 0 means this feature is disabled. (default)
            ********************/
            [UnifiedOption("overrideStartsHoursLimit", typeof(int), DbStorageUnitType.Default, 1)]
            public byte overrideStartsHoursLimit { get; set; }
            /***************
            * Date Settings for Time Zones that observe Daylight Savings time
            ***************/
            public DateTime250 dstStartCurrent { get; set; }
            /// <summary>
            /// dstEndCurrent, like the other three DST properties, has no UnifiedOption attribute,
            /// unlike the options around it.
            /// </summary>
            public DateTime250 dstEndCurrent { get; set; }
            public DateTime250 dstStartNext { get; set; }
            public DateTime250 dstEndNext { get; set; }
            /***************
            * number of offset minutes from GMT
            ***************/
            [UnifiedOption("timeZoneMinutes", typeof(int), DbStorageUnitType.Default, 1)]
            public byte timeZoneMinutes { get; set; }
            /***************
            * Up to 10 combinations of device events and thresholds to trigger strobe feed and notification 
            ***************/
            [UnifiedOption("repeatedEventRecallEvent1", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 repeatedEventRecallEvent1 { get; set; }
            /// <summary>
            /// Each pair n is made of repeatedEventRecallEventn, a UInt16 event code, and
            /// repeatedEventRecallNumPerMinn, a byte threshold. The threshold is therefore limited
            /// to 0 through 255.
            /// </summary>
            [UnifiedOption("repeatedEventRecallNumPerMin1", typeof(int), DbStorageUnitType.Default, 1)]
            public byte repeatedEventRecallNumPerMin1 { get; set; }
            [UnifiedOption("repeatedEventRecallEvent2", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 repeatedEventRecallEvent2 { get; set; }
            [UnifiedOption("repeatedEventRecallNumPerMin2", typeof(int), DbStorageUnitType.Default, 1)]
            public byte repeatedEventRecallNumPerMin2 { get; set; }
            [UnifiedOption("repeatedEventRecallEvent3", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 repeatedEventRecallEvent3 { get; set; }
            [UnifiedOption("repeatedEventRecallNumPerMin3", typeof(int), DbStorageUnitType.Default, 1)]
            public byte repeatedEventRecallNumPerMin3 { get; set; }
            [UnifiedOption("repeatedEventRecallEvent4", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 repeatedEventRecallEvent4 { get; set; }
            [UnifiedOption("repeatedEventRecallNumPerMin4", typeof(int), DbStorageUnitType.Default, 1)]
            public byte repeatedEventRecallNumPerMin4 { get; set; }
            [UnifiedOption("repeatedEventRecallEvent5", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 repeatedEventRecallEvent5 { get; set; }
            [UnifiedOption("repeatedEventRecallNumPerMin5", typeof(int), DbStorageUnitType.Default, 1)]
            public byte repeatedEventRecallNumPerMin5 { get; set; }
            [UnifiedOption("repeatedEventRecallEvent6", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 repeatedEventRecallEvent6 { get; set; }
            [UnifiedOption("repeatedEventRecallNumPerMin6", typeof(int), DbStorageUnitType.Default, 1)]
            public byte repeatedEventRecallNumPerMin6 { get; set; }
            [UnifiedOption("repeatedEventRecallEvent7", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 repeatedEventRecallEvent7 { get; set; }
            [UnifiedOption("repeatedEventRecallNumPerMin7", typeof(int), DbStorageUnitType.Default, 1)]
            public byte repeatedEventRecallNumPerMin7 { get; set; }
            [UnifiedOption("repeatedEventRecallEvent8", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 repeatedEventRecallEvent8 { get; set; }
            [UnifiedOption("repeatedEventRecallNumPerMin8", typeof(int), DbStorageUnitType.Default, 1)]
            public byte repeatedEventRecallNumPerMin8 { get; set; }
            [UnifiedOption("repeatedEventRecallEvent9", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 repeatedEventRecallEvent9 { get; set; }
            [UnifiedOption("repeatedEventRecallNumPerMin9", typeof(int), DbStorageUnitType.Default, 1)]
            public byte repeatedEventRecallNumPerMin9 { get; set; }
            /// <summary>
            /// The tenth pair is the last, and like the other nine it defaults to event 0 and
            /// threshold 255.
            /// </summary>
            [UnifiedOption("repeatedEventRecallEvent10", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 repeatedEventRecallEvent10 { get; set; }
            [UnifiedOption("repeatedEventRecallNumPerMin10", typeof(int), DbStorageUnitType.Default, 1)]
            public byte repeatedEventRecallNumPerMin10 { get; set; }
            /***************
             * determines if ignition switch change event will feed the strobe
             ***************/
            [UnifiedOption("logIgnitionSwitchChange", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool logIgnitionSwitchChange { get; set; }
            /***************
             * determines if alert state changes will trigger retest notifications
             ***************/
            [UnifiedOption("logAlertStateRetest", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool logAlertStateRetest { get; set; }
            /***************
             * determines if engine events will feed the strobe
             ***************/
            [UnifiedOption("logVoltageOnEngineStateChange", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool logVoltageOnEngineStateChange { get; set; }
            /***************
             * vtc at arrival test settings
             ***************/
            [UnifiedOption("vtcArrivalEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vtcArrivalEnabled { get; set; }
            /// <summary>
            /// The two arrival sanction times are uint, while arrivalVtcWaitTime is UInt16, which
            /// caps the wait at 65535 against a default of 600.
            /// </summary>
            [UnifiedOption("arrivalSanctionToneSec", typeof(int), DbStorageUnitType.Default, 1)]
            public uint arrivalSanctionToneSec { get; set; }
            [UnifiedOption("arrivalSanctionHornViolationSec", typeof(int), DbStorageUnitType.Default, 1)]
            public uint arrivalSanctionHornViolationSec { get; set; }
            [UnifiedOption("arrivalVtcWaitTime", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 arrivalVtcWaitTime { get; set; }
            /// <summary>
            /// As a byte, this is limited to 0 through 255 attempts and defaults to 3.
            /// </summary>
            [UnifiedOption("maxVtcArrivalAttempts", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVtcArrivalAttempts { get; set; }
            [UnifiedOption("noLockoutForVtcRefusal", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool noLockoutForVtcRefusal { get; set; }
            [UnifiedOption("logWaitAfterStartArrivalFail", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool logWaitAfterStartArrivalFail { get; set; }
            /*************
            * Warn Retest option time out period
            *************/
            [UnifiedOption("warnRetestRequiresRetest", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool warnRetestRequiresRetest { get; set; }
            /// <summary>
            /// This shares the block comment above with warnRetestRequiresRetest; the constructor
            /// sets both false.
            /// </summary>
            [UnifiedOption("warnStartupRequiresRetest", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool warnStartupRequiresRetest { get; set; }
            /// <summary>
            /// A byte of minutes, so the timer can run 0 through 255 minutes and defaults to 15.
            /// </summary>
            [UnifiedOption("warnAdditionalTestTimerMinutes", typeof(int), DbStorageUnitType.Default, 1)]
            public byte warnAdditionalTestTimerMinutes { get; set; }
            /// <summary>
            /// The default of 255 is the largest value this byte can hold.
            /// </summary>
            [UnifiedOption("maxVioWarnRetest", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioWarnRetest { get; set; }
            [UnifiedOption("vioWarnRetestCountToOverall", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool vioWarnRetestCountToOverall { get; set; }
            [UnifiedOption("alertRecordedWarnRetest", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool alertRecordedWarnRetest { get; set; }
            /// <summary>
            /// Tagged with the Days storage unit like the other grace periods; the constructor sets
            /// 5 days in the day slot.
            /// </summary>
            [UnifiedOption("gracePeriodWarnRetest", typeof(TimeSpan), DbStorageUnitType.Days, 1)]
            public DateTime250 gracePeriodWarnRetest { get; set; }
            /************
            * time in minutes to record a violation due to power being disconnected from unit
            ************/
            [UnifiedOption("powerDisconnectedVioTimeMinutes", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 powerDisconnectedVioTimeMinutes { get; set; }
            /*************
            * device sounds horn when test override time expires.
            *************/
            [UnifiedOption("soundHornOnOverrideExpire", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool soundHornOnOverrideExpire { get; set; }
            /************
             * Diagnostic information
             ************/
            #region not sent to ARVIN
#pragma warning disable 414
            [UnifiedOption("rtuSerialNumberMate", typeof(int), DbStorageUnitType.Default, 1)]
            public uint rtuSerialNumberMate { get; set; }
#pragma warning restore 414
            #endregion
            #endregion
        }

        #endregion
    }
}
