/*
 * Fills a HandsetOptions object from one packet block by reading its fields one after another at a
 * shared offset cursor. The preamble is read first. Its layout number then decides how many
 * trailing sections exist: a fixed run of settings is read on every call, followed by sections
 * gated on layout 12 through 22, checked in ascending order. Every read takes the block and the
 * offset by ref, so each call starts where the previous one stopped, and the order of statements
 * is the wire format itself. Fields in sections that a lower layout does not include keep whatever
 * values they held before the call.
 */
namespace L250_DLL { 
	public partial class Protocol {
		public partial class HandsetOptions {

			// parses a block and adds the information to the handset option
			// information.
			public void ParseBlock( ref GenericPkt pkt ) {
				// The cursor starts at zero because the preamble sits at the very start of the
				// block, and nothing before it is skipped.
				int offset = 0;
				// The preamble has to be read before anything else, because every version check
				// from the layout 12 section onward compares against preamble.layout as it stands
				// after this call.
				this.preamble.Parse( ref pkt.block, ref offset );

				// basic features
				warnLevel = ParseUInt32( ref pkt.block, ref offset );
				// The thresholds use ParseUInt32 and the flags after them use ParseBool. The
				// reader chosen for each field decides how far the cursor moves, so changing one
				// field's reader here shifts every field that follows it.
				failLevel = ParseUInt32( ref pkt.block, ref offset );
				failLevelRrt = ParseUInt32( ref pkt.block, ref offset );
				highBacLevel = ParseUInt32( ref pkt.block, ref offset );
				highBracEnabled = ParseBool( ref pkt.block, ref offset );
				lockoutViolationEnabled = ParseBool( ref pkt.block, ref offset );
				lockoutAfterRetestEnabled = ParseBool( ref pkt.block, ref offset );
				highBracLockoutEnabled = ParseBool( ref pkt.block, ref offset );
				countAbortsAsAttempts = ParseBool( ref pkt.block, ref offset );

				// limits
				maxLockoutHighBacs = ParseByte( ref pkt.block, ref offset );
				// Each limit from here is taken with ParseByte, so each count arrives as a single
				// byte in the range 0 to 255.
				maxAborts = ParseByte( ref pkt.block, ref offset );
				maxStartupAttempts = ParseByte( ref pkt.block, ref offset );
				maxRetestAttempts = ParseByte( ref pkt.block, ref offset );
				maxLockouts = ParseByte( ref pkt.block, ref offset );
				maxTimedFails = ParseByte( ref pkt.block, ref offset );
				maxTimedHighBracFails = ParseByte( ref pkt.block, ref offset );
				// maxVio stands alone. The seventeen maxVio counts after it name events in the
				// same order that the CountToOverall flags and the grace periods use further down.
				maxVio = ParseByte( ref pkt.block, ref offset );
				maxVioFails = ParseByte( ref pkt.block, ref offset );
				maxVio2ndAttempts = ParseByte( ref pkt.block, ref offset );
				maxVioStart = ParseByte( ref pkt.block, ref offset );
				maxVioStartRefused = ParseByte( ref pkt.block, ref offset );
				maxVioStartFailed = ParseByte( ref pkt.block, ref offset );
				maxVioRunningRetest = ParseByte( ref pkt.block, ref offset );
				maxVioRrtRefused = ParseByte( ref pkt.block, ref offset );
				maxVioRrtFailed = ParseByte( ref pkt.block, ref offset );
				maxVioRrtEngineOff = ParseByte( ref pkt.block, ref offset );
				maxVioHighBac = ParseByte( ref pkt.block, ref offset );
				maxVioLockout = ParseByte( ref pkt.block, ref offset );
				maxVioHandsetDisconnect = ParseByte( ref pkt.block, ref offset );
				maxVioRelayDisconnect = ParseByte( ref pkt.block, ref offset );
				maxVioCameraDisconnect = ParseByte( ref pkt.block, ref offset );
				maxVioArrivalTest = ParseByte( ref pkt.block, ref offset );
				maxVioTimedFail = ParseByte( ref pkt.block, ref offset );
				maxVioTimedHighBracFail = ParseByte( ref pkt.block, ref offset );
				// These seventeen flags follow the same event order as the seventeen maxVio counts
				// just above, from Fails to TimedHighBracFail. Only their position in the block
				// ties each flag to its event, so inserting or dropping one shifts every later
				// field.
				vioFailsCountToOverall = ParseBool( ref pkt.block, ref offset );
				vio2ndAttemptsCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioStartCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioStartRefusedCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioStartFailedCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioRunningRetestCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioRrtRefusedCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioRrtFailedCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioRrtEngineOffCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioHighBacCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioLockoutCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioHandsetDisconnectCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioRelayDisconnectCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioCameraDisconnectCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioArrivalTestCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioTimedFailCountToOverall = ParseBool( ref pkt.block, ref offset );
				vioTimedHighBracFailCountToOverall = ParseBool( ref pkt.block, ref offset );
				// bankedLockoutMask is stored as the raw byte. Unlike the option byte read a few
				// fields later, no bits are split out of it here.
				bankedLockoutMask = ParseByte( ref pkt.block, ref offset );
				displayStallProtectTime = ParseBool( ref pkt.block, ref offset );
				clearRelayLog = ParseBool( ref pkt.block, ref offset );
				hornPulsOnBracFail = ParseBool( ref pkt.block, ref offset );
				hornPulsOnBracFailDuration = ParseByte( ref pkt.block, ref offset );
				retestStopDrivingPrompt = ParseBool( ref pkt.block, ref offset );
				waitForLocationSeconds = ParseByte( ref pkt.block, ref offset );

				// One byte carries five independent options in its low bits. For example, b = 11
				// (binary 01011) gives accelerometerEnabled true, displayViolationTimer true,
				// overrideActiveAfterLockout false, startupWaitForPhoto true and
				// safeDisconnectMenu false. Bits worth 32 and above are not looked at.
				byte b = ParseByte( ref pkt.block, ref offset );
				accelerometerEnabled = (( b & 1 ) != 0);
				displayViolationTimer = ( ( b & 2 ) != 0 );
				overrideActiveAfterLockout = ( ( b & 4 ) != 0 );
				startupWaitForPhoto = ( ( b & 8 ) != 0 );
				safeDisconnectMenu = ( ( b & 16) != 0 );

				// These five bytes are read into their own fields so that the cursor moves past
				// them. Without these reads, gracePeriodFailure and everything after it would
				// start five positions too early.
				unused1 = ParseByte( ref pkt.block, ref offset );
				unused2 = ParseByte( ref pkt.block, ref offset );
				unused3 = ParseByte( ref pkt.block, ref offset );
				unused4 = ParseByte( ref pkt.block, ref offset );
				unused5 = ParseByte( ref pkt.block, ref offset );

				// From here on, many settings are members with their own Parse method. Each one
				// reads its parts at the same cursor and moves it along. Parse is called on the
				// existing member values rather than assigning new ones, so these members are
				// filled in place.
				gracePeriodFailure.Parse( ref pkt.block, ref offset );
				gracePeriodServiceDate.Parse( ref pkt.block, ref offset );
				gracePeriodEventLogFull.Parse( ref pkt.block, ref offset );
				maxAttemptsResetSetting.Parse( ref pkt.block, ref offset );
				highBacLockoutDateSetting.Parse( ref pkt.block, ref offset );
				// gracePeriodViolation and the seventeen grace periods after it follow the maxVio
				// event order above, in the same sequence.
				gracePeriodViolation.Parse( ref pkt.block, ref offset );
				gracePeriodFails.Parse( ref pkt.block, ref offset );
				gracePeriodViolation2ndAttempts.Parse( ref pkt.block, ref offset );
				gracePeriodStart.Parse( ref pkt.block, ref offset );
				gracePeriodStartRefused.Parse( ref pkt.block, ref offset );
				gracePeriodStartFailed.Parse( ref pkt.block, ref offset );
				gracePeriodRunningRetest.Parse( ref pkt.block, ref offset );
				gracePeriodRrtRefused.Parse( ref pkt.block, ref offset );
				gracePeriodRrtFailed.Parse( ref pkt.block, ref offset );
				gracePeriodRrtEngineOff.Parse( ref pkt.block, ref offset );
				gracePeriodHighBac.Parse( ref pkt.block, ref offset );
				gracePeriodLockout.Parse( ref pkt.block, ref offset );
				gracePeriodHandsetDisconnect.Parse( ref pkt.block, ref offset );
				gracePeriodRelayDisconnect.Parse( ref pkt.block, ref offset );
				gracePeriodCameraDisconnect.Parse( ref pkt.block, ref offset );
				gracePeriodArrivalTest.Parse( ref pkt.block, ref offset );
				gracePeriodTimedFail.Parse( ref pkt.block, ref offset );
				gracePeriodTimedHighBracFail.Parse( ref pkt.block, ref offset );
				// The four lockout periods and the service reminder period are parsed back to
				// back, numbered 1 to 4 in stream order.
				periodLockout1.Parse( ref pkt.block, ref offset );
				periodLockout2.Parse( ref pkt.block, ref offset );
				periodLockout3.Parse( ref pkt.block, ref offset );
				periodLockout4.Parse( ref pkt.block, ref offset );
				periodServiceReminder.Parse( ref pkt.block, ref offset );
                // A plain flag sits between two parsed values here: the enable comes before the
                // end time it goes with. restrictedEnabled below follows the same mixed pattern
                // and comes after restrictedServiceSetting.
                immobilizationEnabled = ParseBool(ref pkt.block, ref offset);
				immobilizationEndTime.Parse( ref pkt.block, ref offset );
				restrictedServiceSetting.Parse( ref pkt.block, ref offset );
				restrictedEnabled = ParseBool( ref pkt.block, ref offset );
				// All eight on-times are read first and then all eight off-times, rather than
				// on/off pairs. restrictedOnTime n therefore matches restrictedOffTime n by
				// number, and the two sit eight entries apart in the stream.
				restrictedOnTime1.Parse( ref pkt.block, ref offset );
				restrictedOnTime2.Parse( ref pkt.block, ref offset );
				restrictedOnTime3.Parse( ref pkt.block, ref offset );
				restrictedOnTime4.Parse( ref pkt.block, ref offset );
				restrictedOnTime5.Parse( ref pkt.block, ref offset );
				restrictedOnTime6.Parse( ref pkt.block, ref offset );
				restrictedOnTime7.Parse( ref pkt.block, ref offset );
				restrictedOnTime8.Parse( ref pkt.block, ref offset );
				restrictedOffTime1.Parse( ref pkt.block, ref offset );
				restrictedOffTime2.Parse( ref pkt.block, ref offset );
				restrictedOffTime3.Parse( ref pkt.block, ref offset );
				restrictedOffTime4.Parse( ref pkt.block, ref offset );
				restrictedOffTime5.Parse( ref pkt.block, ref offset );
				restrictedOffTime6.Parse( ref pkt.block, ref offset );
				restrictedOffTime7.Parse( ref pkt.block, ref offset );
				restrictedOffTime8.Parse( ref pkt.block, ref offset );
				// Two sets of seven day bytes are read. Set 1 runs in full from Sunday to Saturday
				// before set 2 starts again at Sunday, so the day order begins on Sunday in both
				// sets.
				restrictedDaysSun1 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysMon1 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysTue1 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysWed1 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysThu1 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysFri1 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysSat1 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysSun2 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysMon2 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysTue2 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysWed2 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysThu2 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysFri2 = ParseByte( ref pkt.block, ref offset );
				restrictedDaysSat2 = ParseByte( ref pkt.block, ref offset );
				// Exactly three warm-up times are parsed, in order 1 to 3.
				warmupTime1.Parse( ref pkt.block, ref offset );
				warmupTime2.Parse( ref pkt.block, ref offset );
				warmupTime3.Parse( ref pkt.block, ref offset );

				// The three running-retest sanction durations are 32-bit values, read in the order
				// tone, horn blows, horn violation. The start sanctions further down use the same
				// order.
				rrtSanctionToneSec = ParseUInt32( ref pkt.block, ref offset );
				rrtSanctionHornBlowsSec = ParseUInt32( ref pkt.block, ref offset );
				rrtSanctionHornViolationSec = ParseUInt32( ref pkt.block, ref offset );

				// Low and high values are interleaved for each of the three running retests: first
				// low, first high, then second, then third.
				firstRunningRetestLow.Parse( ref pkt.block, ref offset );
				firstRunningRetestHigh.Parse( ref pkt.block, ref offset );
				secondRunningRetestLow.Parse( ref pkt.block, ref offset );
				secondRunningRetestHigh.Parse( ref pkt.block, ref offset );
				thirdRunningRetestLow.Parse( ref pkt.block, ref offset );
				thirdRunningRetestHigh.Parse( ref pkt.block, ref offset );
				// Casting a byte to an enum in C# does not check that the value names a member. An
				// unknown byte such as 200 lands in humEnabled as (HumMethod)200 rather than
				// failing here, and the same holds for every enum field read below.
				humEnabled = (HumMethod)ParseByte( ref pkt.block, ref offset );
				audioLevel = ParseByte( ref pkt.block, ref offset );
				languageSelect = (LanguageSetting)ParseByte( ref pkt.block, ref offset );
				L250_dateFormat = (DateFormat)ParseByte( ref pkt.block, ref offset );
				L250_timeFormat = (TimeFormat)ParseByte( ref pkt.block, ref offset );
				timeZone = ParseByte( ref pkt.block, ref offset );

				// This run of eighteen flags and the five display flags after it are single
				// ParseBool reads, and each depends only on its position in the block.
				clearCameraLog = ParseBool( ref pkt.block, ref offset );
				postTestPhoto = ParseBool( ref pkt.block, ref offset );
				recallToneRetest = ParseBool( ref pkt.block, ref offset );
				runningRetestEnabled = ParseBool( ref pkt.block, ref offset );
				hornEnabled = ParseBool( ref pkt.block, ref offset );
				enableBreathTempAbort = ParseBool( ref pkt.block, ref offset );
				bracFailEngineOffHornOff = ParseBool( ref pkt.block, ref offset );
				rrtImmobilizeWarning = ParseBool( ref pkt.block, ref offset );
				repeatedRetest = ParseBool( ref pkt.block, ref offset );
				dstEnabled = ParseBool( ref pkt.block, ref offset );
				canOperateWithoutRelay = ParseBool( ref pkt.block, ref offset );
				highCellTempAbort = ParseBool( ref pkt.block, ref offset );
				logBreathTempData = ParseBool( ref pkt.block, ref offset );
				fcBreathSignatureAbortEnable = ParseBool( ref pkt.block, ref offset );
				humOverrideBreathSignatureAbort = ParseBool( ref pkt.block, ref offset );
				oneValidBreathSignatureAcceptsSample = ParseBool( ref pkt.block, ref offset );
				bracFailHornEnable = ParseBool( ref pkt.block, ref offset );
				rrtEngineOffViolation = ParseBool( ref pkt.block, ref offset );

				targetDetectEnabled = ParseBool( ref pkt.block, ref offset );
				targetTrackEnabled = ParseBool( ref pkt.block, ref offset );
				dispPassBrac = ParseBool( ref pkt.block, ref offset );
				dispWarnBrac = ParseBool( ref pkt.block, ref offset );
				dispFailBrac = ParseBool( ref pkt.block, ref offset );
				bracDisplayType = (BracDisplayFormat)ParseByte( ref pkt.block, ref offset );

				vtcStartEnable = ParseBool( ref pkt.block, ref offset );
				vtcRetestEnable = ParseBool( ref pkt.block, ref offset );
				// The two VTC wait times are 16-bit values, unlike the 32-bit second counts that
				// follow. Each field keeps exactly its own width, because a wrong width would
				// misplace everything after it.
				vtcStartWaitTime = ParseUInt16( ref pkt.block, ref offset );
				vtcRetestWaitTime = ParseUInt16( ref pkt.block, ref offset );

				mabtWaitAbortsTimeSec = ParseUInt32( ref pkt.block, ref offset );

				blowWaitSec = ParseUInt32( ref pkt.block, ref offset );
				startupWaitSec = ParseUInt32( ref pkt.block, ref offset );
				stallProtectSec = ParseUInt32( ref pkt.block, ref offset );
				startSanctionToneSec = ParseUInt32( ref pkt.block, ref offset );
				startSanctionHornBlowsSec = ParseUInt32( ref pkt.block, ref offset );
				startSanctionHornViolationSec = ParseUInt32( ref pkt.block, ref offset );
				timedFailsMin = ParseUInt16( ref pkt.block, ref offset );
				timedHighBracFailsMin = ParseUInt16( ref pkt.block, ref offset );
				initialFailWaitSec = ParseUInt16( ref pkt.block, ref offset );
				retestFailWaitSec = ParseUInt16( ref pkt.block, ref offset );
				abortIntervalSec = ParseUInt16( ref pkt.block, ref offset );
				abortIntervalRunningSec = ParseUInt16( ref pkt.block, ref offset );
				// Two of the fixed fields are floating-point values read with ParseFloat, and
				// minMaintainVolt further down is a third.
				minBreathSampleVolume = ParseFloat( ref pkt.block, ref offset );
				run12VoltAltLevel = ParseFloat( ref pkt.block, ref offset );
				minTachFreq = ParseUInt32( ref pkt.block, ref offset );
				L250_runMethod = (RunMethod)ParseByte( ref pkt.block, ref offset );
				maxHandsetDisconnectTime = ParseUInt32( ref pkt.block, ref offset );
				maxCameraDisconnectTime = ParseUInt32( ref pkt.block, ref offset );
				// The mate serial numbers for relay and camera are 32-bit values. The layout 22
				// section appends a third, rtuSerialNumberMate, at the very end of the block.
				relaySerialNumberMate = ParseUInt32( ref pkt.block, ref offset );
				cameraSerialNumberMate = ParseUInt32( ref pkt.block, ref offset );
				lowPowerIdleMinutes = ParseByte( ref pkt.block, ref offset );
				powerManagementEnabled = (PowerManagementSetting)ParseByte( ref pkt.block, ref offset );
				minMaintainVolt = ParseFloat( ref pkt.block, ref offset );
				// The start and end of the event clear are parsed as two members, start first.
				eventClearStart.Parse( ref pkt.block, ref offset );
				eventClearEnd.Parse( ref pkt.block, ref offset );
				overrideBypassSetting = (OverrideSetting)ParseByte( ref pkt.block, ref offset );
				L250_systemType = (SystemType)ParseByte( ref pkt.block, ref offset );
				handsetDisconnectViolationHornTime = ParseUInt32( ref pkt.block, ref offset );
				// handsetDisconnectHornEnable is the last field present at every layout.
				// Everything below exists only when preamble.layout reaches the stated number.
				handsetDisconnectHornEnable = ParseBool( ref pkt.block, ref offset );


				// The checks are separate ifs in ascending order, so a block reads every section
				// up to its own layout. For example, layout 14 reads the 12, 13 and 14 sections,
				// and every later check then fails. A block below 12 stops after the fixed fields,
				// and the gated fields keep their earlier values.
				if ( preamble.layout >= 12 ) {
					this.rrtEngineOffHornOff = ParseBool( ref pkt.block, ref offset );
				}

				if ( preamble.layout >= 13 ) {
					this.timedFailStartupOnly = ParseBool( ref pkt.block, ref offset );
					this.timedHighBracFailStartupOnly = ParseBool( ref pkt.block, ref offset );
				}

				if ( preamble.layout >= 14 ) {
					this.testRefusedEngineOffHornOff = ParseBool( ref pkt.block, ref offset );
					// Layout 14 adds one flag followed by two floats, in that order.
					this.engineRunRiseVolt = ParseFloat( ref pkt.block, ref offset );
					this.engineRunMaxVolt = ParseFloat( ref pkt.block, ref offset );
				}

				if ( preamble.layout >= 15 ) {
					// runningRetestEngineOffGrace is a plain 32-bit value, not one of the parsed
					// grace period members used elsewhere.
					this.runningRetestEngineOffGrace = ParseUInt32( ref pkt.block, ref offset );
				}

				if ( preamble.layout >= 16 ) {
					this.noReattemptsUntilRetest = ParseBool( ref pkt.block, ref offset );
				}

				if ( preamble.layout >= 17 ) {
					// Layout 17 holds the only 64-bit read in the block, vehicleId, followed by a
					// 16-bit jurisdictionId.
					maxVtcStartupAttempts = ParseByte( ref pkt.block, ref offset );
					maxVtcRetestAttempts = ParseByte( ref pkt.block, ref offset );
					displayVtcAttemptsRemaining = ParseBool( ref pkt.block, ref offset );
					vehicleId = ParseUInt64( ref pkt.block, ref offset );
					jurisdictionId = ParseUInt16( ref pkt.block, ref offset );
				}

				if ( preamble.layout >= 18 ) {
					// Layout 18 adds four events (program test failed and refused, random test
					// failed and refused). Each event gets a grace period, a CountToOverall flag
					// and a maxVio count, and all three groups use that same event order.
					gracePeriodProgramTestFailed.Parse( ref pkt.block, ref offset );
					gracePeriodProgramTestRefused.Parse( ref pkt.block, ref offset );
					gracePeriodRandomTestFailed.Parse( ref pkt.block, ref offset );
					gracePeriodRandomTestRefused.Parse( ref pkt.block, ref offset );
					vioProgramTestFailedCountToOverall = ParseBool( ref pkt.block, ref offset );
					vioProgramTestRefusedCountToOverall = ParseBool( ref pkt.block, ref offset );
					vioRandomTestFailedCountToOverall = ParseBool( ref pkt.block, ref offset );
					vioRandomTestRefusedCountToOverall = ParseBool( ref pkt.block, ref offset );
					maxVioProgramTestFailed = ParseByte( ref pkt.block, ref offset );
					maxVioProgramTestRefused = ParseByte( ref pkt.block, ref offset );
					maxVioRandomTestFailed = ParseByte( ref pkt.block, ref offset );
					maxVioRandomTestRefused = ParseByte( ref pkt.block, ref offset );
					// The 22 alertRecorded flags follow the grace period event order, starting
					// with the violation entry. They end with the four test events added at the
					// start of this layout 18 section.
					alertRecordedViolation = ParseBool( ref pkt.block, ref offset );
					alertRecordedFails = ParseBool( ref pkt.block, ref offset );
					alertRecordedViolation2ndAttempts = ParseBool( ref pkt.block, ref offset );
					alertRecordedStart = ParseBool( ref pkt.block, ref offset );
					alertRecordedStartRefused = ParseBool( ref pkt.block, ref offset );
					alertRecordedStartFailed = ParseBool( ref pkt.block, ref offset );
					alertRecordedRunningRetest = ParseBool( ref pkt.block, ref offset );
					alertRecordedRrtRefused = ParseBool( ref pkt.block, ref offset );
					alertRecordedRrtFailed = ParseBool( ref pkt.block, ref offset );
					alertRecordedRrtEngineOff = ParseBool( ref pkt.block, ref offset );
					alertRecordedHighBac = ParseBool( ref pkt.block, ref offset );
					alertRecordedLockout = ParseBool( ref pkt.block, ref offset );
					alertRecordedHandsetDisconnect = ParseBool( ref pkt.block, ref offset );
					alertRecordedRelayDisconnect = ParseBool( ref pkt.block, ref offset );
					alertRecordedCameraDisconnect = ParseBool( ref pkt.block, ref offset );
					alertRecordedArrivalTest = ParseBool( ref pkt.block, ref offset );
					alertRecordedTimedFail = ParseBool( ref pkt.block, ref offset );
					alertRecordedTimedHighBracFail = ParseBool( ref pkt.block, ref offset );
					alertRecordedProgramTestFailed = ParseBool( ref pkt.block, ref offset );
					alertRecordedProgramTestRefused = ParseBool( ref pkt.block, ref offset );
					alertRecordedRandomTestFailed = ParseBool( ref pkt.block, ref offset );
					alertRecordedRandomTestRefused = ParseBool( ref pkt.block, ref offset );
				}

				if ( preamble.layout >= 19 ) {
					// Layout 19 is mostly flags, with one 32-bit timer and two byte counters
					// placed among them in fixed positions.
					countStartAbortAsAttempt = ParseBool( ref pkt.block, ref offset );
					noAttempts = ParseBool( ref pkt.block, ref offset );
					noAttemptsTimer = ParseUInt32( ref pkt.block, ref offset );
					noAttemptsHornandLightActive = ParseBool( ref pkt.block, ref offset );
					noAttemptsCounter = ParseByte( ref pkt.block, ref offset );
					noAttemptsRefusalCounter = ParseByte( ref pkt.block, ref offset );
					highBracVtcStartEnabled = ParseBool( ref pkt.block, ref offset );
					highBracVtcRetestEnabled = ParseBool( ref pkt.block, ref offset );
					quickTestEnabled = ParseBool( ref pkt.block, ref offset );
					bracCompensationEnabled = ParseBool( ref pkt.block, ref offset );
					adjustInternalCalOnStability = ParseBool( ref pkt.block, ref offset );
					countAbortsTowardNoAttempts = ParseBool( ref pkt.block, ref offset );
					retestForEngineOnStallProtect = ParseBool( ref pkt.block, ref offset );
					noAttemptsForStartup = ParseBool( ref pkt.block, ref offset );
					stallProtectEnabledWithNoAttempts = ParseBool( ref pkt.block, ref offset );
				}

				if ( preamble.layout >= 20 ) {
					// Layout 20 gives consecutive fails its full set at once: a maxVio count, a
					// CountToOverall flag, an alertRecorded flag and a grace period. It also adds
					// the plain maxConsecutiveFails limit two reads later.
					powerDisconnectMinutes = ParseByte( ref pkt.block, ref offset );
					lockoutAfterRetestRefused = ParseBool( ref pkt.block, ref offset );
					temporaryLockoutRetestMinutes = ParseByte( ref pkt.block, ref offset );
					abortIfSuckAfterTest = ParseBool( ref pkt.block, ref offset );
					alwaysPlayVioAlert = ParseBool( ref pkt.block, ref offset );
					endStallProtectOnHandsetDisconnect = ParseBool( ref pkt.block, ref offset );
					playNyAlertOnRetestFail = ParseBool( ref pkt.block, ref offset );
					emiCorrectionAbortEnabled = ParseBool( ref pkt.block, ref offset );
					vtcHornDelay = ParseBool( ref pkt.block, ref offset );
					vtcHoldoffSec = ParseUInt16( ref pkt.block, ref offset );
					noBlowWaitRefresh = ParseBool( ref pkt.block, ref offset );
					logStallProtectDisallowed = ParseBool( ref pkt.block, ref offset );
					maxVioConsecutiveFails = ParseByte( ref pkt.block, ref offset );
					vioConsecutiveFailsCountToOverall = ParseBool( ref pkt.block, ref offset );
					alertRecordedConsecutiveFails = ParseBool( ref pkt.block, ref offset );
					gracePeriodConsecutiveFails.Parse( ref pkt.block, ref offset );
					maxConsecutiveFails = ParseByte( ref pkt.block, ref offset );
					recallAfterBypass = ParseBool( ref pkt.block, ref offset );
					gracePeriodAfterBypass.Parse( ref pkt.block, ref offset );
					overrideStartsHoursLimit = ParseByte( ref pkt.block, ref offset );
				}

				if ( preamble.layout >= 21 ) {
					// Layout 21 adds four DST values (the current start and end, then the next
					// start and end) and timeZoneMinutes. The timeZone byte is read on every call,
					// but timeZoneMinutes is only touched at layout 21 or later.
					dstStartCurrent.Parse( ref pkt.block, ref offset );
					dstEndCurrent.Parse( ref pkt.block, ref offset );
					dstStartNext.Parse( ref pkt.block, ref offset );
					dstEndNext.Parse( ref pkt.block, ref offset );
					timeZoneMinutes = ParseByte( ref pkt.block, ref offset );
					// Unlike the restricted times, the ten repeated-event recall entries are
					// interleaved: each 16-bit event value is followed at once by its per-minute
					// byte. That makes ten pairs of two plus one bytes, 30 bytes in all.
					repeatedEventRecallEvent1 = ParseUInt16( ref pkt.block, ref offset );
					repeatedEventRecallNumPerMin1 = ParseByte( ref pkt.block, ref offset );
					repeatedEventRecallEvent2 = ParseUInt16( ref pkt.block, ref offset );
					repeatedEventRecallNumPerMin2 = ParseByte( ref pkt.block, ref offset );
					repeatedEventRecallEvent3 = ParseUInt16( ref pkt.block, ref offset );
					repeatedEventRecallNumPerMin3 = ParseByte( ref pkt.block, ref offset );
					repeatedEventRecallEvent4 = ParseUInt16( ref pkt.block, ref offset );
					repeatedEventRecallNumPerMin4 = ParseByte( ref pkt.block, ref offset );
					repeatedEventRecallEvent5 = ParseUInt16( ref pkt.block, ref offset );
					repeatedEventRecallNumPerMin5 = ParseByte( ref pkt.block, ref offset );
					repeatedEventRecallEvent6 = ParseUInt16( ref pkt.block, ref offset );
					repeatedEventRecallNumPerMin6 = ParseByte( ref pkt.block, ref offset );
					repeatedEventRecallEvent7 = ParseUInt16( ref pkt.block, ref offset );
					repeatedEventRecallNumPerMin7 = ParseByte( ref pkt.block, ref offset );
					repeatedEventRecallEvent8 = ParseUInt16( ref pkt.block, ref offset );
					repeatedEventRecallNumPerMin8 = ParseByte( ref pkt.block, ref offset );
					repeatedEventRecallEvent9 = ParseUInt16( ref pkt.block, ref offset );
					repeatedEventRecallNumPerMin9 = ParseByte( ref pkt.block, ref offset );
					repeatedEventRecallEvent10 = ParseUInt16( ref pkt.block, ref offset );
					repeatedEventRecallNumPerMin10 = ParseByte( ref pkt.block, ref offset );
					logIgnitionSwitchChange = ParseBool( ref pkt.block, ref offset );
					logAlertStateRetest = ParseBool( ref pkt.block, ref offset );
					logVoltageOnEngineStateChange = ParseBool( ref pkt.block, ref offset );
					vtcArrivalEnabled = ParseBool( ref pkt.block, ref offset );
					// The arrival sanctions have only tone and horn-violation durations, with no
					// horn-blows value. They are followed by the arrival VTC wait time and attempt
					// limit.
					arrivalSanctionToneSec = ParseUInt32( ref pkt.block, ref offset );
					arrivalSanctionHornViolationSec = ParseUInt32( ref pkt.block, ref offset );
					arrivalVtcWaitTime = ParseUInt16( ref pkt.block, ref offset );
					maxVtcArrivalAttempts = ParseByte( ref pkt.block, ref offset );
					noLockoutForVtcRefusal = ParseBool( ref pkt.block, ref offset );
					logWaitAfterStartArrivalFail = ParseBool( ref pkt.block, ref offset );
					warnRetestRequiresRetest = ParseBool( ref pkt.block, ref offset );
					warnStartupRequiresRetest = ParseBool( ref pkt.block, ref offset );
					warnAdditionalTestTimerMinutes = ParseByte( ref pkt.block, ref offset );
					// Warn retest gets the same four pieces as the other counted events, in this
					// order: maxVio count, CountToOverall flag, alertRecorded flag, grace period.
					maxVioWarnRetest = ParseByte( ref pkt.block, ref offset );
					vioWarnRetestCountToOverall = ParseBool( ref pkt.block, ref offset );
					alertRecordedWarnRetest = ParseBool( ref pkt.block, ref offset );
					gracePeriodWarnRetest.Parse( ref pkt.block, ref offset );
					// This disconnect time is a 16-bit minute count, while the older
					// maxHandsetDisconnectTime and maxCameraDisconnectTime use 32-bit reads.
					powerDisconnectedVioTimeMinutes = ParseUInt16( ref pkt.block, ref offset );
					soundHornOnOverrideExpire = ParseBool( ref pkt.block, ref offset );
				}

				if ( preamble.layout >= 22 ) {
					// This is the last read. Any bytes after it are not read, and offset is not
					// compared with the length of the block.
					rtuSerialNumberMate = ParseUInt32( ref pkt.block, ref offset );
				}
			} // ParseBlock()
		} // class HandsetOptions
	}
} // namespace L250_DLL
