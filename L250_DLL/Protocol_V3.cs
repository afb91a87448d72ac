/*
 * Decodes binary status blocks from two device kinds into RtuStatus and CameraStatus objects and
 * can dump them as text. Each ParseBlock walks pkt.block from offset 0 with one int cursor passed
 * by ref to every Protocol.Parse* helper and nested Parse call. The read order of fields is
 * therefore the wire layout, and each read starts where the previous one ended. RtuStatus reads
 * one fixed sequence and unpacks failures and flags from bit masks. CameraStatus reads a fixed
 * base and then optional tail groups, gated by the layout value in the preamble it parses first.
 * GetFailureList turns failure arrays into enum lists, and ToString prints public properties
 * through cached reflection.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace L250_DLL
{
    public partial class Protocol
    {
        public partial class RtuStatus
        {
            /// <summary>
            /// Fills this RtuStatus from pkt.block in one fixed sequence, with no layout checks.
            /// Each call reads a fixed width at index and advances it, so the statement order here
            /// is the byte order of the block. Inserting, removing or reordering one read shifts
            /// every later field and silently garbles them. Bytes left after hwRevisionAdc are
            /// ignored.
            /// </summary>
            public void ParseBlock(ref Protocol.GenericPkt pkt)
            {
                // The single cursor shared by every read below. It starts at 0, so the preamble
                // occupies the first bytes of the block.
                int index = 0;
                // Scratch buffer for the ICCID. Its length fixes how many bytes that field
                // consumes, so CELL_ICCID_MAX_LENGTH must match the sender's field width.
                byte[] inS = new byte[CELL_ICCID_MAX_LENGTH];
                // The nested Parse advances index past the preamble, so the counters below start
                // right after it.
                preamble.Parse(ref pkt.block, ref index);
                // Thirteen 32-bit statistics counters follow back to back, in exactly this order.
                statsAddrMatch = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorMagicNumber = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorPacketType = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsMainCycleCount = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsTxPackets = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorStx = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorBlockLength = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorEtx = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorCrc = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsNumPacketsOk = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorSrcDeviceType = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorDestDeviceType = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsSizeofLastTxPacket = Protocol.ParseUInt32(ref pkt.block, ref index);

                // Failures arrive packed as a 16-bit mask, where bit i sets failures[i]. For
                // example, 0x0011 marks index 0 (OVERALL) and index 4 (SD_FAILURE). The mask is
                // widened to int for the test, so any failures entry at index 16 or above reads
                // false.
                ushort failureVals = Protocol.ParseUInt16(ref pkt.block, ref index);
                for (int i = 0; i < failures.Length; i++)
                    failures[i] = ((failureVals & (1 << i)) != 0);

                // Unlike CameraStatus, where it is a separate byte on the wire, failurePresent is
                // derived here from the mask.
                failurePresent = (failureVals != 0);  // true if any bits in failureVals are set

                bootVersion = Protocol.ParseUInt32(ref pkt.block, ref index);
                // An enum cast from a byte does not validate, so an id with no matching name is
                // kept as its raw number.
                hwIdentifier = (eHwIdentifier)Protocol.ParseByte(ref pkt.block, ref index);

                baseAddress = Protocol.ParseUInt32(ref pkt.block, ref index);
                clstStatus = (eClstStatus)Protocol.ParseByte(ref pkt.block, ref index);
                handsetSerial = Protocol.ParseUInt32(ref pkt.block, ref index);
                relaySerial = Protocol.ParseUInt32(ref pkt.block, ref index);

                cameraSerial = Protocol.ParseUInt32(ref pkt.block, ref index);
                // Both timestamps are decoded by the nested Parse methods, which also move index
                // past their own widths.
                currentDateTime.Parse(ref pkt.block, ref index);
                localDateTime.Parse(ref pkt.block, ref index);
                dstActive = Protocol.ParseBool(ref pkt.block, ref index);

                clientState = (eClientState)Protocol.ParseByte(ref pkt.block, ref index);
                clientStatus = (eClientStatus)Protocol.ParseByte(ref pkt.block, ref index);
                // The array's length, not a constant here, decides how many address bytes are
                // consumed.
                for (int i = 0; i < ipAddress.Length; i++)
                    ipAddress[i] = Protocol.ParseByte(ref pkt.block, ref index);

                cellState = (eCellState)Protocol.ParseByte(ref pkt.block, ref index);
                cellStatus = (eCellStatus)Protocol.ParseByte(ref pkt.block, ref index);
                cellMode = (eCellMode)Protocol.ParseByte(ref pkt.block, ref index);

                gpsState = (eGpsState)Protocol.ParseByte(ref pkt.block, ref index);
                gpsAssist = (eGpsAssist)Protocol.ParseByte(ref pkt.block, ref index);
                // gpsData sets its own width when it advances index, so changes inside it shift
                // everything after this point.
                gpsData.Parse(ref pkt.block, ref index);

                cellSignal = Protocol.ParseByte(ref pkt.block, ref index);
                wdmsFailCount = Protocol.ParseUInt16(ref pkt.block, ref index);
                lowCellSignalCount = Protocol.ParseUInt16(ref pkt.block, ref index);

                // Reads the fixed-width ICCID field and then removes every NUL byte, not only
                // trailing padding. For example, bytes '8','9','0','1' followed by zeros become
                // "8901".
                for (int i = 0; i < CELL_ICCID_MAX_LENGTH; i++)
                    inS[i] = Protocol.ParseByte(ref pkt.block, ref index);
                iccid = Encoding.ASCII.GetString(inS).Replace("\0", String.Empty);

                // A fresh 16-byte buffer is used because the IMEI width differs from the ICCID
                // buffer's. Sixteen bytes are always consumed, even when the text is shorter.
                inS = new byte[16];
                for (int i = 0; i < 16; i++)
                    inS[i] = Protocol.ParseByte(ref pkt.block, ref index);
                imei = Encoding.ASCII.GetString(inS).Replace("\0", String.Empty);

                // The firmware version string uses the same 16-byte, NUL-stripped form as the
                // IMEI.
                inS = new byte[16];
                for (int i = 0; i < 16; i++)
                    inS[i] = Protocol.ParseByte(ref pkt.block, ref index);
                cellFirmwareVersion = Encoding.ASCII.GetString(inS).Replace("\0", String.Empty);

                // lastEventSaved is an event record decoded in place by its own Parse.
                lastEventSaved.Parse(ref pkt.block, ref index);

                // The reference number is followed by new/ack event pairs for handset, relay and
                // camera, in that order.
                currentReferenceNumber = Protocol.ParseUInt32(ref pkt.block, ref index);
                newEventForHandset.Parse(ref pkt.block, ref index);
                ackEventForHandset.Parse(ref pkt.block, ref index);

                newEventForRelay.Parse(ref pkt.block, ref index);
                ackEventForRelay.Parse(ref pkt.block, ref index);

                newEventForCamera.Parse(ref pkt.block, ref index);
                ackEventForCamera.Parse(ref pkt.block, ref index);

                numEvents = Protocol.ParseUInt32(ref pkt.block, ref index);
                numImages = Protocol.ParseUInt32(ref pkt.block, ref index);

                // Two floats in the encoding that Protocol.ParseFloat implements.
                cpuTemperature = Protocol.ParseFloat(ref pkt.block, ref index);
                systemVoltage = Protocol.ParseFloat(ref pkt.block, ref index);

                // First flag byte, with 0x01 as the lowest bit. For example, 0x21 sets
                // requestCameraOptions and audioPlaying and clears the other six.
                byte bits = Protocol.ParseByte(ref pkt.block, ref index);
                requestCameraOptions = ((bits & 0x01) != 0);
                greenLed1State = ((bits & 0x02) != 0);
                yellowLed1State = ((bits & 0x04) != 0);
                greenLed2State = ((bits & 0x08) != 0);
                yellowLed2State = ((bits & 0x10) != 0);
                audioPlaying = ((bits & 0x20) != 0);
                ampPowerEnabled = ((bits & 0x40) != 0);
                cellPowerMonitor = ((bits & 0x80) != 0);

                // Second flag byte. Only bits 0x01 to 0x40 are used, and 0x80 is ignored.
                bits = Protocol.ParseByte(ref pkt.block, ref index);
                wdmsDisabled = ((bits & 0x01) != 0);
                busTrafficDisabled = ((bits & 0x02) != 0);
                cellSoftwareReady = ((bits & 0x04) != 0);
                handsetConnected = ((bits & 0x08) != 0);
                readyForPowerDown = ((bits & 0x10) != 0);
                requestHandsetOptions = ((bits & 0x20) != 0);
                cameraConnected = ((bits & 0x40) != 0);

                // certMode and hwRevisionAdc are the last fields read from an RTU block.
                certMode = Protocol.ParseByte(ref pkt.block, ref index);
                hwRevisionAdc = Protocol.ParseUInt16(ref pkt.block, ref index);
            }

            /// <summary>
            /// Members take implicit values 0 to 22 in declaration order, matching the byte
            /// received. For example, 18 decodes as FAILED. Reordering or inserting a member
            /// changes how every later byte value decodes.
            /// </summary>
            public enum eClientState
            {
                POWER_OFF,
                OFF,
                CELL_INITIALIZE,
                GET_MEID,
                NETWORK_REGISTRATION,
                ENABLE_GPS,
                GET_SIGNAL_STRENGTH,
                GET_LOCATION,
                CONNECT,
                SEND_STATUS,
                WAIT_FOR_STATUS_ACK,
                SEND_UNSENT_ITEMS,
                SEND_EVENT,
                WAIT_FOR_EVENT_ACK,
                SEND_IMAGE,
                SEND_IMAGE_DATA,
                WAIT_FOR_IMAGE_DATA_ACK,
                ENTER_COMMAND_MODE_WAIT,
                FAILED,
                PREPARE_TO_POWER_DOWN,
                WAIT_FOR_FIX,
                WAIT_FOR_CELLULAR,
                WAIT
            };

            public enum eClientStatus
            {
                UNINITIALIZED,
                CONNECTED
            };

            /// <summary>
            /// Values 0 to 10 in declaration order, taken straight from one status byte.
            /// </summary>
            public enum eCellState
            {
                OFF,
                POWER_UP,
                INIT,
                ENABLE_GPS,
                WAIT_FOR_GPS,
                NETWORK_REG,
                CONNECT,
                CONNECTED,
                GPS_ONLY_MODE,
                COMPLETE,
                FAILED
            };

            public enum eCellStatus
            {
                OFF,
                ON,
                UNINITIALIZED,
                INITIALIZED,
                RESPONDING,
                NOT_RESPONDING,
                REGISTERED,
                CONNECTED
            };

            public enum eCellMode
            {
                COMMAND,
                DATA
            };

            public enum eGpsState
            {
                OFF,
                POWER_UP,
                INIT,
                RUNNING,
                FAILED,
                COMPLETE
            };

            public enum eGpsAssist
            {
                OFF,
                ON
            };

            /// <summary>
            /// Test status byte values 0 to 3. The same member names exist separately inside
            /// CameraStatus.
            /// </summary>
            public enum eClstStatus
            {
                NOP,
                RUNNING,
                PASSED,
                FAILED
            };

            /// <summary>
            /// Each member's value is its bit position in the 16-bit failure mask. The five UNUSED
            /// members hold bits 11 to 15, so the sentinel equals 16 and GetFailureList covers the
            /// whole mask.
            /// </summary>
            public enum RtuFailures
            {
                OVERALL,
                PROTOCOL_PORT,
                CELL_GPS_PORT,
                FACTORY_BLOCK,
                SD_FAILURE,
                CELL_COVERAGE,
                GPS,
                SD_NINETY_PCT_FULL,
                SD_FULL,
                STATUS_BLOCK,
                OPTIONS_BLOCK,
                UNUSED_1,
                UNUSED_2,
                UNUSED_3,
                UNUSED_4,
                UNUSED_5,
                FAILED_NUMBER_RTU_ORDINALS // keep last
            }
            /// <summary>
            /// Only 0 and 0xFF are named. Other received ids stay numeric after the cast.
            /// </summary>
            public enum eHwIdentifier
            {
                HW_ID_RTU_REV_A = 0,
                HW_ID_RTU_REV_UNK = 0xff
            }
            /// <summary>
            /// Returns the RtuFailures whose failures entry is true, in ascending order, as a new
            /// list that is empty when none are set. For example, failures[0] and failures[4] give
            /// [OVERALL, SD_FAILURE]. The loop is bounded by the enum sentinel (16), so failures
            /// must have at least 16 entries or indexing throws.
            /// </summary>
            public List<RtuFailures> GetFailureList()
            {
                List<RtuFailures> list = new List<RtuFailures>();

                for (int i = 0; i < (int)RtuFailures.FAILED_NUMBER_RTU_ORDINALS; i++)
                {
                    if (failures[i])
                        list.Add((RtuFailures)i);
                }
                return list;
            }

            /// <summary>
            /// Builds a multi-line dump with one "Name: value" line per public property and a
            /// dashed line at the end. Null values print as "(null)".
            /// </summary>
            override public string ToString()
            {
                // The property list is fetched once per instance and then reused. GetType()
                // returns the runtime type, so a derived type's properties are included.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                StringBuilder sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    // string is itself IEnumerable of char and is excluded so text values are not
                    // repeated character by character. Arrays get their type name line and then
                    // one indexed line per element. For example, ipAddress prints "0: 192", "1:
                    // 168" and so on.
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        var collectionItems = value as System.Collections.IEnumerable;

                        int item = 0;
                        foreach (var v in collectionItems)
                        {
                            sb.AppendLine(item++ + ": " + v.ToString());
                        }
                    }
                }

                // The separator marks where one dump ends when several are logged in a row.
                sb.AppendLine("----------------------------------------------------------------------");

                return sb.ToString();
            }
        }


        /// <summary>
        /// Decoded camera status. The constructor allocates every array and nested object, and
        /// ParseBlock overwrites them in place. Array lengths set by the constructor decide how
        /// many bytes ParseBlock reads for those fields.
        /// </summary>
        public class CameraStatus
        {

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
            public DateTime250 currentDateTime { get; set; }
            /// <summary>
            /// A 16-bit image count from the base layout. The wider numImages32 is read separately,
            /// from layout 7 onward.
            /// </summary>
            public ushort numImages { get; set; }
            public bool requestHandsetOptions { get; set; }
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
            /// The interlock, LED and IR states below come from single bytes cast to enums, so
            /// unnamed values stay numeric.
            /// </summary>
            public InterlockState interlockState { get; set; }
            public LedState greenLedState { get; set; }
            public LedState redLedState { get; set; }
            public LedState blueLedState { get; set; }
            public eIrLedState irLedState { get; set; }
            public ushort currentGain { get; set; }
            public ushort currentExposure { get; set; }
            public ushort currentBin { get; set; }
            /// <summary>
            /// One bool per CameraFailures member, each read as its own byte rather than as a bit.
            /// </summary>
            public bool[] failures { get; set; }
            public bool failurePresent {get;set;}
            public bool audioPlaying { get; set; }
            public eClstStatus clstStatus { get; set; }
            public uint meidPrefix { get; set; }
            public uint meidSuffix { get; set; }
            public bool savingImage { get; set; }
            public bool handsetConnected { get; set; }
            public ushort nextUnsentImageToHandset { get; set; }
            public bool readyForPowerDown { get; set; }
            public uint currentReferenceNumber { get; set; }
            public Event newEventForRelay { get; set; }
            public Event ackEventForRelay { get; set; }
            public Event newEventForHandset { get; set; }
            public Event ackEventForHandset { get; set; }
            public uint numEvents { get; set; }
            public bool requestCameraOptions { get; set; }
            public eHwIdentifier hwIdentifier { get; set; }
            /// <summary>
            /// Updated only when the block's layout is 6 or higher. Otherwise it keeps its previous
            /// value.
            /// </summary>
            public float temperature { get; set; }

            /// <summary>
            /// Private fields and properties are skipped by GetProperties() in ToString, so this
            /// value does not appear in the dump.
            /// </summary>
            private uint numImages32;

            public uint baseAddress { get; set; }

            public uint bootVersion { get; set; }
            /// <summary>
            /// A private property, so ToString leaves it out. Its 20-byte length sets the width of
            /// the cell identifier read at layout 10.
            /// </summary>
            private byte[] cellIdArray { get; set; }
            public string cellIdentifier { get; set; }
            public Event newEventForRtu { get; set; }
            public Event ackEventForRtu { get; set; }
            public uint nextUnsentImageToRtu { get; set; }

            public bool wdmsDisabled { get; set; }
            public bool cellPowerMonitor { get; set; }

            /// <summary>
            /// Sizes fixed here drive ParseBlock: failures gets 14 entries (one per CameraFailures
            /// member before the sentinel), ipAddress 4, and cellIdArray 20. Enum and numeric
            /// properties start at 0 until a parse sets them.
            /// </summary>
            public CameraStatus()
            {
                preamble = new BlockPreamble();
                // Adding a CameraFailures member before the sentinel lengthens this array. That
                // makes ParseBlock consume one more byte, which shifts every field after the
                // failures.
                failures = new bool[(int)CameraFailures.FAILED_NUMBER_CAMERA_ORDINALS];
                ipAddress = new byte[4];
                currentDateTime = new DateTime250();
                newEventForRelay = new Event();
                ackEventForRelay = new Event();
                newEventForHandset = new Event();
                ackEventForHandset = new Event();
                newEventForRtu = new Event();
                ackEventForRtu = new Event();
                gpsData = new GpsData();
                cellIdArray = new byte[20];
                cellIdentifier = "";
            }

            /// <summary>
            /// Copy constructor. Reference members such as arrays, events and gpsData are assigned,
            /// not cloned, so both objects share them, cellIdArray included.
            /// </summary>
            public CameraStatus(CameraStatus stat)
            {
                // Because arrays such as ipAddress, failures and cellIdArray are shared,
                // ParseBlock on either object overwrites their contents for both. Scalar
                // properties remain independent copies.
                this.preamble = stat.preamble;
                this.statsAddrMatch = stat.statsAddrMatch;
                this.statsErrorMagicNumber = stat.statsErrorMagicNumber;
                this.statsErrorPacketType = stat.statsErrorPacketType;
                this.statsMainCycleCount = stat.statsMainCycleCount;
                this.statsTxPackets = stat.statsTxPackets;
                this.statsErrorStx = stat.statsErrorStx;
                this.statsErrorBlockLength = stat.statsErrorBlockLength;
                this.statsErrorEtx = stat.statsErrorEtx;
                this.statsErrorCrc = stat.statsErrorCrc;
                this.statsNumPacketsOk = stat.statsNumPacketsOk;
                this.statsErrorSrcDeviceType = stat.statsErrorSrcDeviceType;
                this.statsErrorDestDeviceType = stat.statsErrorDestDeviceType;
                this.statsSizeofLastTxPacket = stat.statsSizeofLastTxPacket;
                this.currentDateTime = stat.currentDateTime;
                this.numImages = stat.numImages;
                this.requestHandsetOptions = stat.requestHandsetOptions;
                this.clientState = stat.clientState;
                this.clientStatus = stat.clientStatus;
                this.ipAddress = stat.ipAddress;
                this.cellState = stat.cellState;
                this.cellStatus = stat.cellStatus;
                this.cellMode = stat.cellMode;
                this.gpsState = stat.gpsState;
                this.gpsAssist = stat.gpsAssist;
                this.gpsData = stat.gpsData;
                this.cellSignal = stat.cellSignal;
                this.wdmsFailCount = stat.wdmsFailCount;
                this.lowCellSignalCount = stat.lowCellSignalCount;
                this.interlockState = stat.interlockState;
                this.greenLedState = stat.greenLedState;
                this.redLedState = stat.redLedState;
                this.blueLedState = stat.blueLedState;
                this.irLedState = stat.irLedState;
                this.currentGain = stat.currentGain;
                this.currentExposure = stat.currentExposure;
                this.currentBin = stat.currentBin;
                this.failures = stat.failures;
                this.failurePresent = stat.failurePresent;
                this.audioPlaying = stat.audioPlaying;
                this.clstStatus = stat.clstStatus;
                this.meidPrefix = stat.meidPrefix;
                this.meidSuffix = stat.meidSuffix;
                this.savingImage = stat.savingImage;
                this.handsetConnected = stat.handsetConnected;
                this.nextUnsentImageToHandset = stat.nextUnsentImageToHandset;
                this.readyForPowerDown = stat.readyForPowerDown;
                this.currentReferenceNumber = stat.currentReferenceNumber;
                this.newEventForRelay = stat.newEventForRelay;
                this.ackEventForRelay = stat.ackEventForRelay;
                this.newEventForHandset = stat.newEventForHandset;
                this.ackEventForHandset = stat.ackEventForHandset;
                this.numEvents = stat.numEvents;
                this.requestCameraOptions = stat.requestCameraOptions;
                this.hwIdentifier = stat.hwIdentifier;
                this.temperature = stat.temperature;
                // Private state is copied directly too, which is possible because this constructor
                // is inside the same class.
                this.numImages32 = stat.numImages32;
                this.baseAddress = stat.baseAddress;
                this.bootVersion = stat.bootVersion;
                this.cellIdArray = stat.cellIdArray;
                this.cellIdentifier = stat.cellIdentifier;
                this.newEventForRtu = stat.newEventForRtu;
                this.ackEventForRtu = stat.ackEventForRtu;
                this.nextUnsentImageToRtu = stat.nextUnsentImageToRtu;
                this.wdmsDisabled = stat.wdmsDisabled;
                this.cellPowerMonitor = stat.cellPowerMonitor;
            }

            /// <summary>
            /// Reads a fixed base layout and then optional groups, each gated on preamble.layout.
            /// The checks are cumulative, so layout 10 reads every group. Fields in groups a block
            /// does not carry keep their previous values, whether from the constructor or an
            /// earlier parse. For example, with layout 6 reading stops after temperature, and
            /// baseAddress is left unchanged.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
                int index = 0;

                // Must come first, because the layout checks near the end read the value this
                // sets.
                preamble.Parse(ref pkt.block, ref index);

                statsAddrMatch = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorMagicNumber = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorPacketType = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsMainCycleCount = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsTxPackets = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorStx = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorBlockLength = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorEtx = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorCrc = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsNumPacketsOk = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorSrcDeviceType = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsErrorDestDeviceType = Protocol.ParseUInt32(ref pkt.block, ref index);
                statsSizeofLastTxPacket = Protocol.ParseUInt32(ref pkt.block, ref index);

                // Only one timestamp appears in the camera block, compared with two in the RTU
                // block.
                currentDateTime.Parse(ref pkt.block, ref index);

                numImages = Protocol.ParseUInt16(ref pkt.block, ref index);
                // The camera's base fields mix single-byte bools and enum bytes. Each ParseBool
                // consumes one position, as its use on the failure flags below shows.
                requestHandsetOptions = Protocol.ParseBool(ref pkt.block, ref index);
                clientState = (eClientState)Protocol.ParseByte(ref pkt.block, ref index);
                clientStatus = (eClientStatus)Protocol.ParseByte(ref pkt.block, ref index);

                for (int i = 0; i < ipAddress.Length; i++)
                    ipAddress[i] = Protocol.ParseByte(ref pkt.block, ref index);

                cellState = (eCellState)Protocol.ParseByte(ref pkt.block, ref index);
                cellStatus = (eCellStatus)Protocol.ParseByte(ref pkt.block, ref index);
                cellMode = (eCellMode)Protocol.ParseByte(ref pkt.block, ref index);
                gpsState = (eGpsState)Protocol.ParseByte(ref pkt.block, ref index);
                gpsAssist = (eGpsAssist)Protocol.ParseByte(ref pkt.block, ref index);
                gpsData.Parse(ref pkt.block, ref index);

                cellSignal = Protocol.ParseByte(ref pkt.block, ref index);
                wdmsFailCount = Protocol.ParseUInt16(ref pkt.block, ref index);
                lowCellSignalCount = Protocol.ParseUInt16(ref pkt.block, ref index);

                // Interlock state, three colour LED levels and the IR LED state are one byte each,
                // cast without validation.
                interlockState = (InterlockState)Protocol.ParseByte(ref pkt.block, ref index);
                greenLedState = (LedState)Protocol.ParseByte(ref pkt.block, ref index);
                redLedState = (LedState)Protocol.ParseByte(ref pkt.block, ref index);
                blueLedState = (LedState)Protocol.ParseByte(ref pkt.block, ref index);
                irLedState = (eIrLedState)Protocol.ParseByte(ref pkt.block, ref index);

                currentGain = Protocol.ParseUInt16(ref pkt.block, ref index);
                currentExposure = Protocol.ParseUInt16(ref pkt.block, ref index);
                currentBin = Protocol.ParseUInt16(ref pkt.block, ref index);

                // The count comes from failures.Length (14), one byte per entry.
                for (int i = 0; i < failures.Length; i++)
                    failures[i] = Protocol.ParseBool(ref pkt.block, ref index);
                // Read as its own byte, not computed from the entries above, so it can disagree
                // with them.
                failurePresent = Protocol.ParseBool(ref pkt.block, ref index);
                audioPlaying = Protocol.ParseBool(ref pkt.block, ref index);
                clstStatus = (eClstStatus)Protocol.ParseByte(ref pkt.block, ref index);

                // The MEID arrives as two 32-bit words, stored separately and never combined here.
                meidPrefix = Protocol.ParseUInt32(ref pkt.block, ref index);
                meidSuffix = Protocol.ParseUInt32(ref pkt.block, ref index);

                savingImage = Protocol.ParseBool(ref pkt.block, ref index);
                handsetConnected = Protocol.ParseBool(ref pkt.block, ref index);
                nextUnsentImageToHandset = Protocol.ParseUInt16(ref pkt.block, ref index);
                readyForPowerDown = Protocol.ParseBool(ref pkt.block, ref index);

                currentReferenceNumber = Protocol.ParseUInt32(ref pkt.block, ref index);
                // Relay and handset event pairs, each decoded by the nested Parse and advancing
                // index.
                newEventForRelay.Parse(ref pkt.block, ref index);
                ackEventForRelay.Parse(ref pkt.block, ref index);
                newEventForHandset.Parse(ref pkt.block, ref index);
                ackEventForHandset.Parse(ref pkt.block, ref index);
                numEvents = Protocol.ParseUInt32(ref pkt.block, ref index);

                // Layout 5 adds one bool at the end of the base data.
                if (preamble.layout >= 5)
                    requestCameraOptions = Protocol.ParseBool(ref pkt.block, ref index);

                // Layout 6 adds the hardware id and a float temperature as a pair.
                if (preamble.layout >= 6)
                {
                    hwIdentifier = (eHwIdentifier)Protocol.ParseByte(ref pkt.block, ref index);
                    temperature = Protocol.ParseFloat(ref pkt.block, ref index);
                }

                // Layout 7 adds a 32-bit image count. numImages still holds the 16-bit value read
                // earlier.
                if (preamble.layout >= 7)
                    numImages32 = Protocol.ParseUInt32(ref pkt.block, ref index);

                if (preamble.layout >= 8)
                    baseAddress = Protocol.ParseUInt32(ref pkt.block, ref index);

                if (preamble.layout >= 9)
                    bootVersion = Protocol.ParseUInt32(ref pkt.block, ref index);

                // Layout 10 adds a 20-byte cell identifier, an RTU event pair, a 32-bit image
                // index, and one flag byte.
                if (preamble.layout >= 10)
                {
                    for (int i = 0; i < cellIdArray.Length; i++)
                        cellIdArray[i] = Protocol.ParseByte(ref pkt.block, ref index);
                    // Decodes all 20 bytes and then strips every NUL byte. For example, "A1B2"
                    // followed by 16 zero bytes becomes "A1B2".
                    cellIdentifier = Encoding.ASCII.GetString(cellIdArray, 0, cellIdArray.Length);
                    cellIdentifier = cellIdentifier.Replace("\0", String.Empty);

                    newEventForRtu.Parse(ref pkt.block, ref index);
                    ackEventForRtu.Parse(ref pkt.block, ref index);
                    nextUnsentImageToRtu = Protocol.ParseUInt32(ref pkt.block, ref index);

                    // Only bits 0x01 and 0x02 carry meaning, and the remaining six are ignored.
                    byte bits = Protocol.ParseByte(ref pkt.block, ref index);
                    wdmsDisabled = ((bits & 0x01) != 0);
                    cellPowerMonitor = ((bits & 0x02) != 0);
                }
            }

            /// <summary>
            /// Same scan as the RTU version, but over 14 CameraFailures entries, with one bool per
            /// failure instead of a bit. It returns an empty list when none are set.
            /// </summary>
            public List<CameraFailures> GetFailureList()
            {
                List<CameraFailures> list = new List<CameraFailures>();

                for (int i = 0; i < (int)CameraFailures.FAILED_NUMBER_CAMERA_ORDINALS; i++)
                {
                    if (failures[i])
                        list.Add((CameraFailures)i);
                }
                return list;
            }

            /// <summary>
            /// These enums repeat RtuStatus's member lists but are separate nested types, so values
            /// move between the two classes only by cast. Implicit values 0 to 22 match the
            /// received byte.
            /// </summary>
            public enum eClientState
            {
                POWER_OFF,
                OFF,
                CELL_INITIALIZE,
                GET_MEID,
                NETWORK_REGISTRATION,
                ENABLE_GPS,
                GET_SIGNAL_STRENGTH,
                GET_LOCATION,
                CONNECT,
                SEND_STATUS,
                WAIT_FOR_STATUS_ACK,
                SEND_UNSENT_ITEMS,
                SEND_EVENT,
                WAIT_FOR_EVENT_ACK,
                SEND_IMAGE,
                SEND_IMAGE_DATA,
                WAIT_FOR_IMAGE_DATA_ACK,
                ENTER_COMMAND_MODE_WAIT,
                FAILED,
                PREPARE_TO_POWER_DOWN,
                WAIT_FOR_FIX,
                WAIT_FOR_CELLULAR,
                WAIT
            }

            public enum eClientStatus
            {
                UNINITIALIZED,
                CONNECTED
            }

            public enum eCellState
            {
                OFF,
                POWER_UP,
                INIT,
                ENABLE_GPS,
                WAIT_FOR_GPS,
                NETWORK_REG,
                CONNECT,
                CONNECTED,
                GPS_ONLY_MODE,
                COMPLETE,
                FAILED
            }

            public enum eCellStatus
            {
                OFF,
                ON,
                UNINITIALIZED,
                INITIALIZED,
                RESPONDING,
                NOT_RESPONDING,
                REGISTERED,
                CONNECTED
            }

            public enum eCellMode
            {
                COMMAND,
                DATA
            }

            public enum eGpsState
            {
                OFF,
                POWER_UP,
                INIT,
                RUNNING,
                FAILED,
                COMPLETE
            }

            public enum eGpsAssist
            {
                OFF,
                ON
            }

            /// <summary>
            /// Members 0 to 22 are implicit in declaration order, and DIAGNOSTIC_TEST is fixed at
            /// 250. Received bytes 23 to 249 decode to unnamed numbers.
            /// </summary>
            public enum InterlockState
            {
                OFF,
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
                DIAGNOSTIC_TEST = 250
            }

            public enum eIrLedState
            {
                OFF = 0,
                ON = 1
            }

            /// <summary>
            /// Brightness levels 0 to 3, one byte per LED.
            /// </summary>
            public enum LedState
            {
                OFF,
                LOW,
                MEDIUM,
                HIGH
            }

            public enum eClstStatus
            {
                NOP,
                RUNNING,
                PASSED,
                FAILED
            }

            /// <summary>
            /// Each member's value is its index in failures and the order of its byte on the wire.
            /// The sentinel (14) sizes the array and bounds GetFailureList.
            /// </summary>
            public enum CameraFailures
            {
                I2C,
                DEBUG_PORT,
                PROTOCOL_PORT,
                CELL_GPS_PORT,
                FACTORY_BLOCK,
                SD_FAILURE,
                SENSOR,
                CELL_COVERAGE,
                GPS_BATTERY,
                SD_NINETY_PCT_FULL,
                SD_FULL,
                STATUS_BLOCK,
                EXT_SRAM,
                OPTIONS_BLOCK,
                FAILED_NUMBER_CAMERA_ORDINALS
            }

            /// <summary>
            /// Two names share 0x7F, so printing that value may show either name.
            /// </summary>
            public enum eHwIdentifier
            {
                HW_ID_STD_CAM_REV_A = 0,
                HW_ID_STD_CAM_REV_B = 1,
                HW_ID_STD_CAM_REV_C = 2,
                HW_ID_STD_CAM_REV_D = 3,
                HW_ID_MINIMUM_MINI_CAM_ID = 0x7f,   // this is the minimum id of a mini-camera
                HW_ID_MINI_CAM_REV_A = 0x7f,
            }

            /// <summary>
            /// Cached per instance on first ToString. Reflection does not promise declaration
            /// order, so dump order may differ from the order in the source.
            /// </summary>
            private System.Reflection.PropertyInfo[] _PropertyInfos = null;
            /// <summary>
            /// Same dump logic as RtuStatus.ToString: one line per public property, with collection
            /// elements indexed from 0.
            /// </summary>
            override public string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                StringBuilder sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        var collectionItems = value as System.Collections.IEnumerable;

                        int item = 0;
                        foreach (var v in collectionItems)
                        {
                            sb.AppendLine(item++ + ": " + v.ToString());
                        }
                    }
                }

                sb.AppendLine("----------------------------------------------------------------------");

                return sb.ToString();
            }

        }
    }
}
