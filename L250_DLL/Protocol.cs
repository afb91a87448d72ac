/*
 * Builds and reads the byte frames of a packet protocol. A GenericPkt pairs a 21-byte
 * PacketPreamble header with a payload block. GenericPkt.ToByteArray places the serialized header
 * in front of a chosen number of block bytes. Inside a block, BlockPreamble.Parse and the static
 * Parse helpers read fields in turn from one byte array. Each helper returns a value and moves a
 * caller-owned index past it, so fields must be read in their exact wire order. HandsetStatus is a
 * large status record headed by a BlockPreamble, and the reflection-based ToString methods print
 * public properties as name: value lines.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;
using System.Reflection;

namespace L250_DLL
{
    public partial class Protocol
    {
        public const string TARGET_PROTOCOL_VERSION = "1.11X";

        /// <summary>
        /// Upper bound on a packet payload. It is the default length of GenericPkt.block, and
        /// GetByteAtIndex and SetByteAtIndex check it together with the real array length.
        /// </summary>
        public const UInt32 LARGEST_BLOCK_SIZE = 1200;

        /// <summary>Frame delimiters: STX, the magic number 0xC613 sent low byte first, and ETX.</summary>
        public const byte STX = 0x02;
        /// <summary>
        /// These two bytes follow the order in which PacketPreamble.ToByteArray emits magicNumber.
        /// BinaryWriter writes a ushort low byte first, so 0xC613 goes out as 0x13 and then 0xC6,
        /// right after the stx byte.
        /// </summary>
        public const byte MAGIC_NUM_13 = 0x13;
        public const byte MAGIC_NUM_C6 = 0xC6;
        public const byte ETX = 0x03;

        /// <summary>
        /// Holds one packet: the header in pktPreamble, the payload in block and a 16-bit crc. The
        /// block is normally LARGEST_BLOCK_SIZE bytes, but a copy takes the source block's length,
        /// which can differ. That is why the index checks below test both limits.
        /// </summary>
        public class GenericPkt
        {
            public PacketPreamble pktPreamble;
			public byte[] block;
			/// <summary>
			/// ToByteArray does not write this value; it is kept apart from the assembled bytes.
			/// </summary>
			public UInt16 crc { get; set; }

			/// <summary>
			/// Per-instance cache for ToString, filled on the first call. GetProperties returns
			/// only properties, so the printout lists crc but not the pktPreamble and block fields.
			/// </summary>
			private PropertyInfo[] _PropertyInfos = null;

			/// <summary>
            /// Constructor
            /// </summary>
            public GenericPkt()
            {
                // Starts with a default header, a zero-filled payload of the full
                // LARGEST_BLOCK_SIZE bytes and a crc of zero.
                pktPreamble = new PacketPreamble();
                block = new byte[LARGEST_BLOCK_SIZE];
                crc = 0x0000;
            }

            /// <summary>
            /// Copy constructor. The header is copied field by field through the PacketPreamble
            /// copy constructor, and the payload is cloned into a new array of the same length, so
            /// later changes to the copy leave the source untouched. A null pkt throws
            /// NullReferenceException at the first read of pkt.pktPreamble.
            /// </summary>
            public GenericPkt(GenericPkt pkt)
            {
                pktPreamble = new PacketPreamble(pkt.pktPreamble);
                if (pkt.block != null)
                {
                    block = new byte[pkt.block.Length];
                    Array.Copy(pkt.block, block, pkt.block.Length);
                }
                else
                {
                    // A source with no block gets a fresh zero-filled payload of
                    // LARGEST_BLOCK_SIZE bytes, as the default constructor does.
                    block = new byte[LARGEST_BLOCK_SIZE];
                }
                crc = pkt.crc;
            }

            public Byte GetByteAtIndex(uint index)
            {
                // The bound is LARGEST_BLOCK_SIZE and also block.Length. An index at or past either
                // reads as 0 instead of throwing, so a returned 0 does not show whether the index
                // was in range.
                if (index < LARGEST_BLOCK_SIZE && index < block.Length)
                {
                    return block[index];
                }
                return 0x00;
            }

            /// <summary>
            /// Returns 1 when the byte is stored and -1 when index is at or past
            /// LARGEST_BLOCK_SIZE or the block length. Out-of-range writes are dropped without an exception.
            /// </summary>
            public Int32 SetByteAtIndex(byte c, uint index)
            {
                if (index < LARGEST_BLOCK_SIZE && index < block.Length)
                {
                    block[index] = c;
                    return 1;
                }
                else
                {
                    return -1;
                }
            }

			/// <summary>
			/// Serializes the header followed by the first blockSize bytes of block. The result is
			/// pktPreamble.Size() + blockSize + 3 bytes long, and this method leaves the last three
			/// bytes zero. Example: blockSize 10 gives 21 + 10 + 3 = 34 bytes, with the header in
			/// 0..20, the payload in 21..30 and zeros in 31..33. blockSize is used as given and is
			/// not compared with pktPreamble.blockLength.
			/// </summary>
			public Byte[] ToByteArray(int blockSize)
			{
				if (blockSize > 0)
				{
					// This check runs only for a positive size. blockSize 0 yields the header plus
					// three zero bytes. A negative blockSize either makes the array allocation
					// throw or makes the block copy throw on its negative count.
					if (block == null || block.Length < blockSize)
					{
						throw new System.IO.InvalidDataException("Packet block is too small when assembling " + pktPreamble.pktType + ". Required " + blockSize + ", actual " + (block == null ? "null" : block.Length.ToString()) + ".");
					}
				}
				Byte[] theResult = new Byte[pktPreamble.Size() + blockSize + 3];
				// Assumes the serialized header is exactly Size() bytes long. If the writes in
				// PacketPreamble.ToByteArray change length without a matching change to size, the
				// payload lands at the wrong offset or the copy throws.
				Buffer.BlockCopy(pktPreamble.ToByteArray(), 0, theResult, 0, pktPreamble.Size());

				// Always copies from the start of block, never from an offset; with blockSize 0
				// nothing is copied.
				Buffer.BlockCopy(block, 0, theResult, pktPreamble.Size(), blockSize);
				return theResult;
			}

			/// <summary>
			/// Turns the packet into a string containing newline seperated
			/// name: value pairs of all class properties, intended for user frendly viewing
			/// </summary>
			public override string ToString()
			{
				// The reflection lookup runs once per instance, and later calls reuse the cached
				// array.
				if (_PropertyInfos == null)
					_PropertyInfos = this.GetType().GetProperties();
				StringBuilder sb = new StringBuilder();

				foreach (var info in _PropertyInfos)
				{
					// A null property value prints as (null) rather than throwing when ToString is
					// called on it.
					var value = info.GetValue(this, null) ?? "(null)";
					sb.AppendLine(info.Name + ": " + value.ToString());
				}
				sb.AppendLine("----------------------------------------------------------------------");
				return sb.ToString();
			}
		};

        //-----------------------------------------------------------
        public class PacketPreamble
        {
			private PropertyInfo[] _PropertyInfos = null;

			//custom properties
            public byte stx { get; set; }
            /// <summary>
            /// Header fields in wire order. pktType, sourceDevice and destDevice are cast to a
            /// single byte when written, so only their low 8 bits reach the wire.
            /// </summary>
            public ushort magicNumber { get; set; }
            public PacketType pktType { get; set; }
            public DeviceType sourceDevice { get; set; }
            public uint sourceSerial { get; set; }
            public DeviceType destDevice { get; set; }
            public uint destSerial { get; set; }
            public byte pktNumber { get; set; }
            public ushort fwVersion { get; set; }
            public ushort expectMorePackets { get; set; }
            public ushort blockLength { get; set; }
            /// <summary>
            /// Fixed length, not computed: 1 (stx) + 2 (magicNumber) + 1 + 1 + 4 (sourceSerial) + 1
            /// + 4 (destSerial) + 1 (pktNumber) + 2 + 2 + 2 = 21 bytes, which matches what
            /// ToByteArray writes. Adding or resizing a field means changing this value as well.
            /// </summary>
            ushort size = 21;

            /// <summary>
            /// Constructor
            /// </summary>
            public PacketPreamble()
            {
                // stx and magicNumber start at zero. A header serialized without setting them
                // therefore begins 00 00 00 rather than STX and the two magic bytes.
                stx = 0x00;
                magicNumber = 0x0000;
                pktType = PacketType.PRO_LAST_PKT_TYPE;
                sourceDevice = DeviceType.PRO_NULL_DEVICE;
                sourceSerial = 0x00000000;
                destDevice = DeviceType.PRO_NULL_DEVICE;
                destSerial = 0x00000000;
                pktNumber = 0x00;
                fwVersion = 0x0000;
                expectMorePackets = 0x0000;
                blockLength = 0x0000;
            }

            /// <summary>
            /// Copies each property one by one. size is not copied because no shown code changes it
            /// from 21.
            /// </summary>
            public PacketPreamble(PacketPreamble pkt)
            {
                stx = pkt.stx;
                magicNumber = pkt.magicNumber;
                pktType = pkt.pktType;
                sourceDevice = pkt.sourceDevice;
                sourceSerial = pkt.sourceSerial;
                destDevice = pkt.destDevice;
                destSerial = pkt.destSerial;
                pktNumber = pkt.pktNumber;
                fwVersion = pkt.fwVersion;
                expectMorePackets = pkt.expectMorePackets;
                blockLength = pkt.blockLength;
            }

            /// <summary>
            /// Returns size in bytes of the packet preamble.
            /// </summary>
            public ushort Size() { return size; }

            /// <summary>
            /// Writes the fields in wire order through a BinaryWriter, which puts multi-byte values
            /// in little-endian order. For example, sourceSerial 0x00000102 goes out as 02 01 00
            /// 00. The byte count equals Size() only while this sequence and the size field agree.
            /// </summary>
            public Byte[] ToByteArray()
            {
                MemoryStream memoryStream = new MemoryStream();
                BinaryWriter writer = new BinaryWriter(memoryStream);

                // Very first thing we send is the start of text
                writer.Write(stx);

                writer.Write(magicNumber);
                writer.Write((Byte)pktType);
                writer.Write((Byte)sourceDevice);
                writer.Write(sourceSerial);
                writer.Write((Byte)destDevice);
                writer.Write(destSerial);
                writer.Write(pktNumber);
                writer.Write(fwVersion);
                writer.Write(expectMorePackets);
                writer.Write(blockLength);
                // ToArray returns only the bytes written, not the stream's spare capacity, so the
                // result is exactly the serialized header.
                return memoryStream.ToArray();
            }




			/// <summary>
			/// Turns the packet into a string containing newline seperated
			/// name: value pairs of all class properties, intended for user frendly viewing
			/// </summary>
			public override string ToString()
			{
				// Lists only public properties, so the private size field and the cache do not
				// appear.
				if (_PropertyInfos == null)
					_PropertyInfos = this.GetType().GetProperties();
				StringBuilder sb = new StringBuilder();

				foreach (var info in _PropertyInfos)
				{
					var value = info.GetValue(this, null) ?? "(null)";
					sb.AppendLine(info.Name + ": " + value.ToString());
				}
				sb.AppendLine("----------------------------------------------------------------------");
				return sb.ToString();
			}
		};

       //-----------------------------------------------------------
        public class BlockPreamble
        {
			/// <summary>
			/// Cache for ToString. A BlockPreamble is a 7-byte header at the start of a data block:
			/// a 4-byte magic number (HandsetStatus uses PRO_MAGIC_NUMBER_HANDSET_STATUS), a layout
			/// byte and a 2-byte length.
			/// </summary>
			private PropertyInfo[] _PropertyInfos = null;

			//custom properties
			public MagicNumber magicNumber { get; set; }
            public byte layout { get; set; }
            public UInt16 length { get; set; }

            public BlockPreamble()
            {
                magicNumber = 0;
                layout = 0;
                length = 0;
            }

            /// <summary>
            /// Reads the three fields starting at index and leaves index 7 bytes further on, at the
            /// first byte after this header. Example: from index 0, the magic number comes from
            /// bytes 0..3, layout from byte 4 and length from bytes 5..6, and index ends at 7. If
            /// fewer than 7 bytes remain, a helper throws partway through and index stays just past
            /// the fields already read.
            /// </summary>
            public void Parse(ref byte[] block, ref int index)
            {
                magicNumber = (MagicNumber)ParseInt32(ref block, ref index);
                layout = ParseByte(ref block, ref index);
                length = ParseUInt16(ref block, ref index);
            }

            /// <summary>
            /// Writes the same 4 + 1 + 2 byte layout that Parse reads, in the same order. The magic
            /// number is written as UInt32 and read back as Int32, and both carry the same 32 bits,
            /// so on a little-endian host Parse from index 0 restores these values.
            /// </summary>
            public Byte[] ToByteArray()
            {
                MemoryStream memoryStream = new MemoryStream();
                BinaryWriter writer = new BinaryWriter(memoryStream);

                writer.Write((UInt32)magicNumber);
                writer.Write(layout);
                writer.Write(length);

                return memoryStream.ToArray();
            }

			/// <summary>
			/// Turns the packet into a string containing newline seperated
			/// name: value pairs of all class properties, intended for user frendly viewing
			/// </summary>
			public override string ToString()
			{
				if (_PropertyInfos == null)
					_PropertyInfos = this.GetType().GetProperties();
				StringBuilder sb = new StringBuilder();

				foreach (var info in _PropertyInfos)
				{
					var value = info.GetValue(this, null) ?? "(null)";
					// Unlike the other ToString methods, each line ends with an extra space before
					// the newline.
					sb.AppendLine(info.Name + ": " + value.ToString() + " ");
				}
				sb.AppendLine("----------------------------------------------------------------------");
				return sb.ToString();
			}
		}



        /// <summary>
        /// Holds a recallEvent value and a maxOccurence count as public fields; the empty
        /// constructor leaves both at zero.
        /// </summary>
        public class RepeatedEventRecallConfig
        {
            public ushort recallEvent;
            public byte maxOccurence;

            public RepeatedEventRecallConfig() 
            {
            }
        }



        //-----------------------------------------------------------
        public partial class HandsetStatus
        {
			/// <summary>
			/// Cache of reflected property info for this instance; it starts null.
			/// </summary>
			private PropertyInfo[] _PropertyInfos = null;

			

			//custom properties
			public BlockPreamble preamble { get;  set; }
            /// <summary>
            /// One flag per failure slot. The default constructor allocates 54 of them, all false.
            /// </summary>
            public bool[] failures { get; set; }
            public bool failurePresent { get;  set; }
            public UInt32 testActive { get;  set; }
            public HandsetState state { get;  set; }
            public HandsetBasicState basicState { get;  set; }
            public eHeaterState heaterState { get;  set; }
            public eCellHeatLevel cellHeatLevel { get;  set; }
            public eClstStatus clstStatus { get;  set; }
            public float voltageIn { get;  set; }
            public float lithBattVoltage { get;  set; }
            public float hwRevision { get;  set; }
            public float fcCaseTemp { get;  set; }
            public float breathTemp { get;  set; }
            public float unitCaseTemp { get;  set; }
            public float cellTempSetPoint { get;  set; }
            public float pressureTemp { get;  set; }
            public Int32 caseTemp { get;  set; }
            public eRestriction restriction { get;  set; }
            public Override overrideActiveType { get;  set; }
            public byte numHighBacs { get;  set; }
            public byte numAborts { get;  set; }
            public byte numStartAttempts { get;  set; }
            public byte numLockouts { get;  set; }
            public byte numVio { get;  set; }
            public byte numVioFails { get;  set; }
            public byte numVio2ndAttempts { get;  set; }
            public byte numVioStart { get;  set; }
            public byte numVioStartRefused { get;  set; }
            public byte numVioStartFailed { get;  set; }
            public byte numVioRunningRetest { get;  set; }
            public byte numVioRrtRefused { get;  set; }
            public byte numVioRrtFailed { get;  set; }
            public byte numVioRrtEngineOff { get;  set; }
            public byte numVioHighBac { get;  set; }
            public byte numVioLockout { get;  set; }
            public byte numVioHsDisconnect { get;  set; }
            public byte numVioRelayDisconnect { get;  set; }
            public byte numVioCamDisconnect { get;  set; }
            public byte numVioArrivalTest { get;  set; }
            public byte numVioTimedFail { get;  set; }
            public byte numVioTimedHighBacFail { get;  set; }
            public byte whichLockoutPeriod { get;  set; }
            public byte bankedLockoutBits { get;  set; }
            public byte numRetestAttempts { get;  set; }
            public bool lockoutForRelaySerialMate { get;  set; }
            public bool lockoutForCamSerialMate { get;  set; }
            public bool lockoutForService { get;  set; }
            public bool lockoutForBypass { get;  set; }
            public bool lockoutForVio { get;  set; }
            public bool lockoutForEventLogFull { get;  set; }
            public bool lockoutForFailure { get;  set; }
            public bool lockoutTemporary { get;  set; }
            public bool drivingRestricted { get;  set; }
            public bool immobilized { get;  set; }
            public bool dstActive { get;  set; }
            public DateTime250 currentDateTime { get;  set; }
            public DateTime250 lastServiceDate { get;  set; }
            public DateTime250 maxAttemptsResetDate { get;  set; }
            public DateTime250 tempLockoutDate { get;  set; }
            public DateTime250 bypassEndDate { get;  set; }
            public DateTime250 lockoutForEventLogFullDate { get;  set; }
            public DateTime250 lockoutForFailureDate { get;  set; }
            public DateTime250 lockoutForBypassDate { get;  set; }
            public DateTime250 lockoutForVioDate { get;  set; }
            public DateTime250 lockoutForServiceDate { get;  set; }
            public Event lastEventFromRelay { get;  set; }
			public Events lastEventLogged { get;  set; }
			public float fcBaseLatched { get;  set; }
            public float fcBasePhysical { get;  set; }
            public bool testFinished { get;  set; }
            public bool calFinished { get;  set; }
            public float brac { get;  set; }
            public UInt16 brac16 { get;  set; }
            public UInt32 humLevel { get;  set; }
            public Int32 currentBreathPressure { get;  set; }
            public Int32 currentAmbientPressure { get;  set; }
            public Events initialDeviceFailure { get;  set; }
            public byte keypadStatus { get;  set; }
            public bool solenoidPulled { get;  set; }
            public UInt32 commStatAddrMatch { get;  set; }
            public UInt32 commStatErrorMagicNum { get;  set; }
            public UInt32 commStatErrorPktType { get;  set; }
            public UInt32 commStatMainCycleCount { get;  set; }
            public UInt32 commStatTxPackets { get;  set; }
            public UInt32 commStatErrorStx { get;  set; }
            public UInt32 commStatErrorBlockLen { get;  set; }
            public UInt32 commStatErrorEtx { get;  set; }
            public UInt32 commStatErrorCrc { get;  set; }
            public UInt32 commStatNumPacketsOk { get;  set; }
            public UInt32 commStatErrorSrcDevice { get;  set; }
            public UInt32 commStatErrorDestDevice { get;  set; }
            public UInt32 commStatSizeofLastTx { get;  set; }
            public UInt32 acsmTimer { get;  set; }
            public UInt32 currentDynamicWarmPerSec { get;  set; }
            public byte battSaverCount { get;  set; }
            public bool firmwareReset { get;  set; }
            public UInt16 fcGainSetting { get;  set; }
            public byte fcAlcRespIdx { get;  set; }
            public UInt16 fcSensorValue { get;  set; }
            public byte seq { get;  set; }
            public byte inverseSeq { get;  set; }
            public byte blockRead { get;  set; }
            public UInt16 numImages { get;  set; }
            public uint numEvents { get;  set; }
            public Event newEventForRelay { get;  set; }
            public Event ackEventForRelay { get;  set; }
            public Event newEventForCamera { get;  set; }
            public Event ackEventForCamera { get;  set; }
            public bool newHandsetOptionsRelay { get;  set; }
            public bool newHandsetOptionsCamera { get;  set; }
            public bool newCameraOptionsRelay { get;  set; }
            public bool newCameraOptionsCamera { get;  set; }
            public byte numVtcStartAttempts { get;  set; }
            public byte numVtcRetestAttmpts { get;  set; }
            public UInt32 numImages32 { get;  set; }
            public byte numVioProgramTestFailed { get;  set; }
            public byte numVioProgramTestRefused { get;  set; }
            public byte numVioRandomTestFailed { get;  set; }
            public byte numVioRandomTestRefused { get;  set; }
            public uint bootVersion { get;  set; }
            public ushort lastBlowTime { get;  set; }
            public ushort pumpDetectionValuye { get;  set; }
            public BluetoothInitState btAppInitState { get;  set; }
            public bool cellAppConnected { get;  set; }
            public ushort bluetoothVersion { get;  set; }
            public byte powerBoardVersion { get;  set; }
            public float pamV2BatteryVolt { get;  set; }
            public uint blowWaitTime { get;  set; }
            public byte numVioConsecutiveFails { get;  set; }
            public byte numConsecutiveFails { get;  set; }
            public DateTime250 localDateTime { get;  set; }
            public byte numVtcArrivalAtempts { get;  set; }
            public byte numVioWarnRetest { get;  set; }
            public UInt16 lastKnownRelayFirmwareVersion { get;  set; }
            public UInt16 lastKnownCameraFirmwareVersion { get;  set; }
            public UInt32 lastKnownRelaySerialNumber { get;  set; }
            public UInt32 lastKnownCameraSerialNumber { get;  set; }
            public uint cameraPhotoCount { get;  set; }
            public Event newEventForRtu { get;  set; }
            public Event ackEventForRtu { get;  set; }
            public UInt16 lastKnownRtuFirmwareVersion { get;  set; }
            public uint lastKnownRtuSerialNumber { get;  set; }
            public bool newCameraOptionsRtu { get;  set; }
            public bool newHandsetOptionsRtu { get;  set; }
            public bool bLockoutForRtuSerialMate { get;  set; }


            /// <summary>
            /// Constructor
            /// </summary>
            public HandsetStatus()
            {
                // Creates the block header tagged with the handset-status magic number, with
                // layout and length left at 0. It also allocates the 54-entry failures array and a
                // fresh value for every DateTime250 and Event property. The Events-typed
                // lastEventLogged and initialDeviceFailure are not set here.
                preamble = new BlockPreamble();
                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_HANDSET_STATUS;
                failures = new bool[54];
                currentDateTime = new DateTime250();
                lastServiceDate = new DateTime250();
                maxAttemptsResetDate = new DateTime250();
                tempLockoutDate = new DateTime250();
                bypassEndDate = new DateTime250();
                lockoutForEventLogFullDate = new DateTime250();
                lockoutForFailureDate = new DateTime250();
                lockoutForBypassDate = new DateTime250();
                lockoutForVioDate = new DateTime250();
                lockoutForServiceDate = new DateTime250();
                lastEventFromRelay = new Event();
                newEventForRelay = new Event();
                ackEventForRelay = new Event();
                newEventForCamera = new Event();
                ackEventForCamera = new Event();
                newEventForRtu = new Event();
                ackEventForRtu = new Event();
                localDateTime = new DateTime250();
            }


            /// <summary>
            /// Copies each property by plain assignment. preamble and failures become the very same
            /// objects as in stat, so changing the header or a failure flag through either status
            /// changes both. _PropertyInfos is not copied, so the new instance builds its own
            /// cache.
            /// </summary>
            public HandsetStatus(HandsetStatus stat)
            {
                preamble = stat.preamble;
                failures = stat.failures;
                failurePresent = stat.failurePresent;
                testActive = stat.testActive;
                state = stat.state;
                basicState = stat.basicState;
                heaterState = stat.heaterState;
                cellHeatLevel = stat.cellHeatLevel;
                clstStatus = stat.clstStatus;
                voltageIn = stat.voltageIn;
                lithBattVoltage = stat.lithBattVoltage;
                hwRevision = stat.hwRevision;
                fcCaseTemp = stat.fcCaseTemp;
                breathTemp = stat.breathTemp;
                unitCaseTemp = stat.unitCaseTemp;
                cellTempSetPoint = stat.cellTempSetPoint;
                pressureTemp = stat.pressureTemp;
                caseTemp = stat.caseTemp;
                restriction = stat.restriction;
                overrideActiveType = stat.overrideActiveType;
                numHighBacs = stat.numHighBacs;
                numAborts = stat.numAborts;
                numStartAttempts = stat.numStartAttempts;
                numLockouts = stat.numLockouts;
                numVio = stat.numVio;
                numVioFails = stat.numVioFails;
                numVio2ndAttempts = stat.numVio2ndAttempts;
                numVioStart = stat.numVioStart;
                numVioStartRefused = stat.numVioStartRefused;
                numVioStartFailed = stat.numVioStartFailed;
                numVioRunningRetest = stat.numVioRunningRetest;
                numVioRrtRefused = stat.numVioRrtRefused;
                numVioRrtFailed = stat.numVioRrtFailed;
                numVioRrtEngineOff = stat.numVioRrtEngineOff;
                numVioHighBac = stat.numVioHighBac;
                numVioLockout = stat.numVioLockout;
                numVioHsDisconnect = stat.numVioHsDisconnect;
                numVioRelayDisconnect = stat.numVioRelayDisconnect;
                numVioCamDisconnect = stat.numVioCamDisconnect;
                numVioArrivalTest = stat.numVioArrivalTest;
                numVioTimedFail = stat.numVioTimedFail;
                numVioTimedHighBacFail = stat.numVioTimedHighBacFail;
                whichLockoutPeriod = stat.whichLockoutPeriod;
                bankedLockoutBits = stat.bankedLockoutBits;
                numRetestAttempts = stat.numRetestAttempts;
                lockoutForRelaySerialMate = stat.lockoutForRelaySerialMate;
                lockoutForCamSerialMate = stat.lockoutForCamSerialMate;
                lockoutForService = stat.lockoutForService;
                lockoutForBypass = stat.lockoutForBypass;
                lockoutForVio = stat.lockoutForVio;
                lockoutForEventLogFull = stat.lockoutForEventLogFull;
                lockoutForFailure = stat.lockoutForFailure;
                lockoutTemporary = stat.lockoutTemporary;
                drivingRestricted = stat.drivingRestricted;
                immobilized = stat.immobilized;
                dstActive = stat.dstActive;
                currentDateTime = stat.currentDateTime;
                lastServiceDate = stat.lastServiceDate;
                maxAttemptsResetDate = stat.maxAttemptsResetDate;
                tempLockoutDate = stat.tempLockoutDate;
                bypassEndDate = stat.bypassEndDate;
                lockoutForEventLogFullDate = stat.lockoutForEventLogFullDate;
                lockoutForFailureDate = stat.lockoutForFailureDate;
                lockoutForBypassDate = stat.lockoutForBypassDate;
                lockoutForVioDate = stat.lockoutForVioDate;
                lockoutForServiceDate = stat.lockoutForServiceDate;
                lastEventFromRelay = stat.lastEventFromRelay;
                lastEventLogged = stat.lastEventLogged;
                fcBaseLatched = stat.fcBaseLatched;
                fcBasePhysical = stat.fcBasePhysical;
                testFinished = stat.testFinished;
                calFinished = stat.calFinished;
                brac = stat.brac;
                brac16 = stat.brac16;
                humLevel = stat.humLevel;
                currentBreathPressure = stat.currentBreathPressure;
                currentAmbientPressure = stat.currentAmbientPressure;
                initialDeviceFailure = stat.initialDeviceFailure;
                keypadStatus = stat.keypadStatus;
                solenoidPulled = stat.solenoidPulled;
                commStatAddrMatch = stat.commStatAddrMatch;
                commStatErrorMagicNum = stat.commStatErrorMagicNum;
                commStatErrorPktType = stat.commStatErrorPktType;
                commStatMainCycleCount = stat.commStatMainCycleCount;
                commStatTxPackets = stat.commStatTxPackets;
                commStatErrorStx = stat.commStatErrorStx;
                commStatErrorBlockLen = stat.commStatErrorBlockLen;
                commStatErrorEtx = stat.commStatErrorEtx;
                commStatErrorCrc = stat.commStatErrorCrc;
                commStatNumPacketsOk = stat.commStatNumPacketsOk;
                commStatErrorSrcDevice = stat.commStatErrorSrcDevice;
                commStatErrorDestDevice = stat.commStatErrorDestDevice;
                commStatSizeofLastTx = stat.commStatSizeofLastTx;
                acsmTimer = stat.acsmTimer;
                currentDynamicWarmPerSec = stat.currentDynamicWarmPerSec;
                battSaverCount = stat.battSaverCount;
                firmwareReset = stat.firmwareReset;
                fcGainSetting = stat.fcGainSetting;
                fcAlcRespIdx = stat.fcAlcRespIdx;
                fcSensorValue = stat.fcSensorValue;
                seq = stat.seq;
                inverseSeq = stat.inverseSeq;
                blockRead = stat.blockRead;
                numImages = stat.numImages;
                numEvents = stat.numEvents;
                newEventForRelay = stat.newEventForRelay;
                ackEventForRelay = stat.ackEventForRelay;
                newEventForCamera = stat.newEventForCamera;
                ackEventForCamera = stat.ackEventForCamera;
                newHandsetOptionsRelay = stat.newHandsetOptionsRelay;
                newHandsetOptionsCamera = stat.newHandsetOptionsCamera;
                newCameraOptionsRelay = stat.newCameraOptionsRelay;
                newCameraOptionsCamera = stat.newCameraOptionsCamera;

                numVtcStartAttempts = stat.numVtcStartAttempts;
                numVtcRetestAttmpts = stat.numVtcRetestAttmpts;
                numImages32 = stat.numImages32;
                numVioProgramTestFailed = stat.numVioProgramTestFailed;
                numVioProgramTestRefused = stat.numVioProgramTestRefused;
                numVioRandomTestFailed = stat.numVioRandomTestFailed;
                numVioRandomTestRefused = stat.numVioRandomTestRefused;
                bootVersion = stat.bootVersion;
                lastBlowTime = stat.lastBlowTime;
                pumpDetectionValuye = stat.pumpDetectionValuye;
                btAppInitState = stat.btAppInitState;
                cellAppConnected = stat.cellAppConnected;
                bluetoothVersion = stat.bluetoothVersion;
                powerBoardVersion = stat.powerBoardVersion;
                pamV2BatteryVolt = stat.pamV2BatteryVolt;
                blowWaitTime = stat.blowWaitTime;
                numVioConsecutiveFails = stat.numVioConsecutiveFails;
                numConsecutiveFails = stat.numConsecutiveFails;
                localDateTime = stat.localDateTime;
                numVtcArrivalAtempts = stat.numVtcArrivalAtempts;
                numVioWarnRetest = stat.numVioWarnRetest;
                lastKnownRelayFirmwareVersion = stat.lastKnownRelayFirmwareVersion;
                lastKnownCameraFirmwareVersion = stat.lastKnownCameraFirmwareVersion;
                lastKnownRelaySerialNumber = stat.lastKnownRelaySerialNumber;
                lastKnownCameraSerialNumber = stat.lastKnownCameraSerialNumber;
                cameraPhotoCount = stat.cameraPhotoCount;
                newEventForRtu = stat.newEventForRtu;
                ackEventForRtu = stat.ackEventForRtu;
                lastKnownRtuFirmwareVersion = stat.lastKnownRtuFirmwareVersion;
                lastKnownRtuSerialNumber = stat.lastKnownRtuSerialNumber;
                newCameraOptionsRtu = stat.newCameraOptionsRtu;
                newHandsetOptionsRtu = stat.newHandsetOptionsRtu;
                bLockoutForRtuSerialMate = stat.bLockoutForRtuSerialMate;
            }

        };



        /// <summary>
        /// Reads a 4-byte float at index and moves index on by 4. BitConverter uses the host's byte
        /// order, which on little-endian hosts matches the layout BinaryWriter produces. If fewer
        /// than 4 bytes remain it throws before index moves.
        /// </summary>
        static private float ParseFloat(ref byte[] block, ref int index)
        {
            var ret = BitConverter.ToSingle(block, index);
            index += sizeof(float);
            return ret;
        }

        /// <summary>
        /// Reads one byte. An index at or past the end throws IndexOutOfRangeException, and index
        /// is not advanced.
        /// </summary>
        static private byte ParseByte(ref byte[] block, ref int index)
        {
            byte ret = block[index];
            index += 1;
            return ret;
        }

        /// <summary>
        /// The 2-byte form of the same pattern. Bytes 0x34, 0x12 at index read as 0x1234 on a
        /// little-endian host, and index grows by 2.
        /// </summary>
        static private UInt16 ParseUInt16(ref byte[] block, ref int index)
        {
            var ret = BitConverter.ToUInt16(block, index);
            index += sizeof(UInt16);
            return ret;
        }

        /// <summary>
        /// Unsigned 4-byte read that advances index by 4. It reads the same bits as ParseInt32, but
        /// values above 0x7FFFFFFF stay positive.
        /// </summary>
        private static UInt32 ParseUInt32(ref byte[] block, ref int index)
        {
            var ret = BitConverter.ToUInt32(block, index);
            index += sizeof(UInt32);
            return ret;
        }

        /// <summary>
        /// 8-byte unsigned read; the block needs at least index + 8 bytes, and index grows by 8.
        /// </summary>
        static private UInt64 ParseUInt64(ref byte[] block, ref int index)
        {
            var ret = BitConverter.ToUInt64(block, index);
            index += sizeof(UInt64);
            return ret;
        }

        /// <summary>
        /// sizeof(bool) is 1, so one byte is consumed. BitConverter.ToBoolean returns true for any
        /// nonzero byte, not just 1.
        /// </summary>
        static private bool ParseBool(ref byte[] block, ref int index)
        {
            var ret = BitConverter.ToBoolean(block, index);
            index += sizeof(bool);
            return ret;
        }

        /// <summary>
        /// Reinterprets the byte as signed, in the default unchecked context: 0xFF becomes -1 and
        /// 0x80 becomes -128.
        /// </summary>
        static private SByte ParseSByte(ref byte[] block, ref int index)
        {
            var ret = (SByte)block[index];
            index += sizeof(SByte);
            return ret;
        }

        /// <summary>
        /// Signed 2-byte read. Bytes 0xFF, 0xFF give -1, and index grows by 2.
        /// </summary>
        static private Int16 ParseInt16(ref byte[] block, ref int index)
        {
            var ret = BitConverter.ToInt16(block, index);
            index += sizeof(Int16);
            return ret;
        }

        /// <summary>
        /// Signed 4-byte read, used by BlockPreamble.Parse for the magic number; index grows by 4.
        /// </summary>
        static private Int32 ParseInt32(ref byte[] block, ref int index)
        {
            var ret = BitConverter.ToInt32(block, index);
            index += sizeof(Int32);
            return ret;
        }

        /// <summary>
        /// Signed 8-byte read; index grows by 8 and the block needs at least index + 8 bytes.
        /// </summary>
        static private Int64 ParseInt64(ref byte[] block, ref int index)
        {
            var ret = BitConverter.ToInt64(block, index);
            index += sizeof(Int64);
            return ret;
        }

        /// <summary>
        /// Turns a fixed-size, zero-padded ASCII field into a string by stopping at the first zero
        /// byte. Example: 0x41, 0x42, 0x00, 0x43 yields AB. An array with no zero byte is decoded
        /// in full, and an empty array gives an empty string. Bytes above 0x7F decode as a question
        /// mark under ASCII.
        /// </summary>
        static private string ByteArrayToString(byte[] bytes)
        {
            int i;

            // i ends at the position of the first zero byte, or at bytes.Length when there is
            // none. It then serves as the number of bytes to decode.
            for (i = 0; i < bytes.Length; i++)
            {
                if (bytes[i] == ((char)0))
                {
                    break;
                }
            }

            return Encoding.ASCII.GetString(bytes, 0, i);
        }

        /// <summary>
        /// Convert a string to an ASCII byte array and pad with nulls to a fixed length
        /// </summary>
        static private byte[] StringToByteArray(String str, int length)
        {
            // The text is cut or zero-padded to exactly length bytes. Example: AB with length 4
            // gives 41 42 00 00, while ABCDEF with length 4 gives 41 42 43 44 with no zero at the
            // end. Characters outside ASCII become a question mark, and a null str throws
            // ArgumentNullException. A new byte array already starts as zeros, so the padding
            // branch only rewrites zeros.
            Byte[] _returnData = System.Text.Encoding.ASCII.GetBytes(str);
            byte[] _returnFixed = new byte[length];
            for (int i = 0; i < length; i++)
            {
                if (i < _returnData.Length)
                    _returnFixed[i] = _returnData[i];
                else
                    _returnFixed[i] = 0;
            }
            return _returnFixed;
        }

        /// <summary>
        /// When passed a property info intance (and by reference so one instance the method can be used for any number 
        /// of objects instantiated from the class) this returns all of the properties as a string.
        /// </summary>
        private string PropertiesToString(ref PropertyInfo[] _PropertyInfos)
        {
            // Reflects on this.GetType(), so it lists the properties of the Protocol instance it
            // is called on, not those of the nested packet classes. Unlike the nested ToString
            // methods, it appends no separator line.
            if (_PropertyInfos == null)
                _PropertyInfos = this.GetType().GetProperties();
            StringBuilder sb = new StringBuilder();

            foreach (var info in _PropertyInfos)
            {
                var value = info.GetValue(this, null) ?? "(null)";
                sb.AppendLine(info.Name + ": " + value.ToString());
            }
            return sb.ToString();
        }
    }
}
