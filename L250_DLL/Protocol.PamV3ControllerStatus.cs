/*
 * Holds one decoded controller status snapshot and fills it from a received packet. ParseBlock
 * walks the packet's block bytes with one shared cursor, reading the preamble and then each
 * section in a fixed order, so the statement order in that method is the wire layout. The default
 * constructor must run first because it allocates the arrays and nested objects that ParseBlock
 * fills in place, and the array lengths it sets decide how many elements are read. GetFailureList
 * and the three string getters interpret the parsed arrays, and ToString dumps the public
 * properties by reflection. PamV3SamplerStatus at the end only prepares a handset status object's
 * preamble, failure flags and nested date and event objects.
 */
namespace L250_DLL
{
    using System.Collections.Generic;
    using System.Reflection;
    using System.Text;

    public partial class Protocol
    {
        public partial class PamV3ControllerStatus
        {
            /// <summary>
            /// Result of a program or random test. Members are numbered 0 to 3 by position, and
            /// ParseBlock casts a raw byte into this type, so a byte of 2 reads as PASSED.
            /// </summary>
            public enum BracTestStatus
            {
                UNDEFINED,
                FAILED,
                PASSED,
                REFUSED,
            }
            /// <summary>
            /// Cast from one byte in ParseBlock. CERT_MODE_OFF is pinned to 0 and the rest follow
            /// by position, so 3 is CERT_MODE_ACTIVE.
            /// </summary>
            public enum CellCertMode
            {
                CERT_MODE_OFF = 0,
                CERT_MODE_IDLE,
                CERT_MODE_STANDBY,
                CERT_MODE_ACTIVE,
            };
            /// <summary>
            /// Positional numbering from 0 to 7, e.g. 3 is CHARGER_ADAPTER_3A. The chargerType
            /// property below holds the raw byte rather than this type, so a caller casts the byte
            /// to get a member name.
            /// </summary>
            public enum ChargerType
            {
                CHARGER_NO_INPUT = 0,
                CHARGER_USB_SDP,
                CHARGER_USB_CDP,
                CHARGER_ADAPTER_3A,
                CHARGER_POORSRC,
                CHARGER_UNKNOWN_500,
                CHARGER_NONSTD_1_2_4A,
                CHARGER_OTG
            };
            /// <summary>
            /// Explicit values 0 through 22 run without gaps and then jump to DIAGNOSTIC_TEST at
            /// 250. Any value from 23 to 249 cast into this type has no name and prints as its
            /// number.
            /// </summary>
            public enum InterlockState : int
            {
                OFF = 0,
                INIT_STANDBY = 1,
                RUN_WAIT_FOR_ENGINE = 2,
                RUN_ENGINE_RUNNING = 3,
                RUN_RETESTING = 4,
                RUN_RETEST_FAILED = 5,
                RUN_RETEST_REFUSED = 6,
                RUN_STALL_PROTECT = 7,
                RUN_UNAUTHORIZED_STARTUP = 8,
                RUN_STARTUP_VIOLATION = 9,
                RUN_RETEST_STALL_PROTECT = 10,
                RUN_RETEST_STALL_PROTECT_TONE_SANCTION = 11,
                RUN_RETEST_STALL_PROTECT_HORN_SANCTION = 12,
                RUN_RETEST_TONE_SANCTION = 13,
                RUN_RETEST_HORN_SANCTION = 14,
                STARTUP_TONE_SANCTION = 15,
                STARTUP_HORN_SANCTION = 16,
                RUN_ARRIVAL_TEST = 17,
                RUN_ARRIVAL_TONE_SANCTION = 18,
                RUN_ARRIVAL_HORN_SANCTION = 19,
                RUN_ARRIVAL_REFUSED = 20,
                RUN_ENGINE_RUNNING_VIOLATED = 21,
                RUN_WAIT_FOR_PICTURE = 22,
                
                DIAGNOSTIC_TEST = 250,
            };
            public enum LedState : int
            {
                OFF = 0,
                ON = 1,
            };
            /// <summary>
            /// Members from I2C to DATES_BLOCK are indices 0 to 17 into the failures array.
            /// FAILED_NUMBER_MMU_ORDINALS is not a failure but the array length, so indices 18 to
            /// 24 exist in the array and are read from the packet, yet have no name here.
            /// </summary>
            public enum MmuFailures : int
            {
                I2C = 0,
                RTC = 1,
                RTC_BATT = 2,
                CHARGER = 3,
                FACTORY_BLOCK = 4,
                SD_FAILURE = 5,
                IMAGER = 6,
                HS_POWER = 7,
                MAX_CONNECTION_FAILS = 8,
                SD_NINETY_PCT_FULL = 9,
                SD_FULL = 10,
                STATUS_BLOCK = 11,
                UNUSED2 = 12,
                OPTIONS_BLOCK = 13,
                CELL_COM = 14,
                HSE = 15,
                LSE = 16,
                DATES_BLOCK = 17,
                /// <summary>
                /// Used as a count by the constructor and GetFailureList. Changing it changes how
                /// many failure flags ParseBlock reads, which shifts every field after them in the
                /// packet.
                /// </summary>
                FAILED_NUMBER_MMU_ORDINALS = 25,
            };
            public enum eCellMode : int
            {
                COMMAND = 0,
                DATA = 1,
            };
            public enum eCellState : int
            {
                OFF = 0,
                POWER_UP = 1,
                INIT = 2,
                ENABLE_GPS = 3,
                WAIT_FOR_GPS = 4,
                NETWORK_REG = 5,
                CONNECT = 6,
                CONNECTED = 7,
                GPS_ONLY_MODE = 8,
                COMPLETE = 9,
                FAILED = 10,
            };
            public enum eCellStatus : int
            {
                OFF = 0,
                ON = 1,
                UNINITIALIZED = 2,
                INITIALIZED = 3,
                RESPONDING = 4,
                NOT_RESPONDING = 5,
                REGISTERED = 6,
                CONNECTED = 7,
            };
            public enum eChargeStatus : int
            {
                NOT_CHARGING = 0,
                TRICKLE_CHARGE = 1,
                PRE_CHARGE = 2,
                FAST_CHARGE = 3,
                TAPER_CHARGE = 4,
                TOP_OFF_TIMER_CHARGE = 5,
                CHARGE_DONE = 6,
                /// <summary>
                /// 255 is the largest byte value, kept apart from the charge phases 0 to 6.
                /// </summary>
                CHARGE_FAILED_READ = 255,
            };
            public enum eClientState : int
            {
                POWER_OFF = 0,
                OFF = 1,
                CELL_INITIALIZE = 2,
                GET_MEID = 3,
                NETWORK_REGISTRATION = 4,
                ENABLE_GPS = 5,
                GET_SIGNAL_STRENGTH = 6,
                GET_LOCATION = 7,
                CONNECT = 8,
                SEND_STATUS = 9,
                WAIT_FOR_STATUS_ACK = 10,
                SEND_UNSENT_ITEMS = 11,
                SEND_EVENT = 12,
                WAIT_FOR_EVENT_ACK = 13,
                SEND_IMAGE = 14,
                SEND_IMAGE_DATA = 15,
                WAIT_FOR_IMAGE_DATA_ACK = 16,
                ENTER_COMMAND_MODE_WAIT = 17,
                FAILED = 18,
                PREPARE_TO_POWER_DOWN = 19,
                WAIT_FOR_FIX = 20,
                WAIT_FOR_CELLULAR = 21,
                WAIT = 22,
                FAILED_TO_CONNECT = 23,
            };
            public enum eClientStatus : int
            {
                UNINITIALIZED = 0,
                CONNECTED = 1,
            };
            public enum eClstStatus : int
            {
                NOP = 0,
                RUNNING = 1,
                PASSED = 2,
                FAILED = 3,
            };
            public enum eGpsAssist : int
            {
                OFF = 0,
                ON = 1,
            };
            public enum eGpsState : int
            {
                OFF = 0,
                POWER_UP = 1,
                INIT = 2,
                RUNNING = 3,
                FAILED = 4,
                COMPLETE = 5,
            };
            /// <summary>
            /// Positional, rev A is 0 through rev D is 3. ParseBlock reads it from one byte, so a
            /// later revision code shows up as an unnamed number.
            /// </summary>
            public enum eHwIdentifier : int
            {
                HW_ID_PAMV3_REV_A = 0,
                HW_ID_PAMV3_REV_B,
                HW_ID_PAMV3_REV_C,
                HW_ID_PAMV3_REV_D
            };
            public enum eIrLedState : int
            {
                OFF = 0,
                ON = 1,
            };
            public enum eProgramTestState : int
            {
                FIND_NEXT_TEST = 0,
                IN_PROGRESS = 1,
                SERVER_CONFIRMATION = 2,
                FINISHED = 3,
                /// <summary>
                /// e_Idle and e_Complete are aliases that share the values 0 and 3. A switch cannot
                /// list an alias and its twin as separate cases, and turning the value into text
                /// may print either name.
                /// </summary>
                e_Idle = FIND_NEXT_TEST,
                e_Complete = FINISHED,
            };
            public enum eRandomTestState : int
            {
                FIND_NEXT_TEST = 0,
                WAIT_FOR_START = 1,
                IN_PROGRESS = 2,
                SERVER_CONFIRMATION = 3,
                FINISH = 4,
                /// <summary>
                /// Same aliasing as eProgramTestState, but the finished state here is 4 because
                /// WAIT_FOR_START takes 1.
                /// </summary>
                e_Idle = FIND_NEXT_TEST,
                e_Complete = FINISH,
            };

            // DIAGNOSTIC_STATS_BLOCK
            public uint statsAddrMatch { get; set; }
            /// <summary>
            /// The diagnostics counters are unsigned 32-bit values read in declaration order,
            /// starting right after the preamble.
            /// </summary>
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

            // INITIAL_FAILURE_BLOCK
            public bool[] failures { get; set; }

            /// <summary>
            /// Read from the packet as its own flag directly after the failure array; this class
            /// does not compute it from the array contents.
            /// </summary>
            public bool failurePresent { get; set; }

            // GENERAL_BLOCK
            public uint bootVersion { get; set; }

            /// <summary>
            /// Read from one byte. A value above 3 is kept as an unnamed enum value because the
            /// cast does not check range.
            /// </summary>
            public eHwIdentifier hwIdentifier { get; set; }

            public uint baseAddress { get; set; }

            public eClstStatus clstStatus { get; set; }

            public bool handsetConnected { get; set; }

            public bool requestHandsetOptions { get; set; }

            public uint handsetSerialNumber { get; set; }

            // DATES_BLOCK
            public DateTime250 currentDateTime { get; set; }
            public DateTime250 localTime { get; set; }
            public DateTime250 nextTestStartTime { get; set; }
            public DateTime250 nextTestEndTime { get; set; }
            public DateTime250 lastTestFinishTime { get; set; }
            public bool dstActive { get; set; }
            /// <summary>
            /// The next-test hour, minute, end hour, end minute and day-of-week bytes follow the
            /// five DateTime250 values and the dstActive flag in the packet.
            /// </summary>
            public byte nextTestHour { get; set; }
            public byte nextTestMin { get; set; }
            public byte nextTestEndHour { get; set; }
            public byte nextTestEndMin { get; set; }
            public byte nextTestDayOfWeek { get; set; }

            // STATUS_BLOCK
            public eClientState clientState { get; set; }

            public eClientStatus clientStatus { get; set; }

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
            /// Raw byte buffers of 22 and 16 bytes. ToString leaves them out because its reflection
            /// lists only public properties, so GetCellICCID and GetCellIMEI are the way to see
            /// them as text.
            /// </summary>
            private byte[] cellICCID { get; set; }
            private byte[] cellIMEI { get; set; }

            public LedState greenLedState { get; set; }

            public LedState redLedState { get; set; }

            public LedState blueLedState { get; set; }

            public eIrLedState irLedState { get; set; }

            public bool audioPlaying { get; set; }

            public bool buttonPressed { get; set; }

            public bool cameraReady { get; set; }

            public bool savingImage { get; set; }

            public Event lastEventSaved { get; set; }
            public uint nextUnsentImageToHandset { get; set; }
            public uint currentReferenceNumber { get; set; }
            public Event newEventForHandset { get; set; }
            public Event ackEventForHandset { get; set; }
            public uint numEvents { get; set; }
            public uint numImages { get; set; }

            public eProgramTestState programTestState { get; set; }

            public eRandomTestState randomTestState { get; set; }

            public BracTestStatus programTestStatus { get; set; }

            public BracTestStatus randomTestStatus { get; set; }

            /// <summary>
            /// Nine floats from rtcBatteryVoltage to busCurrent are read back to back in this
            /// order.
            /// </summary>
            public float rtcBatteryVoltage { get; set; }

            public float cpuTemperature { get; set; }

            public float chargerTemperature { get; set; }

            public float battTempPercentRegN { get; set; }

            public float batteryVoltage { get; set; }

            public float busVoltage { get; set; }

            public float systemVoltage { get; set; }

            public float chargingCurrent { get; set; }

            public float busCurrent { get; set; }

            public eChargeStatus chargeStatus { get; set; }

            public bool sdPower { get; set; }

            public bool samplerPower { get; set; }

            public bool cameraPower { get; set; }

            public bool power10v { get; set; }

            public bool power3v8 { get; set; }

            public bool cellPowerStat { get; set; }

            public bool powerControlDisabled { get; set; }

            public bool wdmsDisabled { get; set; }

            public bool busTrafficDisabled { get; set; }

            /// <summary>
            /// Typed as CellCertMode but read from a single byte in ParseBlock.
            /// </summary>
            public CellCertMode cellCertMode { get; set; }

            public bool handsetPowerFault { get; set; }

            public bool cameraPowerFault { get; set; }

            public bool cellSwReady { get; set; }

            // cell version
            private byte[] cellFwVersion { get; set; }

            // init fail code
            public ushort initialFailureCode { get; set; }

            // charger type
            public byte chargerType { get; set; }
            /// <summary>
            /// Read as an unsigned 16-bit value and is the last field ParseBlock takes from the
            /// block.
            /// </summary>
            public ushort inputCurrentLimit { get; set; }

            /// <summary>
            /// ParseBlock writes into these arrays and objects in place and never creates them, so
            /// they must exist before it runs. The fixed lengths set here (25 failure flags, 4
            /// address bytes, 22 ICCID bytes, 16 IMEI bytes, 16 firmware bytes) are the element
            /// counts ParseBlock reads.
            /// </summary>
            public PamV3ControllerStatus()
            {
                preamble = new Protocol.BlockPreamble();
                // One flag per MmuFailures index, 0 to 24.
                failures = new bool[(int)MmuFailures.FAILED_NUMBER_MMU_ORDINALS];
                ipAddress = new byte[4];
                cellICCID = new byte[22];
                cellIMEI = new byte[16];
                lastEventSaved = new Event();
                currentDateTime = new DateTime250();
                newEventForHandset = new Event();
                ackEventForHandset = new Event();
                gpsData = new GpsData();
                localTime = new DateTime250();
                nextTestStartTime = new DateTime250();
                nextTestEndTime = new DateTime250();
                lastTestFinishTime = new DateTime250();
                // Sixteen bytes, so ParseBlock reads exactly 16 firmware-version bytes after
                // cellSwReady.
                cellFwVersion = new byte[16];
            }
            
            /// <summary>
            /// Builds a copy by assigning each property from stat, which must not be null. Arrays
            /// are reference types, so failures, ipAddress, cellICCID, cellIMEI and cellFwVersion
            /// end up shared: a later ParseBlock on either instance overwrites the bytes seen by
            /// both. The private arrays of stat are reachable here because C# access is checked per
            /// class, not per instance.
            /// </summary>
            public PamV3ControllerStatus(PamV3ControllerStatus stat)
            {
                preamble = stat.preamble;

                // DIAGNOSTIC_STATS_BLOCK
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

                // INITIAL_FAILURE_BLOCK
                failures = stat.failures;

                failurePresent = stat.failurePresent;

                // GENERAL_BLOCK
                bootVersion = stat.bootVersion;

                hwIdentifier = stat.hwIdentifier;

                baseAddress = stat.baseAddress;

                clstStatus = stat.clstStatus;

                handsetConnected = stat.handsetConnected;

                requestHandsetOptions = stat.requestHandsetOptions;

                handsetSerialNumber = stat.handsetSerialNumber;

                // DATES_BLOCK
                currentDateTime = stat.currentDateTime;
                localTime = stat.localTime;
                nextTestStartTime = stat.nextTestStartTime;
                nextTestEndTime = stat.nextTestEndTime;
                lastTestFinishTime = stat.lastTestFinishTime;
                dstActive = stat.dstActive;
                nextTestHour = stat.nextTestHour;
                nextTestMin = stat.nextTestMin;
                nextTestEndHour = stat.nextTestEndHour;
                nextTestEndMin = stat.nextTestEndMin;
                nextTestDayOfWeek = stat.nextTestDayOfWeek;

                // STATUS_BLOCK
                clientState = stat.clientState;

                clientStatus = stat.clientStatus;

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

                cellICCID = stat.cellICCID;
                cellIMEI = stat.cellIMEI;

                greenLedState = stat.greenLedState;

                redLedState = stat.redLedState;

                blueLedState = stat.blueLedState;

                irLedState = stat.irLedState;

                audioPlaying = stat.audioPlaying;

                buttonPressed = stat.buttonPressed;

                cameraReady = stat.cameraReady;

                savingImage = stat.savingImage;

                lastEventSaved = stat.lastEventSaved;
                nextUnsentImageToHandset = stat.nextUnsentImageToHandset;
                currentReferenceNumber = stat.currentReferenceNumber;
                newEventForHandset = stat.newEventForHandset;
                ackEventForHandset = stat.ackEventForHandset;
                numEvents = stat.numEvents;
                numImages = stat.numImages;

                programTestState = stat.programTestState;

                randomTestState = stat.randomTestState;

                programTestStatus = stat.programTestStatus;

                randomTestStatus = stat.randomTestStatus;

                rtcBatteryVoltage = stat.rtcBatteryVoltage;

                cpuTemperature = stat.cpuTemperature;

                chargerTemperature = stat.chargerTemperature;

                battTempPercentRegN = stat.battTempPercentRegN;

                batteryVoltage = stat.batteryVoltage;

                busVoltage = stat.busVoltage;

                systemVoltage = stat.systemVoltage;

                chargingCurrent = stat.chargingCurrent;

                busCurrent = stat.busCurrent;

                chargeStatus = stat.chargeStatus;

                sdPower = stat.sdPower;

                samplerPower = stat.samplerPower;

                cameraPower = stat.cameraPower;

                power10v = stat.power10v;

                power3v8 = stat.power3v8;

                cellPowerStat = stat.cellPowerStat;

                powerControlDisabled = stat.powerControlDisabled;

                wdmsDisabled = stat.wdmsDisabled;

                busTrafficDisabled = stat.busTrafficDisabled;

                cellCertMode = stat.cellCertMode;

                handsetPowerFault = stat.handsetPowerFault;

                cameraPowerFault = stat.cameraPowerFault;

                cellSwReady = stat.cellSwReady;

                cellFwVersion = stat.cellFwVersion;

                initialFailureCode = stat.initialFailureCode;

                chargerType = stat.chargerType;
                inputCurrentLimit = stat.inputCurrentLimit;
            }

            /// <summary>
            /// Decodes pkt.block from offset 0 into this instance. The index i is passed by ref to
            /// every helper and nested Parse, each moving it past what it read, so each statement
            /// starts where the previous one ended; reordering, adding or removing a read shifts
            /// all later fields. Arrays are filled element by element using their current lengths.
            /// Only pkt.block is read here.
            /// </summary>
            public virtual void ParseBlock(ref Protocol.GenericPkt pkt)
            {
                int i = 0;

                // The preamble comes first in the block and is parsed into the existing preamble
                // object.
                this.preamble.Parse(ref pkt.block, ref i);

                // DIAGNOSTIC_STATS_BLOCK
                this.statsAddrMatch = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.statsErrorMagicNumber = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.statsErrorPacketType = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.statsMainCycleCount = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.statsTxPackets = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.statsErrorStx = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.statsErrorBlockLength = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.statsErrorEtx = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.statsErrorCrc = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.statsNumPacketsOk = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.statsErrorSrcDeviceType = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.statsErrorDestDeviceType = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.statsSizeofLastTxPacket = Protocol.ParseUInt32(ref pkt.block, ref i);

                // INITIAL_FAILURE_BLOCK
                for(int n = 0; n < this.failures.Length; n++)
                {
                    // One flag per entry, 25 with the default array, each index matching an
                    // MmuFailures value.
                    this.failures[n] = Protocol.ParseBool(ref pkt.block, ref i);
                }

                this.failurePresent = Protocol.ParseBool(ref pkt.block, ref i);

                // GENERAL_BLOCK
                this.bootVersion = Protocol.ParseUInt32(ref pkt.block, ref i);

                // Enum fields arrive as single bytes and are cast without a range check, so an
                // unknown code is kept as its number rather than rejected.
                this.hwIdentifier = (eHwIdentifier)Protocol.ParseByte(ref pkt.block, ref i);

                this.baseAddress = Protocol.ParseUInt32(ref pkt.block, ref i);

                this.clstStatus = (eClstStatus)Protocol.ParseByte(ref pkt.block, ref i);

                this.handsetConnected = Protocol.ParseBool(ref pkt.block, ref i);

                // The serial number precedes requestHandsetOptions in the packet, the reverse of
                // the declaration and copy order; only the order in this method decides the
                // layout.
                this.handsetSerialNumber = Protocol.ParseUInt32(ref pkt.block, ref i);

                this.requestHandsetOptions = Protocol.ParseBool(ref pkt.block, ref i);

                // DATES_BLOCK
                this.currentDateTime.Parse(ref pkt.block, ref i);
                // Each date-time is parsed by its own object, continuing from the shared index.
                this.localTime.Parse(ref pkt.block, ref i);
                this.nextTestStartTime.Parse(ref pkt.block, ref i);
                this.nextTestEndTime.Parse(ref pkt.block, ref i);
                this.lastTestFinishTime.Parse(ref pkt.block, ref i);
                this.dstActive = Protocol.ParseBool(ref pkt.block, ref i);
                this.nextTestHour = Protocol.ParseByte(ref pkt.block, ref i);
                this.nextTestMin = Protocol.ParseByte(ref pkt.block, ref i);
                this.nextTestEndHour = Protocol.ParseByte(ref pkt.block, ref i);
                this.nextTestEndMin = Protocol.ParseByte(ref pkt.block, ref i);
                this.nextTestDayOfWeek = Protocol.ParseByte(ref pkt.block, ref i);

                // STATUS_BLOCK
                this.clientState = (eClientState)Protocol.ParseByte(ref pkt.block, ref i);

                this.clientStatus = (eClientStatus)Protocol.ParseByte(ref pkt.block, ref i);

                // Fills the existing 4-byte array, so an instance built with the copy constructor
                // from this one sees the new bytes too.
                for (int n = 0; n < this.ipAddress.Length; n++)
                {
                    this.ipAddress[n] = Protocol.ParseByte(ref pkt.block, ref i);
                }

                this.cellState = (eCellState)Protocol.ParseByte(ref pkt.block, ref i);

                this.cellStatus = (eCellStatus)Protocol.ParseByte(ref pkt.block, ref i);

                this.cellMode = (eCellMode)Protocol.ParseByte(ref pkt.block, ref i);

                this.gpsState = (eGpsState)Protocol.ParseByte(ref pkt.block, ref i);

                this.gpsAssist = (eGpsAssist)Protocol.ParseByte(ref pkt.block, ref i);

                // GPS data is parsed by its nested object, between gpsAssist and cellSignal.
                this.gpsData.Parse(ref pkt.block, ref i);

                this.cellSignal = Protocol.ParseByte(ref pkt.block, ref i);

                this.wdmsFailCount = Protocol.ParseUInt16(ref pkt.block, ref i);

                this.lowCellSignalCount = Protocol.ParseUInt16(ref pkt.block, ref i);

                // Reads 22 ICCID bytes and then 16 IMEI bytes raw; any padding bytes are kept and
                // later appear in the decoded strings.
                for (int n = 0; n < this.cellICCID.Length; n++)
                {
                    this.cellICCID[n] = Protocol.ParseByte(ref pkt.block, ref i);
                }

                for (int n = 0; n < this.cellIMEI.Length; n++)
                {
                    this.cellIMEI[n] = Protocol.ParseByte(ref pkt.block, ref i);
                }

                this.greenLedState = (LedState)Protocol.ParseByte(ref pkt.block, ref i);

                this.redLedState = (LedState)Protocol.ParseByte(ref pkt.block, ref i);

                this.blueLedState = (LedState)Protocol.ParseByte(ref pkt.block, ref i);

                this.irLedState = (eIrLedState)Protocol.ParseByte(ref pkt.block, ref i);

                this.audioPlaying = Protocol.ParseBool(ref pkt.block, ref i);

                this.buttonPressed = Protocol.ParseBool(ref pkt.block, ref i);

                this.cameraReady = Protocol.ParseBool(ref pkt.block, ref i);

                this.savingImage = Protocol.ParseBool(ref pkt.block, ref i);

                // Three Event records are interleaved with counters: the last saved event, then
                // the image index and reference number, then the new and acknowledged events for
                // the handset.
                this.lastEventSaved.Parse(ref pkt.block, ref i);
                this.nextUnsentImageToHandset = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.currentReferenceNumber = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.newEventForHandset.Parse(ref pkt.block, ref i);
                this.ackEventForHandset.Parse(ref pkt.block, ref i);
                this.numEvents = Protocol.ParseUInt32(ref pkt.block, ref i);
                this.numImages = Protocol.ParseUInt32(ref pkt.block, ref i);

                this.programTestState = (eProgramTestState)Protocol.ParseByte(ref pkt.block, ref i);

                this.randomTestState = (eRandomTestState)Protocol.ParseByte(ref pkt.block, ref i);

                this.programTestStatus = (BracTestStatus)Protocol.ParseByte(ref pkt.block, ref i);

                this.randomTestStatus = (BracTestStatus)Protocol.ParseByte(ref pkt.block, ref i);

                // Floats are taken as read from the packet; no scaling or unit conversion happens
                // in this method.
                this.rtcBatteryVoltage = Protocol.ParseFloat(ref pkt.block, ref i);

                this.cpuTemperature = Protocol.ParseFloat(ref pkt.block, ref i);

                this.chargerTemperature = Protocol.ParseFloat(ref pkt.block, ref i);

                this.battTempPercentRegN = Protocol.ParseFloat(ref pkt.block, ref i);

                this.batteryVoltage = Protocol.ParseFloat(ref pkt.block, ref i);

                this.busVoltage = Protocol.ParseFloat(ref pkt.block, ref i);

                this.systemVoltage = Protocol.ParseFloat(ref pkt.block, ref i);

                this.chargingCurrent = Protocol.ParseFloat(ref pkt.block, ref i);

                this.busCurrent = Protocol.ParseFloat(ref pkt.block, ref i);

                this.chargeStatus = (eChargeStatus)Protocol.ParseByte(ref pkt.block, ref i);

                this.sdPower = Protocol.ParseBool(ref pkt.block, ref i);

                this.samplerPower = Protocol.ParseBool(ref pkt.block, ref i);

                this.cameraPower = Protocol.ParseBool(ref pkt.block, ref i);

                this.power10v = Protocol.ParseBool(ref pkt.block, ref i);

                this.power3v8 = Protocol.ParseBool(ref pkt.block, ref i);

                this.cellPowerStat = Protocol.ParseBool(ref pkt.block, ref i);

                this.powerControlDisabled = Protocol.ParseBool(ref pkt.block, ref i);

                this.wdmsDisabled = Protocol.ParseBool(ref pkt.block, ref i);

                this.busTrafficDisabled = Protocol.ParseBool(ref pkt.block, ref i);

                this.cellCertMode = (CellCertMode)Protocol.ParseByte(ref pkt.block, ref i);

                this.handsetPowerFault = Protocol.ParseBool(ref pkt.block, ref i);

                this.cameraPowerFault = Protocol.ParseBool(ref pkt.block, ref i);

                this.cellSwReady = Protocol.ParseBool(ref pkt.block, ref i);

                // Reads as many bytes as cellFwVersion holds, 16 with the default array.
                for (int n = 0; n < this.cellFwVersion.Length; n++)
                {
                    this.cellFwVersion[n] = Protocol.ParseByte(ref pkt.block, ref i);
                }

                // A 16-bit code read separately from the failures flags; this class does not link
                // the two.
                this.initialFailureCode = Protocol.ParseUInt16(ref pkt.block, ref i);

                // Stays a raw byte; cast it to ChargerType for a name, e.g. 1 is CHARGER_USB_SDP.
                this.chargerType = Protocol.ParseByte(ref pkt.block, ref i);
                this.inputCurrentLimit = Protocol.ParseUInt16(ref pkt.block, ref i);
            }

            /// <summary>
            /// Returns the set failure flags as MmuFailures values in ascending index order, or an
            /// empty list when none is set. The loop runs to FAILED_NUMBER_MMU_ORDINALS rather than
            /// failures.Length, so failures must hold at least 25 entries or an
            /// IndexOutOfRangeException is thrown. Example: flags 5 and 10 set give SD_FAILURE then
            /// SD_FULL; flag 20 set gives an unnamed value 20.
            /// </summary>
            public List<MmuFailures> GetFailureList()
            {
                List<MmuFailures> list = new List<MmuFailures>();

                for(int n = 0; n < (int)MmuFailures.FAILED_NUMBER_MMU_ORDINALS; n++)
                {
                    if(this.failures[n] == true)
                    {
                        list.Add((MmuFailures)n);
                    }
                }

                return list;
            }

            /// <summary>
            /// Decodes all 16 IMEI bytes as ASCII. Zero padding becomes '\0' characters inside the
            /// string and bytes above 127 become '?', so the result may need trimming before
            /// display or comparison.
            /// </summary>
            public string GetCellIMEI()
            {
                return System.Text.Encoding.ASCII.GetString(this.cellIMEI);
            }
            /// <summary>
            /// Same ASCII decoding over all 22 ICCID bytes.
            /// </summary>
            public string GetCellICCID()
            {
                return System.Text.Encoding.ASCII.GetString(this.cellICCID);
            }
            /// <summary>
            /// Same ASCII decoding over all 16 firmware-version bytes.
            /// </summary>
            public string GetCellFWVersion()
            {
                return System.Text.Encoding.ASCII.GetString(this.cellFwVersion);
            }

            /// <summary>
            /// Builds a multi-line dump with one "Name: value" line per public property, in the
            /// order reflection returns them, which the runtime does not promise to be declaration
            /// order. Arrays and other enumerables except strings also get one indexed line per
            /// element, so failures alone adds 25 lines such as "3: False". A dashed line ends the
            /// dump.
            /// </summary>
            public override string ToString()
            {
                // The property list is fetched once per instance and reused on later calls.
                if (this._PropertyInfos == null)
                {
                    this._PropertyInfos = this.GetType().GetProperties();
                }

                var sb = new StringBuilder();

                foreach (var info in this._PropertyInfos)
                {
                    // A null property becomes the text (null), so the append below never calls
                    // ToString on null.
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    // The string check keeps text properties from being split into one line per
                    // character, since string is itself enumerable.
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int n = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                        {
                            // An array's own ToString only gives its type name, e.g. "ipAddress:
                            // System.Byte[]", so the elements follow as "0: 192", "1: 168" and so
                            // on.
                            sb.AppendLine(n++.ToString() + ": " + item.ToString());
                        }
                    }
                }

                // Separates consecutive dumps when several snapshots are logged one after another.
                sb.AppendLine("----------------------------------------------------------------------");

                return sb.ToString();
            }
        }

        public partial class PamV3SamplerStatus : Protocol.HandsetStatus
        {
            private System.Reflection.PropertyInfo[] _PropertyInfos;
            /// <summary>
            /// Prepares a handset status object: a preamble tagged with the handset-status magic
            /// number, 54 failure flags, and fresh date-time and event objects for each slot, so
            /// none of them is null after construction.
            /// </summary>
            public PamV3SamplerStatus()
            {
                this.preamble = new Protocol.BlockPreamble();
                this.preamble.magicNumber = Protocol.MagicNumber.PRO_MAGIC_NUMBER_HANDSET_STATUS;
                // 54 flags, a different count from the controller's 25, so the two failure arrays
                // are not interchangeable and MmuFailures does not index this one.
                this.failures = new bool[54];
                this.currentDateTime = new Protocol.DateTime250();
                this.lastServiceDate = new DateTime250();
                this.maxAttemptsResetDate = new DateTime250();
                this.tempLockoutDate = new DateTime250();
                this.bypassEndDate = new DateTime250();
                this.lockoutForEventLogFullDate = new DateTime250();
                this.lockoutForFailureDate = new DateTime250();
                this.lockoutForBypassDate = new DateTime250();
                this.lockoutForVioDate = new DateTime250();
                this.lockoutForServiceDate = new DateTime250();
                this.lastEventFromRelay = new Event();
                this.newEventForRelay = new Event();
                this.ackEventForRelay = new Event();
                this.newEventForCamera = new Event();
                this.ackEventForCamera = new Event();
                this.localDateTime = new DateTime250();
            }
        }
    }
}
