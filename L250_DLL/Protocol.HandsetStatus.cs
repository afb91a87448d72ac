/*
 * Holds the handset status record and declares the relay status record. ParseBlock decodes a
 * status packet's byte block into the handset's fields. The enums give the raw bytes from that
 * block their meaning. GetFailureList turns the decoded failure flags into a list of failure
 * values, and ToString uses reflection to dump every public property as text. All reads in
 * ParseBlock share one running offset, so the order of the reads is the wire layout. The layout
 * number in the preamble decides which trailing groups of fields are present. RelayStatus only
 * declares its fields, and its constructor creates the nested objects and arrays those fields
 * hold.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Reflection;

namespace L250_DLL
{
	public partial class Protocol
	{
		public partial class HandsetStatus
		{
			/// <summary>
			/// Decoded from one byte into btAppInitState, and only for layout 14 or later. Members
			/// are numbered implicitly from 0 in declared order, so a member's position is its wire
			/// value.
			/// </summary>
			public enum BluetoothInitState
			{
				WAIT_FOR_ACK,
				SEND_OPTIONS,
				SEND_TEST_CLR,
				SEND_TEST_1,
				SEND_TEST_2,
				SEND_TEST_3,
				SEND_TEST_4,
				CALC_NEXT_TEST,
				SUCCESS,
				FAIL
			}

			/// <summary>
			/// Decoded from one byte into clstStatus. The values are pinned explicitly at 0 to 3,
			/// so reordering the members does not change what a byte means.
			/// </summary>
			public enum eClstStatus
			{
				NOP = 0,
				RUNNING = 1,
				PASSED = 2,
				FAILED = 3
			}

			/// <summary>
			/// Decoded from one byte into overrideActiveType, with implicit values 0 to 2 in
			/// declared order.
			/// </summary>
			public enum Override
			{
				OVERRIDE_NOT_ACTIVE,
				OVERRIDE_FREE_START,
				OVERRIDE_WITH_TESTS
			}

			/// <summary>
			/// Decoded from one byte into restriction, with implicit values 0 to 4 in declared
			/// order.
			/// </summary>
			public enum eRestriction
			{
				START_NO_START_ALLOWED,
				START_TEST_START_ALLOWED,
				START_OVERRIDE_NOT_ACTIVE,
				START_OVERRIDE_ACTIVE_TEST_START,
				START_OVERRIDE_ACTIVE_FREE_START
			}

			/// <summary>
			/// Decoded from one byte into heaterState, with implicit values from FLOATING at 0 to
			/// KEEP_WARM at 5.
			/// </summary>
			public enum eHeaterState
			{
				FLOATING,
				DYNAMIC_WARMING,
				MIGRATION_REGULATION,
				STABLE_REGULATION,
				DIAGNOSTICS,
				KEEP_WARM
			}

			/// <summary>
			/// Decoded from one byte into cellHeatLevel: OFF is 0, LOW is 1 and ON is 2.
			/// </summary>
			public enum eCellHeatLevel
			{
				OFF,
				LOW,
				ON
			}

			/// <summary>
			/// Decoded from one byte into state. The numbering is implicit from 0, so inserting a
			/// member renumbers every member after it and changes how received bytes decode. For
			/// example, byte 14 decodes to MAIN_MENU. A C# enum cast does no range check, so a byte
			/// past the last member gives a value with no name.
			/// </summary>
			public enum HandsetState
			{
				POWER_ON_RESET,
				POWER_DOWN_GRAPHIC,
				POWER_DOWN,
				POWER_ON_HOLD_DOWN_BUTTON,
				SERVICE_CODE_43,
				SERVICE_NO_BLOW_POSSIBLE,
				ENTER_OVERRIDE_CODE,
				INVALID_OVERRIDE_CODE,
				POST_FC_CONTROL,
				POWER_ON_WELCOME,
				POWER_CHECK_LOW_CAR_BATTERY,
				FLUTTER_PUMP,
				SERVICE_DATE_REMINDER,
				OVERRIDE_REMINDER,
				MAIN_MENU,
				SETTINGS,
				HELP_CONTACT_INFO,
				SERVICE_INFO,
				WARMUP_SETTINGS,
				EDIT_WARMUP_TIME,
				WAIT_FOR_CALIBRATION_WARMUP,
				WAIT_FOR_TEST_INTERVAL_CAL,
				B4_CALIBRATION_BLOW_LOW_EMI,
				WAIT_FOR_CALIBRATION_BLOW,
				BLOWING_CALIBRATION,
				WAIT_FOR_SOLENOID_CAL,
				WAIT_FOR_CAL_PEAK,
				WAIT_FOR_CAL_RESULTS,
				BRIDEVEL_CALIBRATION_COMPLETE,
				FIGURE_CAL_RESULTS,
				CALIBRATION_FAIL,
				ABORT_BLOWING_CAL,
				SELECT_USER,
				ENTER_USER_PASSKEY,
				INVALID_USER_PASSKEY,
				INIT_BLOW,
				INIT_TEST_CHECK_FAILS,
				INIT_TEST,
				WAIT_FOR_WARMUP,
				B4_BLOW_LOW_EMI,
				WAIT_FOR_BLOW,
				WAIT_FOR_TARGET_DETECT,
				LOW_CELL_SIGNAL,
				BLOWING,
				WAIT_FOR_SOLENOID,
				WAIT_FOR_PEAK,
				WAIT_FOR_RESULTS,
				WAIT_FOR_SOLENOID_RELEASE,
				PBT_RESULTS,
				INVALID_SAMPLE,
				PASS_DISP_WAIT,
				INIT_ABORT_DISP_WAIT,
				BLOWING_TIPS,
				ABORT_DISP_WAIT,
				RUN,
				SERVICE,
				SERIAL_NUMBER_MISMATCH,
				BRIDEVEL_ALCOHOL_TEST_RESULTS,
				PBT_DISPLAY_DISCLAIMER,
				PBT_INIT_TEST_CHECK_FAILS,
				PBT_INIT_TEST,
				PBT_WAIT_FOR_WARMUP,
				PBT_B4_BLOW_LOW_EMI,
				PBT_WAIT_FOR_BLOW,
				PBT_BLOWING,
				PBT_WAIT_FOR_SOLENOID,
				PBT_WAIT_FOR_PEAK,
				PBT_WAIT_FOR_RESULTS,
				PBT_WAIT_FOR_SOLENOID_RELEASE,
				SOLENOID_TEST,
				PBT_ABORT_DISP_WAIT,
				PBT_PBT_RESULTS,

				// Clst screens					
				CLST_PASSED,
				CLST_FAILED,
				CLST_LITHIUM_BATT,
				CLST_REAL_TIME_CLK,
				CLST_FC_GAIN,
				CLST_BREATH_TEMP,
				CLST_FUEL_CELL_TEMP,
				CLST_SOLENOID,
				CLST_FC_HEAT,
				CLST_OLED_DISPLAY,
				CLST_FLASH_MEMORY,
				CLST_BREATH_PRESS,
				CLST_KEYPAD,
				CLST_KEYPAD_LED,
				CLST_SPEAKER,
				CLST_VOLT_DIV,
				CLST_BREATH_PRESSURE_PART,
				CLST_BREATH_PRESSURE_TEMP,
				CLST_AMBIENT_PRESSURE_PART,
				CLST_AMBIENT_PRESSURE_TEMP,
				CLST_HUM_DETECT,
				NEXT_TEST,
				LOW_MMU_BATTERRY,
				IMG_NOT_ACCEPTED,
				CLST_FUEL_CELL_IMPEDANCE,
				DIAGNOSTIC_TEST,
				FIRMWARE_UPDATE,
				FIRMWARE_UPDATE_RESULTS,
				CLST_BELLOWS_LEAK,

				// From MMU Only
				STA_CLST_VERIFY_WELCOME_SCREEN,
				STA_APPOINTMENT_REMINDER,
				STA_BIST_VIEW_GUI_IMAGES,
				STA_WAIT_FOR_LOCATION,
				STA_INSTALL_VERIFICATION,
				STA_SAFE_DISCONNECT,
				//Invalid State ID
				STA_INVALID_STATE_ID,
				// Other callers' name for the alcohol test results state.
				LSA_ALCOHOL_TEST_RESULTS = BRIDEVEL_ALCOHOL_TEST_RESULTS,
			};

			/// <summary>
			/// Decoded from one byte into basicState. Values run implicitly from RESERVED at 0 to
			/// USER_INPUT at 10.
			/// </summary>
			public enum HandsetBasicState
			{
				RESERVED,
				POWER_DOWN,
				IDLE,
				WAIT_FOR_PUFF,
				CLEARING,
				WAIT_FOR_BLOW,
				BLOWING,
				ANALYZING,
				ABORT,
				DIAGNOSTIC,
				USER_INPUT
			};

			/// <summary>
			/// Each value is a position in the failures array, which GetFailureList relies on. The
			/// explicit values jump at SOLENOID (11), AMBIENT_PRESSURE (36) and RTU (50). As a
			/// result, positions 10, 34, 35 and 45 to 49 have no named member.
			/// </summary>
			public enum HandsetFailures
			{
				CLOCK = 0x00,
				CLOCK_CRYSTAL,
				BREATH_PRESSURE,
				BREATH_THERMISTOR,
				UNIT_CASE_THERMISTOR,
				FC_THERMISTOR,
				FC_HEATER,
				FC_CONTROL,
				LITHIUM_BATTERY,
				VDIV_CIRCUIT,
				SOLENOID = 0x0B,
				FLASH,
				FLASH_FORMAT,
				OUT_OF_EVT_LOG_FLASH,
				ALC_BASELINE,
				HANDSET_STATUS_BLOCK,
				HANDSET_OPTIONS_BLOCK,
				HANDSET_ENGINEERING_BLOCK,
				EVT_LOG_MASTER_BLOCK,
				EVENT_LOG_DATA_BLOCK,
				FACTORY_BLOCK,
				DATES_BLOCK,
				SERVICE_PROVIDER_BLOCK,
				USER_BLOCK,
				CALIBRATION_BLOCK,
				CALIBRATION_FC,
				RELAY_FW_VERSION,
				SD_CARD,
				SD_CARD_90_PERCENT_FULL,
				APPLICATION_CHECKSUM,
				BOOTLDR_SOFTWR_VERSION,
				GAIN_POT,
				CALIBRATION_NOT_VALIDATED,
				AMBIENT_PRESSURE = 0x24,
				MMU_OPTIONS_BLOCK,
				CAMERA_OPTIONS_BLOCK,
				INCOMPATIBLE_HARDWARE_REVISIONS,
				MMU_FW_VERSION,
				RELAY_FW_UPDATE,
				CAMERA_FW_UPDATE,
				MMU_FW_UPDATE,
				RTU_FW_UPDATE,

				// these must not be enum shifted due to mix of GUI code and old code being enum shifted
				RTU = 50,
				MMU,
				RELAY,
				CAMERA,
				/// <summary>
				/// Has the value 54, one past CAMERA at 53. It serves as the count of positions,
				/// not as a failure.
				/// </summary>
				FAILED_NUMBER_HANDSET_ORDINALS //new failures will be added before here.
			};

			/// <summary>
			/// Decodes the packet's block in one pass from offset 0. Each read starts where the
			/// previous read left the shared offset, so moving a line or changing a read's width
			/// shifts every field after it. Fields in layout groups that are not read are left
			/// unassigned, so they keep whatever values they held before the call.
			/// </summary>
			public virtual void ParseBlock(ref GenericPkt pkt)
			{
				int offset = 0;

				// Must come first, because the preamble supplies the layout number that the
				// conditional groups at the end test.
				preamble.Parse(ref pkt.block, ref offset);

				// The number of failure flags read equals the array's current length, so that
				// length is part of the wire layout.
				for (int i = 0; i < failures.Length; i++)
				{
					failures[i] = ParseBool(ref pkt.block, ref offset);
				}
				failurePresent = ParseBool(ref pkt.block, ref offset);
				testActive = ParseUInt32(ref pkt.block, ref offset);
				// Casts from a byte are not range-checked. An unknown byte is stored as an unnamed
				// enum value and no exception is thrown.
				state = (HandsetState)ParseByte(ref pkt.block, ref offset);
				basicState = (HandsetBasicState)ParseByte(ref pkt.block, ref offset);
				heaterState = (eHeaterState)ParseByte(ref pkt.block, ref offset);
				cellHeatLevel = (eCellHeatLevel)ParseByte(ref pkt.block, ref offset);
				clstStatus = (HandsetStatus.eClstStatus)ParseByte(ref pkt.block, ref offset);
				voltageIn = ParseFloat(ref pkt.block, ref offset);
				lithBattVoltage = ParseFloat(ref pkt.block, ref offset);
				hwRevision = ParseFloat(ref pkt.block, ref offset);
				fcCaseTemp = ParseFloat(ref pkt.block, ref offset);
				breathTemp = ParseFloat(ref pkt.block, ref offset);
				unitCaseTemp = ParseFloat(ref pkt.block, ref offset);
				cellTempSetPoint = ParseFloat(ref pkt.block, ref offset);
				pressureTemp = ParseFloat(ref pkt.block, ref offset);
				caseTemp = ParseInt32(ref pkt.block, ref offset);
				restriction = (eRestriction)ParseByte(ref pkt.block, ref offset);
				overrideActiveType = (Override)ParseByte(ref pkt.block, ref offset);
				numHighBacs = ParseByte(ref pkt.block, ref offset);
				numAborts = ParseByte(ref pkt.block, ref offset);
				numStartAttempts = ParseByte(ref pkt.block, ref offset);
				numLockouts = ParseByte(ref pkt.block, ref offset);
				numVio = ParseByte(ref pkt.block, ref offset);
				numVioFails = ParseByte(ref pkt.block, ref offset);
				numVio2ndAttempts = ParseByte(ref pkt.block, ref offset);
				numVioStart = ParseByte(ref pkt.block, ref offset);
				numVioStartRefused = ParseByte(ref pkt.block, ref offset);
				numVioStartFailed = ParseByte(ref pkt.block, ref offset);
				numVioRunningRetest = ParseByte(ref pkt.block, ref offset);
				numVioRrtRefused = ParseByte(ref pkt.block, ref offset);
				numVioRrtFailed = ParseByte(ref pkt.block, ref offset);
				numVioRrtEngineOff = ParseByte(ref pkt.block, ref offset);
				numVioHighBac = ParseByte(ref pkt.block, ref offset);
				numVioLockout = ParseByte(ref pkt.block, ref offset);
				numVioHsDisconnect = ParseByte(ref pkt.block, ref offset);
				numVioRelayDisconnect = ParseByte(ref pkt.block, ref offset);
				numVioCamDisconnect = ParseByte(ref pkt.block, ref offset);
				numVioArrivalTest = ParseByte(ref pkt.block, ref offset);
				numVioTimedFail = ParseByte(ref pkt.block, ref offset);
				numVioTimedHighBacFail = ParseByte(ref pkt.block, ref offset);
				whichLockoutPeriod = ParseByte(ref pkt.block, ref offset);
				bankedLockoutBits = ParseByte(ref pkt.block, ref offset);
				numRetestAttempts = ParseByte(ref pkt.block, ref offset);
				lockoutForRelaySerialMate = ParseBool(ref pkt.block, ref offset);
				lockoutForCamSerialMate = ParseBool(ref pkt.block, ref offset);
				lockoutForService = ParseBool(ref pkt.block, ref offset);
				lockoutForBypass = ParseBool(ref pkt.block, ref offset);
				lockoutForVio = ParseBool(ref pkt.block, ref offset);
				lockoutForEventLogFull = ParseBool(ref pkt.block, ref offset);
				lockoutForFailure = ParseBool(ref pkt.block, ref offset);
				lockoutTemporary = ParseBool(ref pkt.block, ref offset);
				drivingRestricted = ParseBool(ref pkt.block, ref offset);
				immobilized = ParseBool(ref pkt.block, ref offset);
				dstActive = ParseBool(ref pkt.block, ref offset);
				// The date and event objects read themselves from the same block and advance the
				// same offset, so each must already exist when this method runs.
				currentDateTime.Parse(ref pkt.block, ref offset);
				lastServiceDate.Parse(ref pkt.block, ref offset);
				maxAttemptsResetDate.Parse(ref pkt.block, ref offset);
				tempLockoutDate.Parse(ref pkt.block, ref offset);
				bypassEndDate.Parse(ref pkt.block, ref offset);
				lockoutForEventLogFullDate.Parse(ref pkt.block, ref offset);
				lockoutForFailureDate.Parse(ref pkt.block, ref offset);
				lockoutForBypassDate.Parse(ref pkt.block, ref offset);
				lockoutForVioDate.Parse(ref pkt.block, ref offset);
				lockoutForServiceDate.Parse(ref pkt.block, ref offset);
				lastEventFromRelay.Parse(ref pkt.block, ref offset);
				// A 16-bit value is read here and cast to Events, unlike the byte-sized enums
				// above.
				lastEventLogged = (Events)ParseUInt16(ref pkt.block, ref offset);
				fcBaseLatched = ParseFloat(ref pkt.block, ref offset);
				fcBasePhysical = ParseFloat(ref pkt.block, ref offset);
				testFinished = ParseBool(ref pkt.block, ref offset);
				calFinished = ParseBool(ref pkt.block, ref offset);
				brac = ParseFloat(ref pkt.block, ref offset);
				brac16 = ParseUInt16(ref pkt.block, ref offset);
				humLevel = ParseUInt32(ref pkt.block, ref offset);
				currentBreathPressure = ParseInt32(ref pkt.block, ref offset);
				currentAmbientPressure = ParseInt32(ref pkt.block, ref offset);
				initialDeviceFailure = (Events)ParseUInt16(ref pkt.block, ref offset);
				keypadStatus = ParseByte(ref pkt.block, ref offset);
				solenoidPulled = ParseBool(ref pkt.block, ref offset);
				commStatAddrMatch = ParseUInt32(ref pkt.block, ref offset);
				commStatErrorMagicNum = ParseUInt32(ref pkt.block, ref offset);
				commStatErrorPktType = ParseUInt32(ref pkt.block, ref offset);
				commStatMainCycleCount = ParseUInt32(ref pkt.block, ref offset);
				commStatTxPackets = ParseUInt32(ref pkt.block, ref offset);
				commStatErrorStx = ParseUInt32(ref pkt.block, ref offset);
				commStatErrorBlockLen = ParseUInt32(ref pkt.block, ref offset);
				commStatErrorEtx = ParseUInt32(ref pkt.block, ref offset);
				commStatErrorCrc = ParseUInt32(ref pkt.block, ref offset);
				commStatNumPacketsOk = ParseUInt32(ref pkt.block, ref offset);
				commStatErrorSrcDevice = ParseUInt32(ref pkt.block, ref offset);
				commStatErrorDestDevice = ParseUInt32(ref pkt.block, ref offset);
				commStatSizeofLastTx = ParseUInt32(ref pkt.block, ref offset);
				acsmTimer = ParseUInt32(ref pkt.block, ref offset);
				currentDynamicWarmPerSec = ParseUInt32(ref pkt.block, ref offset);
				battSaverCount = ParseByte(ref pkt.block, ref offset);
				firmwareReset = ParseBool(ref pkt.block, ref offset);
				fcGainSetting = ParseUInt16(ref pkt.block, ref offset);
				fcAlcRespIdx = ParseByte(ref pkt.block, ref offset);
				fcSensorValue = ParseUInt16(ref pkt.block, ref offset);
				seq = ParseByte(ref pkt.block, ref offset);
				inverseSeq = ParseByte(ref pkt.block, ref offset);
				blockRead = ParseByte(ref pkt.block, ref offset);
				numImages = ParseUInt16(ref pkt.block, ref offset);
				numEvents = ParseUInt32(ref pkt.block, ref offset);
				newEventForRelay.Parse(ref pkt.block, ref offset);
				ackEventForRelay.Parse(ref pkt.block, ref offset);
				newEventForCamera.Parse(ref pkt.block, ref offset);
				ackEventForCamera.Parse(ref pkt.block, ref offset);
				newHandsetOptionsRelay = ParseBool(ref pkt.block, ref offset);
				newHandsetOptionsCamera = ParseBool(ref pkt.block, ref offset);
				newCameraOptionsRelay = ParseBool(ref pkt.block, ref offset);
				newCameraOptionsCamera = ParseBool(ref pkt.block, ref offset);

                // Later layouts append fields; they never reorder earlier ones. There is no group
                // for layout 13, so a layout-13 block is read the same way as layout 12.
                if (preamble.layout >= 10)
				{
					numVtcStartAttempts = ParseByte(ref pkt.block, ref offset);
					numVtcRetestAttmpts = ParseByte(ref pkt.block, ref offset);
					numImages32 = ParseUInt32(ref pkt.block, ref offset);
				}
				if (preamble.layout >= 11)
				{
					numVioProgramTestFailed = ParseByte(ref pkt.block, ref offset);
					numVioProgramTestRefused = ParseByte(ref pkt.block, ref offset);
					numVioRandomTestFailed = ParseByte(ref pkt.block, ref offset);
					numVioRandomTestRefused = ParseByte(ref pkt.block, ref offset);
				}
				if (preamble.layout >= 12)
				{
					bootVersion = ParseUInt32(ref pkt.block, ref offset);
				}
				if (preamble.layout >= 14)
				{
					lastBlowTime = ParseUInt16(ref pkt.block, ref offset);
					pumpDetectionValuye = ParseUInt16(ref pkt.block, ref offset);
					btAppInitState = (HandsetStatus.BluetoothInitState)ParseByte(ref pkt.block, ref offset);
					cellAppConnected = ParseBool(ref pkt.block, ref offset);
					bluetoothVersion = ParseUInt16(ref pkt.block, ref offset);
					powerBoardVersion = ParseByte(ref pkt.block, ref offset);
					pamV2BatteryVolt = ParseFloat(ref pkt.block, ref offset);
					blowWaitTime = ParseUInt32(ref pkt.block, ref offset);
					numVioConsecutiveFails = ParseByte(ref pkt.block, ref offset);
					numConsecutiveFails = ParseByte(ref pkt.block, ref offset);
				}

				if (preamble.layout >= 15)
				{
					localDateTime.Parse(ref pkt.block, ref offset);
					numVtcArrivalAtempts = ParseByte(ref pkt.block, ref offset);
					numVioWarnRetest = ParseByte(ref pkt.block, ref offset);
					lastKnownRelayFirmwareVersion = ParseUInt16(ref pkt.block, ref offset);
					lastKnownCameraFirmwareVersion = ParseUInt16(ref pkt.block, ref offset);
					lastKnownRelaySerialNumber = ParseUInt32(ref pkt.block, ref offset);
					lastKnownCameraSerialNumber = ParseUInt32(ref pkt.block, ref offset);
				}
				if (preamble.layout >= 16)
				{
					cameraPhotoCount = ParseUInt32(ref pkt.block, ref offset);
					newEventForRtu.Parse(ref pkt.block, ref offset);
					ackEventForRtu.Parse(ref pkt.block, ref offset);
					lastKnownRtuFirmwareVersion = ParseUInt16(ref pkt.block, ref offset);
					lastKnownRtuSerialNumber = ParseUInt32(ref pkt.block, ref offset);

					// One byte carries three flags, from bit 0 upward. For example, 0x05 sets
					// newCameraOptionsRtu and bLockoutForRtuSerialMate and clears
					// newHandsetOptionsRtu.
					byte options = ParseByte(ref pkt.block, ref offset);
					newCameraOptionsRtu = (options & (1 << 0)) != 0;
					newHandsetOptionsRtu = (options & (1 << 1)) != 0;
					bLockoutForRtuSerialMate = (options & (1 << 2)) != 0;
				}
			}

			/// <summary>
			/// Builds a new list on each call, in ascending position order, from the flags left by
			/// the last ParseBlock. If no flag is set, the list is empty.
			/// </summary>
			public virtual List<HandsetFailures> GetFailureList()
			{
				List<HandsetFailures> failList = new List<HandsetFailures>();

				// The bound is the fixed count 54, not failures.Length, and each position i is
				// cast directly to the failure with number i. A set flag at an unnamed position,
				// such as 10, therefore shows up as a bare number.
				for (int i = 0; i < (int)HandsetFailures.FAILED_NUMBER_HANDSET_ORDINALS; i++)
				{
					if (failures[i] == true)
						failList.Add((HandsetFailures)i);
				}

				return failList;
			}

            /// <summary>
            /// Writes one "Name: value" line per public property of the runtime type, so a derived
            /// class also lists its own properties. Reflection does not promise declaration order,
            /// so the order of lines is whatever GetProperties returns.
            /// </summary>
            public override string ToString()
            {
                // The property list is fetched once per instance and reused on later calls.
                if(_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                StringBuilder sb = new StringBuilder();
                foreach(var pi in _PropertyInfos)
                {
                    // A null property value is printed as the text "(null)" instead of throwing.
                    object obj = pi.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(pi.Name + ": " + obj.ToString());
                    // String is excluded because it is itself enumerable and would otherwise be
                    // printed character by character.
                    if (obj is System.Collections.IEnumerable && pi.PropertyType != typeof(String))
                    {
                        int i = 0;
                        // Each element goes on its own line, numbered from 0. For example, a
                        // three-element bool array adds lines "0: …", "1: …" and "2: …" after its
                        // type-name line.
                        foreach (object item in obj as System.Collections.IEnumerable)
                            sb.AppendLine(i++ + ": " + item.ToString());
                    }
                }
                // A separator line closes each dump, so consecutive dumps can be told apart in a
                // log.
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
		}

		public partial class RelayStatus
		{
			/// <summary>
			/// These set the array sizes in the constructor: failures holds 13 flags and failures2
			/// holds 8.
			/// </summary>
			private const byte FAILED_NUMBER_RELAY_ORDINALS_1 = 0X0D;
			private const byte FAILED_NUMBER_RELAY_ORDINALS_2 = 0X08;

			public BlockPreamble preamble { get; set; }

			public InterlockState interlockState { get; set; }

			private System.Reflection.PropertyInfo[] _PropertyInfos;

			/// <summary>
			/// Communication counters, stored as uint.
			/// </summary>
			public uint statsAddrMatch { get; set; }
			public uint statsErrorMagicNumber { get; set; }
			public uint statsErrorPacketType { get; set; }
			public uint statsMainCycleCount { get; set; }
			public uint statsTxPackets { get; set; }
			public uint statsErrorStx { get; set; }
			public uint statsErrorBlockLength { get; set; }
			public uint statsErrorEtx { get; set; }
			public uint statsErrorCrc { get; set; }
			public uint statsNumPacketsOk { get; set; }
			public uint statsErrorSrcDeviceType { get; set; }
			public uint statsErrorDestDeviceType { get; set; }
			public uint statsSizeofLastTxPacket { get; set; }

			public DateTime250 currentDateTime { get; set; }

			public EngineRunCondition engineRunCondition { get; set; }
			public RelayState starterRelayState { get; set; }
			public RelayState hornRelayState { get; set; }
			public float carBatteryVoltage { get; set; }
			public float hwRevision { get; set; }
			public float lithBatteryVoltage { get; set; }
			public bool wakeButtonActive { get; set; }

			/// <summary>
			/// Created with 13 entries by the constructor.
			/// </summary>
			public bool[] failures { get; set; }
			public bool failurePresent { get; set; }

			public bool ignitionSwitch { get; set; }
			public float pcbTemp { get; set; }
			public bool requestHandsetOptions { get; set; }

			public Events lastEventLogged { get; set; }
			public Event lastEventFromHandset { get; set; }

			public uint tachFrequency { get; set; }
			public bool tachLevel { get; set; }
			public RelayPowerMode relayPowerMode { get; set; }

			public byte retestNumber { get; set; }
			public eClstStatus clstStatus { get; set; }

			public DateTime250 lockoutForEventLogFullDate { get; set; }
			public uint vtcTimer { get; set; }
			public uint handsetSerialNumber { get; set; }
			public uint cameraSerialNumber { get; set; }
			public bool cameraConnected { get; set; }
			public bool handsetConnected { get; set; }
			public bool requestCameraOptions { get; set; }

			public bool hornMonitorState { get; set; }
			public bool lightMonitorState { get; set; }
			public bool doorSwitchState { get; set; }

			public bool cameraPowerOn { get; set; }
			public bool handsetPowerOn { get; set; }
			public ushort numImages { get; set; }
			public uint numEvents { get; set; }
			public bool falseStartup { get; set; }
			public bool eventsToClear { get; set; }
			public Event newEventForHandset { get; set; }
			public Event ackEventForHandset { get; set; }
			public Event newEventForCamera { get; set; }
			public Event ackEventForCamera { get; set; }

			public RelayState lightRelayState { get; set; }

			public RelayState hearingImpairedState { get; set; }	// very early version

			public uint baseAddress { get; set; }
			public uint bootVersion { get; set; }
			// new for version 2.08
			public byte noAttemptsCounter { get; set; }
			public byte noAttemptsRefusalCounter { get; set; }
			public uint noAttemptsTimer { get; set; }
			public byte noAttemptsAbortCounter { get; set; }
			public uint retestTimer { get; set; }
			public uint vtcWaitTimer { get; set; }

			/// <summary>
			/// A second flag array, created with 8 entries by the constructor.
			/// </summary>
			public bool[] failures2 { get; set; }

			public ushort repeatedRecallEvent { get; set; }

			public uint toneTimer { get; set; }
			public uint hornTimer { get; set; }
			public uint violationTimer { get; set; }			// New Feb 2016
			public uint warnRetestTimer { get; set; }			// New March 2016
			public uint stallProtectTimer { get; set; }			// New March 2016
			public uint startupTimer { get; set; }				// New March 2016
			public RelayState hybridRelayState { get; set; }	// New March 2016
			public AccelerometerState accelerometerState { get; set; }	// New March 2016

			public short accelX { get; set; }
			public short accelY { get; set; }
			public short accelZ { get; set; }

			//new for 780_R2_CO1 Rtu (July 2018)
			public Event newEventForRtu { get; set; }
			public Event ackEventForRtu { get; set; }
			public uint rtuSerialNumber { get; set; }
			public bool rtuConnected { get; set; }

			/// <summary>
			/// Creates the preamble, both failure arrays, the two DateTime250 values and all seven
			/// Event members, so these are non-null from construction. No other property is set
			/// here, so the rest start at their default values.
			/// </summary>
			public RelayStatus()
			{
				preamble = new BlockPreamble();
				failures = new bool[FAILED_NUMBER_RELAY_ORDINALS_1];
				currentDateTime = new DateTime250();
				lockoutForEventLogFullDate = new DateTime250();
				lastEventFromHandset = new Event();
				newEventForHandset = new Event();
				ackEventForHandset = new Event();
				newEventForCamera = new Event();
				ackEventForCamera = new Event();
				failures2 = new bool[FAILED_NUMBER_RELAY_ORDINALS_2];
				newEventForRtu = new Event();
				ackEventForRtu = new Event();
			}
		}

    }
}
