/*
 * Decodes and holds status snapshots reported by two device kinds: a relay and an RTU.
 * RelayStatus.ParseBlock reads a packet's block from offset 0, starting with the preamble and then
 * each field in a fixed order, using the Protocol.Parse* helpers that all advance one offset
 * passed by ref. The preamble's layout number then decides which later field groups are present.
 * GetFailureList turns the two parsed failure flag arrays into RelayFailures values, and ToString
 * lists every public property through cached reflection. Both classes have copy constructors that
 * assign each member from another instance, and RtuStatus also has a constructor that allocates
 * its arrays and nested objects.
 */
using System.Collections;
using System.Collections.Generic;
using System;
using System.Reflection;
using System.Text;

namespace L250_DLL
{
    public partial class Protocol
    {
        #region RELAY_STATUS

        public partial class RelayStatus
        {
            /// <summary>
            /// Copies the relay snapshot member by member with plain assignment, so any member of
            /// reference type, such as an array, ends up shared with the source and a later write
            /// through one object is seen by the other. The reflection cache used by ToString is
            /// not assigned here. A member added to the class must also be added to this list, or
            /// copies silently keep its default.
            /// </summary>
            public RelayStatus(RelayStatus stat)
            {
                preamble = stat.preamble;
                interlockState = stat.interlockState;
                statsAddrMatch = stat.statsAddrMatch;
                statsErrorMagicNumber = stat.statsErrorMagicNumber;
                statsErrorPacketType = stat.statsErrorPacketType;
                statsMainCycleCount = stat.statsMainCycleCount;
                statsTxPackets = stat.statsTxPackets;
                statsErrorStx = stat.statsErrorStx;
                statsErrorBlockLength = stat.statsErrorBlockLength;
                statsErrorEtx = stat.statsErrorEtx;
                statsErrorCrc = stat.statsErrorCrc;
                statsNumPacketsOk = stat.statsNumPacketsOk;
                statsErrorSrcDeviceType = stat.statsErrorSrcDeviceType;
                statsErrorDestDeviceType = stat.statsErrorDestDeviceType;
                statsSizeofLastTxPacket = stat.statsSizeofLastTxPacket;
                currentDateTime = stat.currentDateTime;
                engineRunCondition = stat.engineRunCondition;
                starterRelayState = stat.starterRelayState;
                hornRelayState = stat.hornRelayState;
                carBatteryVoltage = stat.carBatteryVoltage;
                hwRevision = stat.hwRevision;
                lithBatteryVoltage = stat.lithBatteryVoltage;
                wakeButtonActive = stat.wakeButtonActive;
                failures = stat.failures;
                failurePresent = stat.failurePresent;
                ignitionSwitch = stat.ignitionSwitch;
                pcbTemp = stat.pcbTemp;
                requestHandsetOptions = stat.requestHandsetOptions;
                lastEventLogged = stat.lastEventLogged;
                lastEventFromHandset = stat.lastEventFromHandset;
                tachFrequency = stat.tachFrequency;
                tachLevel = stat.tachLevel;
                relayPowerMode = stat.relayPowerMode;
                retestNumber = stat.retestNumber;
                clstStatus = stat.clstStatus;
                lockoutForEventLogFullDate = stat.lockoutForEventLogFullDate;
                vtcTimer = stat.vtcTimer;
                handsetSerialNumber = stat.handsetSerialNumber;
                cameraSerialNumber = stat.cameraSerialNumber;
                cameraConnected = stat.cameraConnected;
                handsetConnected = stat.handsetConnected;
                requestCameraOptions = stat.requestCameraOptions;
                hornMonitorState = stat.hornMonitorState;
                lightMonitorState = stat.lightMonitorState;
                doorSwitchState = stat.doorSwitchState;
                cameraPowerOn = stat.cameraPowerOn;
                handsetPowerOn = stat.handsetPowerOn;
                numImages = stat.numImages;
                numEvents = stat.numEvents;
                falseStartup = stat.falseStartup;
                eventsToClear = stat.eventsToClear;
                newEventForHandset = stat.newEventForHandset;
                ackEventForHandset = stat.ackEventForHandset;
                newEventForCamera = stat.newEventForCamera;
                ackEventForCamera = stat.ackEventForCamera;
                lightRelayState = stat.lightRelayState;
                hearingImpairedState = stat.hearingImpairedState;
                baseAddress = stat.baseAddress;
                bootVersion = stat.bootVersion;
                noAttemptsCounter = stat.noAttemptsCounter;
                noAttemptsRefusalCounter = stat.noAttemptsRefusalCounter;
                noAttemptsTimer = stat.noAttemptsTimer;
                noAttemptsAbortCounter = stat.noAttemptsAbortCounter;
                retestTimer = stat.retestTimer;
                vtcWaitTimer = stat.vtcWaitTimer;
                failures2 = stat.failures2;
                repeatedRecallEvent = stat.repeatedRecallEvent;
                toneTimer = stat.toneTimer;
                hornTimer = stat.hornTimer;
                violationTimer = stat.violationTimer;
                warnRetestTimer = stat.warnRetestTimer;
                stallProtectTimer = stat.stallProtectTimer;
                startupTimer = stat.startupTimer;
                hybridRelayState = stat.hybridRelayState;
                accelerometerState = stat.accelerometerState;
                accelX = stat.accelX;
                accelY = stat.accelY;
                accelZ = stat.accelZ;
                newEventForRtu = stat.newEventForRtu;
                ackEventForRtu = stat.ackEventForRtu;
                rtuSerialNumber = stat.rtuSerialNumber;
                rtuConnected = stat.rtuConnected;
            }

            /// <summary>
            /// Fills this object from pkt.block in wire order. Each Protocol.Parse* call and each
            /// nested Parse reads at offset and moves it past the bytes it consumed, so the order
            /// of the statements is the byte layout: moving, removing or inserting a line shifts
            /// every field after it. The block must hold at least as many bytes as the reads for
            /// its layout consume.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
                // All fields are relative to the start of the block, so parsing always begins at 0
                // and the same offset is threaded through every read below.
                int offset = 0;

                // The preamble must come first, because its layout value is checked further down
                // to decide whether the newer field groups are in the block at all.
                preamble.Parse(ref pkt.block, ref offset);
                // A single byte is cast straight to the enum without a range check, so a code the
                // enum does not name still parses and simply has no member name.
                interlockState = (InterlockState)Protocol.ParseByte(ref pkt.block, ref offset);
                statsAddrMatch = Protocol.ParseUInt32(ref pkt.block, ref offset);
                statsErrorMagicNumber = Protocol.ParseUInt32(ref pkt.block, ref offset);
                statsErrorPacketType = Protocol.ParseUInt32(ref pkt.block, ref offset);
                statsMainCycleCount = Protocol.ParseUInt32(ref pkt.block, ref offset);
                statsTxPackets = Protocol.ParseUInt32(ref pkt.block, ref offset);
                statsErrorStx = Protocol.ParseUInt32(ref pkt.block, ref offset);
                statsErrorBlockLength = Protocol.ParseUInt32(ref pkt.block, ref offset);
                statsErrorEtx = Protocol.ParseUInt32(ref pkt.block, ref offset);
                statsErrorCrc = Protocol.ParseUInt32(ref pkt.block, ref offset);
                statsNumPacketsOk = Protocol.ParseUInt32(ref pkt.block, ref offset);
                statsErrorSrcDeviceType = Protocol.ParseUInt32(ref pkt.block, ref offset);
                statsErrorDestDeviceType = Protocol.ParseUInt32(ref pkt.block, ref offset);
                statsSizeofLastTxPacket = Protocol.ParseUInt32(ref pkt.block, ref offset);
                // The nested date-time value reads its own fields from the block and advances the
                // shared offset past them, just like the scalar helpers.
                currentDateTime.Parse(ref pkt.block, ref offset);
                engineRunCondition = (EngineRunCondition)Protocol.ParseByte(ref pkt.block, ref offset);
                starterRelayState = (RelayState)Protocol.ParseByte(ref pkt.block, ref offset);
                hornRelayState = (RelayState)Protocol.ParseByte(ref pkt.block, ref offset);
                carBatteryVoltage = Protocol.ParseFloat(ref pkt.block, ref offset);
                hwRevision = Protocol.ParseFloat(ref pkt.block, ref offset);
                lithBatteryVoltage = Protocol.ParseFloat(ref pkt.block, ref offset);
                wakeButtonActive = Protocol.ParseBool(ref pkt.block, ref offset);

                // The number of flags consumed equals failures.Length, so the array's length has
                // to match the count the device sends, or every later field is misaligned.
                // GetFailureList relies on at least 13 entries here.
                for (int i = 0; i < failures.Length; i++)
                    failures[i] = Protocol.ParseBool(ref pkt.block, ref offset);

                failurePresent = Protocol.ParseBool(ref pkt.block, ref offset);
                ignitionSwitch = Protocol.ParseBool(ref pkt.block, ref offset);
                pcbTemp = Protocol.ParseFloat(ref pkt.block, ref offset);
                requestHandsetOptions = Protocol.ParseBool(ref pkt.block, ref offset);
                // Event codes travel as 16-bit values and are cast to Events without validation.
                lastEventLogged = (Events)Protocol.ParseUInt16(ref pkt.block, ref offset);
                lastEventFromHandset.Parse(ref pkt.block, ref offset);
                tachFrequency = Protocol.ParseUInt32(ref pkt.block, ref offset);
                tachLevel = Protocol.ParseBool(ref pkt.block, ref offset);
                relayPowerMode = (RelayPowerMode)Protocol.ParseByte(ref pkt.block, ref offset);
                retestNumber = Protocol.ParseByte(ref pkt.block, ref offset);
                clstStatus = (eClstStatus)Protocol.ParseByte(ref pkt.block, ref offset);
                lockoutForEventLogFullDate.Parse(ref pkt.block, ref offset);
                vtcTimer = Protocol.ParseUInt32(ref pkt.block, ref offset);
                handsetSerialNumber = Protocol.ParseUInt32(ref pkt.block, ref offset);
                cameraSerialNumber = Protocol.ParseUInt32(ref pkt.block, ref offset);
                cameraConnected = Protocol.ParseBool(ref pkt.block, ref offset);
                handsetConnected = Protocol.ParseBool(ref pkt.block, ref offset);
                requestCameraOptions = Protocol.ParseBool(ref pkt.block, ref offset);
                hornMonitorState = Protocol.ParseBool(ref pkt.block, ref offset);
                lightMonitorState = Protocol.ParseBool(ref pkt.block, ref offset);
                doorSwitchState = Protocol.ParseBool(ref pkt.block, ref offset);
                cameraPowerOn = Protocol.ParseBool(ref pkt.block, ref offset);
                handsetPowerOn = Protocol.ParseBool(ref pkt.block, ref offset);
                numImages = Protocol.ParseUInt16(ref pkt.block, ref offset);
                numEvents = Protocol.ParseUInt32(ref pkt.block, ref offset);
                falseStartup = Protocol.ParseBool(ref pkt.block, ref offset);
                eventsToClear = Protocol.ParseBool(ref pkt.block, ref offset);
                newEventForHandset.Parse(ref pkt.block, ref offset);
                ackEventForHandset.Parse(ref pkt.block, ref offset);
                newEventForCamera.Parse(ref pkt.block, ref offset);
                ackEventForCamera.Parse(ref pkt.block, ref offset);

                // Each layout check below reads only the group of fields introduced at that
                // layout. For example, a block with layout 9 is read through bootVersion and stops
                // there. The fields of the skipped groups are not reset, so they keep whatever
                // they held before this call.
                if (preamble.layout >= 7)
                {
                    lightRelayState = (RelayState)Protocol.ParseByte(ref pkt.block, ref offset);
                    hearingImpairedState = (RelayState)Protocol.ParseByte(ref pkt.block, ref offset);
                }

                // From layout 8 the block carries a 32-bit base address after the two relay states
                // of layout 7.
                if (preamble.layout >= 8)
                    baseAddress = Protocol.ParseUInt32(ref pkt.block, ref offset);

                if (preamble.layout >= 9)
                    bootVersion = Protocol.ParseUInt32(ref pkt.block, ref offset);

                // Layout 10 adds the no-attempts counters and timer plus the retest timer, read as
                // byte, byte, UInt32, byte, UInt32 in this exact order.
                if (preamble.layout >= 10)
                {
                    noAttemptsCounter = Protocol.ParseByte(ref pkt.block, ref offset);
                    noAttemptsRefusalCounter = Protocol.ParseByte(ref pkt.block, ref offset);
                    noAttemptsTimer = Protocol.ParseUInt32(ref pkt.block, ref offset);
                    noAttemptsAbortCounter = Protocol.ParseByte(ref pkt.block, ref offset);
                    retestTimer = Protocol.ParseUInt32(ref pkt.block, ref offset);
                }

                if (preamble.layout >= 11)
                    vtcWaitTimer = Protocol.ParseUInt32(ref pkt.block, ref offset);

                // Layout 12 adds the second failure flag array, whose length sets how many flags
                // are read, followed by a 16-bit value and six 32-bit timers.
                if (preamble.layout >= 12)
                {
                    for (int i = 0; i < failures2.Length; i++)
                        failures2[i] = Protocol.ParseBool(ref pkt.block, ref offset);

                    repeatedRecallEvent = Protocol.ParseUInt16(ref pkt.block, ref offset);
                    toneTimer = Protocol.ParseUInt32(ref pkt.block, ref offset);
                    hornTimer = Protocol.ParseUInt32(ref pkt.block, ref offset);
                    violationTimer = Protocol.ParseUInt32(ref pkt.block, ref offset);
                    warnRetestTimer = Protocol.ParseUInt32(ref pkt.block, ref offset);
                    stallProtectTimer = Protocol.ParseUInt32(ref pkt.block, ref offset);
                    startupTimer = Protocol.ParseUInt32(ref pkt.block, ref offset);
                }

                // Layout 13 adds the hybrid relay and accelerometer states, three signed 16-bit
                // acceleration axes, the RTU event pair, the RTU serial number and its connection
                // flag.
                if (preamble.layout >= 13)
                {
                    hybridRelayState = (RelayState)Protocol.ParseByte(ref pkt.block, ref offset);
                    accelerometerState = (AccelerometerState)Protocol.ParseByte(ref pkt.block, ref offset);
                    accelX = Protocol.ParseInt16(ref pkt.block, ref offset);
                    accelY = Protocol.ParseInt16(ref pkt.block, ref offset);
                    accelZ = Protocol.ParseInt16(ref pkt.block, ref offset);
                    newEventForRtu.Parse(ref pkt.block, ref offset);
                    ackEventForRtu.Parse(ref pkt.block, ref offset);
                    rtuSerialNumber = Protocol.ParseUInt32(ref pkt.block, ref offset);
                    rtuConnected = Protocol.ParseBool(ref pkt.block, ref offset);
                }
            }

            /// <summary>
            /// Builds the list of active failures from both flag arrays. A flag's position selects
            /// the RelayFailures value, so an empty list means no flag is set. Because failures2 is
            /// read only for layout 12 and above, with older layouts its flags are whatever the
            /// array held before.
            /// </summary>
            public List<RelayFailures> GetFailureList()
            {
                List<RelayFailures> failureList = new List<RelayFailures>();

                // The first 13 flags map one to one onto RelayFailures 0 to 12. For example,
                // failures[4] set adds FAILED_ORD_RELAY_LITHIUM_BATTERY. The bound is fixed, not
                // failures.Length, so the array needs at least 13 entries.
                for (int i = 0; i < 13; i++)
                {
                    if (failures[i])
                        failureList.Add((RelayFailures)i);
                }

                // The second array continues the numbering at 13 and covers 8 flags, values 13 to
                // 20. It needs at least 8 entries, since the bound is fixed here too.
                for (int i = 0; i < 8; i++)
                {
                    // Offset by 13 so failures2[1] becomes (RelayFailures)14,
                    // FAILED_ORD_RELAY_ACCELEROMETER, and failures2[0] becomes 13,
                    // FAILED_ORD_RELAY_REPEATING_EVENT.
                    if (failures2[i])
                        failureList.Add((RelayFailures)(i + 13));
                }

                return failureList;
            }

            /// <summary>
            /// Produces a multi-line dump of every public property, one "name: value" line each,
            /// plus one indexed line per element for collection values, ending with a dashed
            /// separator line.
            /// </summary>
            public override string ToString()
            {
                // The property list is fetched through reflection only on the first call and
                // reused afterwards, because the set of properties of the type does not change
                // between calls.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                StringBuilder sb = new StringBuilder();

                foreach (PropertyInfo info in _PropertyInfos)
                {
                    // A null property value is printed as "(null)", so the ToString call below
                    // always has an object to work on.
                    object value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    // Strings are excluded because they are enumerable as characters and would
                    // otherwise be listed one character per line. An array prints its type name on
                    // the line above, for example "System.Boolean[]", and its elements follow as
                    // "0: False", "1: True" and so on.
                    if (value is IEnumerable && info.PropertyType != typeof(string))
                    {
                        int index = 0;
                        foreach (object item in (IEnumerable)value)
                        {
                            sb.AppendLine((index++).ToString() + ": " + item.ToString());
                        }
                    }
                }

                // The dashed line separates consecutive dumps when several snapshots are written
                // to the same log.
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }

            /// <summary>
            /// Accelerometer state codes as parsed from one byte in layout 13 and above, numbered
            /// from 0 in declaration order, so INITIALIZE is 0 and OFF is 4.
            /// </summary>
            public enum AccelerometerState
            {
                INITIALIZE = 0,
                RUNNING,
                FAULT,
                LOW_POWER,
                OFF
            }

            /// <summary>
            /// The non-zero members are distinct powers of two, so a byte with several bits set is
            /// a combination. For example, 0x05 is ENGINE_ON_VOLT together with
            /// ENGINE_ON_ALTERNATOR. The enum has no Flags attribute, so such a value prints as the
            /// plain number 5 rather than as member names.
            /// </summary>
            public enum EngineRunCondition
            {
                ENGINE_OFF = 0,
                ENGINE_ON_VOLT = 0x01,
                ENGINE_ON_TACH_SIGNAL = 0x02,
                ENGINE_ON_ALTERNATOR = 0x04,
                ENGINE_ON_VOLT_RISE = 0x08
            }

            /// <summary>
            /// Relay power mode codes parsed from one byte, numbered 0 to 4 in declaration order,
            /// so reordering the members changes how received values decode.
            /// </summary>
            public enum RelayPowerMode
            {
                BATT_BACKUP = 0,
                POWER_SAVER,
                RUN,
                BIST,
                PTT
            }

            /// <summary>
            /// Each member's number is the position of its flag: 0 to 12 come from the first
            /// failure array and 13 to 20 from the second, as GetFailureList maps them. The
            /// numbering is implicit, so inserting a member shifts every later mapping.
            /// </summary>
            public enum RelayFailures
            {
                FAILED_ORD_RELAY_CLOCK_CRYSTAL = 0,			// "RLY Crystal Fail"
                FAILED_ORD_RELAY_EVENT_LOG_FULL,				// "RLY E-Log Full"
                FAILED_ORD_RELAY_EVENT_LOG_FLASH_PART,		// "RLY FL0x Fail"
                FAILED_ORD_RELAY_RT_CLOCK_PART,				// "RLY Clk Fail"
                FAILED_ORD_RELAY_LITHIUM_BATTERY,			// "RLY Li Bat Fail"
                FAILED_ORD_RELAY_FACTORY_BLOCK,				// "RLY Fact Fail"
                FAILED_ORD_RELAY_FLASH,						// "RLY Flash Fail"
                FAILED_ORD_RELAY_EVT_LOG_MASTER_BLOCK,		// "RLY Log Fail"
                FAILED_ORD_RELAY_HS_OPTIONS_BLOCK,			// "RLY HSO Fail"
                FAILED_ORD_RELAY_DATES_BLOCK,				// "RLY Dates Fail"
                FAILED_ORD_RELAY_CAMERA_PWR,				// "RLY Cam Pwr Fail"
                FAILED_ORD_RELAY_HANDSET_PWR,				// "RLY HS Pwr Fail"
                FAILED_ORD_RELAY_PCB_THERMISTOR,			// "RLY PCB Th Fail"
                FAILED_ORD_RELAY_REPEATING_EVENT,			// "RDT Repeat Event"
                FAILED_ORD_RELAY_ACCELEROMETER,  // "ACCELF"
                FAILED_ORD_RELAY_VDIV,
                FAILED_ORD_RELAY_UNUSED_3,
                FAILED_ORD_RELAY_UNUSED_4,
                FAILED_ORD_RELAY_UNUSED_5,
                FAILED_ORD_RELAY_UNUSED_6,
                FAILED_ORD_RELAY_UNUSED_7,

                /// <summary>
                /// Equals 21, the count of the ordinals above it. GetFailureList never produces it.
                /// </summary>
                FAILED_NUMBER_RELAY_ORDINALS_MAX			// "RLY ORD Max",
            }

            /// <summary>
            /// CLST status codes parsed from one byte, numbered 0 to 3 in declaration order.
            /// </summary>
            public enum eClstStatus
            {
                NOP = 0,    // No Pass command received at this time, no status to report
                RUNNING,    // In the middle of a test - ALSO means that the CLST command has been recognized and loaded, but hasn't started yet.
                PASSED,     // Last test passed. Report this after loading the code - AFTER displaying the serial number if appropriate
                FAILED      // Last test failed - only set if "display_error_and_stop" is called!
            }

            //*************************************************************************************** 
            //  enum ignition_interlock_state_machine_t 
            //*************************************************************************************** 
            public enum InterlockState
            {
                /// <summary>
                /// Numbered implicitly from OFF = 0 through PRO_INTERLOCK_WAIT_FOR_PHOTO = 27. The
                /// parsed byte is cast directly to this enum, so the position of each member is its
                /// wire code. Only the diagnostic test state is pinned, at 250, so it is unaffected
                /// by members added before it.
                /// </summary>
                OFF = 0,
                INIT_STANDBY,
                RUN_WAIT_FOR_ENGINE,
                RUN_ENGINE_RUNNING,
                RUN_RETESTING,
                RUN_RETEST_FAILED,
                RUN_RETEST_REFUSED,
                RUN_STALL_PROTECT,
                RUN_UNAUTHORIZED_STARTUP,
                RUN_STARTUP_VIOLATION,
                RUN_RETEST_STALL_PROTECT,
                RUN_RETEST_STALL_PROTECT_TONE_SANCTION,
                RUN_RETEST_STALL_PROTECT_HORN_SANCTION,
                RUN_RETEST_TONE_SANCTION,
                RUN_RETEST_HORN_SANCTION,
                STARTUP_TONE_SANCTION,
                STARTUP_HORN_SANCTION,
                RUN_ARRIVAL_TEST,
                RUN_ARRIVAL_TONE_SANCTION,
                RUN_ARRIVAL_HORN_SANCTION,
                RUN_ARRIVAL_REFUSED,
                RUN_ENGINE_RUNNING_VIOLATED,

                RUN_WAIT_FOR_PICTURE,

                PRO_INTERLOCK_RUN_RETEST_VTC,
                PRO_INTERLOCK_RUN_RETEST_STALL_PROTECT_WAIT_VTC,
                PRO_INTERLOCK_RUN_RETEST_STALL_PROTECT_RETEST_VTC,
                PRO_INTERLOCK_RUN_RETEST_STALL_PROTECT_WAIT_FOR_RESTART,
                PRO_INTERLOCK_WAIT_FOR_PHOTO,
                PRO_INTERLOCK_DIAGNOSTIC_TEST = 250
            }

            /// <summary>
            /// Relay position codes parsed from one byte and shared by the starter, horn, light,
            /// hearing-impaired and hybrid relay states.
            /// </summary>
            public enum RelayState
            {
                OPEN = 0,                       // Relay should always be in open position
                CLOSED,                         // Relay should always be in closed position
                TOGGLE                          // Relay should alternate inputs while in CLTST mode
            }
        }
        #endregion RELAY_STATUS

        #region RTU_STATUS

        public partial class RtuStatus
        {
            /// <summary>
            /// Maximum lengths for the cell ICCID, IMEI and firmware version text, in characters.
            /// </summary>
            private const int CELL_ICCID_MAX_LENGTH = 22;
            private const int CELL_IMEI_MAX_LENGTH = 16;
            private const int CELL_VERSION_MAX_LENGTH = 16;

            /// <summary>
            /// Private, so it is not among the public properties that reflection returns and never
            /// shows up in a property dump of this object.
            /// </summary>
            private PropertyInfo[] _PropertyInfos;

            /// <summary>
            /// Public auto-properties rather than fields, so reflection over the public properties
            /// can find and print each of them.
            /// </summary>
            public BlockPreamble preamble { get; set; }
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
            /// <summary>
            /// Sixteen flags once the default constructor has run. Their meaning for an RTU is not
            /// given by RelayFailures, which describes the relay's flags.
            /// </summary>
            public bool[] failures { get; set; }
            public bool failurePresent { get; set; }
            public uint bootVersion { get; set; }
            public eHwIdentifier hwIdentifier { get; set; }
            public uint baseAddress { get; set; }
            public eClstStatus clstStatus { get; set; }
            public uint handsetSerial { get; set; }
            public uint relaySerial { get; set; }
            public uint cameraSerial { get; set; }
            public DateTime250 currentDateTime { get; set; }
            public DateTime250 localDateTime { get; set; }
            public bool dstActive { get; set; }
            public eClientState clientState { get; set; }
            public eClientStatus clientStatus { get; set; }
            /// <summary>
            /// Four bytes once the default constructor has run.
            /// </summary>
            public byte[] ipAddress { get; set; }
            public eCellState cellState { get; set; }
            public eCellStatus cellStatus { get; set; }
            public eCellMode cellMode { get; set; }
            public eGpsState gpsState { get; set; }
            public eGpsAssist gpsAssist { get; set; }
            public GpsData gpsData { get; set; }
            public byte cellSignal { get; set; }
            public ushort wdmsFailCount { get; set; }
            public ushort lowCellSignalCount { get; set; }
            /// <summary>
            /// These three strings are not set by the default constructor and stay null until
            /// assigned.
            /// </summary>
            public string iccid { get; set; }
            public string imei { get; set; }
            public string cellFirmwareVersion { get; set; }
            public Event lastEventSaved { get; set; }
            public uint currentReferenceNumber { get; set; }
            public Event newEventForHandset { get; set; }
            public Event ackEventForHandset { get; set; }
            public Event newEventForRelay { get; set; }
            public Event ackEventForRelay { get; set; }
            public Event newEventForCamera { get; set; }
            public Event ackEventForCamera { get; set; }
            public uint numEvents { get; set; }
            public uint numImages { get; set; }
            public float cpuTemperature { get; set; }
            public float systemVoltage { get; set; }
            public bool requestCameraOptions { get; set; }
            public bool greenLed1State { get; set; }
            public bool yellowLed1State { get; set; }
            public bool greenLed2State { get; set; }
            public bool yellowLed2State { get; set; }
            public bool audioPlaying { get; set; }
            public bool ampPowerEnabled { get; set; }
            public bool cellPowerMonitor { get; set; }
            public bool wdmsDisabled { get; set; }
            public bool busTrafficDisabled { get; set; }
            public bool cellSoftwareReady { get; set; }
            public bool handsetConnected { get; set; }
            public bool readyForPowerDown { get; set; }
            public bool requestHandsetOptions { get; set; }
            public bool cameraConnected { get; set; }
            public byte certMode { get; set; }
            public ushort hwRevisionAdc { get; set; }

            /// <summary>
            /// Allocates every array and nested object so a fresh snapshot has no null members
            /// except the three string properties. Arrays start all false or zero and the scalars
            /// start at their defaults.
            /// </summary>
            public RtuStatus()
            {
                preamble = new BlockPreamble();
                // The failure array is fixed at 16 entries here.
                failures = new bool[16];
                ipAddress = new byte[4];
                currentDateTime = new DateTime250();
                localDateTime = new DateTime250();
                gpsData = new GpsData();
                lastEventSaved = new Event();
                newEventForHandset = new Event();
                ackEventForHandset = new Event();
                newEventForRelay = new Event();
                ackEventForRelay = new Event();
                newEventForCamera = new Event();
                ackEventForCamera = new Event();
            }

            /// <summary>
            /// Copies the RTU snapshot by plain assignment. The failures and ipAddress arrays are
            /// therefore shared with the source, so writing an element through either object
            /// changes both. The strings are shared too, which is harmless because strings cannot
            /// be modified. The private reflection cache is not copied and starts unset in the new
            /// object.
            /// </summary>
            public RtuStatus(RtuStatus stat)
            {
                preamble = stat.preamble;
                statsAddrMatch = stat.statsAddrMatch;
                statsErrorMagicNumber = stat.statsErrorMagicNumber;
                statsErrorPacketType = stat.statsErrorPacketType;
                statsMainCycleCount = stat.statsMainCycleCount;
                statsTxPackets = stat.statsTxPackets;
                statsErrorStx = stat.statsErrorStx;
                statsErrorBlockLength = stat.statsErrorBlockLength;
                statsErrorEtx = stat.statsErrorEtx;
                statsErrorCrc = stat.statsErrorCrc;
                statsNumPacketsOk = stat.statsNumPacketsOk;
                statsErrorSrcDeviceType = stat.statsErrorSrcDeviceType;
                statsErrorDestDeviceType = stat.statsErrorDestDeviceType;
                statsSizeofLastTxPacket = stat.statsSizeofLastTxPacket;
                // Shares the source's array rather than cloning it.
                failures = stat.failures;
                failurePresent = stat.failurePresent;
                bootVersion = stat.bootVersion;
                hwIdentifier = stat.hwIdentifier;
                baseAddress = stat.baseAddress;
                clstStatus = stat.clstStatus;
                handsetSerial = stat.handsetSerial;
                relaySerial = stat.relaySerial;
                cameraSerial = stat.cameraSerial;
                currentDateTime = stat.currentDateTime;
                localDateTime = stat.localDateTime;
                dstActive = stat.dstActive;
                clientState = stat.clientState;
                clientStatus = stat.clientStatus;
                // Also shares the same four-byte array as the source.
                ipAddress = stat.ipAddress;
                cellState = stat.cellState;
                cellStatus = stat.cellStatus;
                cellMode = stat.cellMode;
                gpsState = stat.gpsState;
                gpsAssist = stat.gpsAssist;
                gpsData = stat.gpsData;
                cellSignal = stat.cellSignal;
                wdmsFailCount = stat.wdmsFailCount;
                lowCellSignalCount = stat.lowCellSignalCount;
                iccid = stat.iccid;
                imei = stat.imei;
                cellFirmwareVersion = stat.cellFirmwareVersion;
                lastEventSaved = stat.lastEventSaved;
                currentReferenceNumber = stat.currentReferenceNumber;
                newEventForHandset = stat.newEventForHandset;
                ackEventForHandset = stat.ackEventForHandset;
                newEventForRelay = stat.newEventForRelay;
                ackEventForRelay = stat.ackEventForRelay;
                newEventForCamera = stat.newEventForCamera;
                ackEventForCamera = stat.ackEventForCamera;
                numEvents = stat.numEvents;
                numImages = stat.numImages;
                cpuTemperature = stat.cpuTemperature;
                systemVoltage = stat.systemVoltage;
                requestCameraOptions = stat.requestCameraOptions;
                greenLed1State = stat.greenLed1State;
                yellowLed1State = stat.yellowLed1State;
                greenLed2State = stat.greenLed2State;
                yellowLed2State = stat.yellowLed2State;
                audioPlaying = stat.audioPlaying;
                ampPowerEnabled = stat.ampPowerEnabled;
                cellPowerMonitor = stat.cellPowerMonitor;
                wdmsDisabled = stat.wdmsDisabled;
                busTrafficDisabled = stat.busTrafficDisabled;
                cellSoftwareReady = stat.cellSoftwareReady;
                handsetConnected = stat.handsetConnected;
                readyForPowerDown = stat.readyForPowerDown;
                requestHandsetOptions = stat.requestHandsetOptions;
                cameraConnected = stat.cameraConnected;
                certMode = stat.certMode;
                hwRevisionAdc = stat.hwRevisionAdc;
            }
        }
        #endregion RTU_STATUS
    }
}
