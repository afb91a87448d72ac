/*
 * Converts the device protocol's binary blocks to typed objects and back. A block type's
 * ParseBlock reads a GenericPkt's block from offset 0, and its Parse continues from an index the
 * caller passes. Each one reads its fields in a fixed order through the Protocol.Parse helpers,
 * which share that index by ref. This lets composite types read their parts in sequence:
 * EventPacket reads a preamble and then an Event, and Event, Blow and GpsData each read a
 * DateTime250. Where a type has ToByteArray, it writes the same fields in the same order with
 * BinaryWriter. Event also splits its 16-bit id and detail words into a source device, a test type
 * and a scaled value, and Parse must run those steps in a fixed order.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Reflection;
using System.Text;
using Newtonsoft.Json;
using System.Linq;
using System.Globalization;

namespace L250_DLL
{
    public partial class Protocol
    {



        public partial class BinaryImage
        {
            /// <summary>
            /// Image payload. The constructor sizes it to BINARY_IMAGE_SIZE, and both ParseBlock
            /// and ToByteArray use this array's length, so assigning an array of another length
            /// changes how many bytes each of them handles.
            /// </summary>
            public byte[] binary { get; set; }
            //----------------------------------------------------------------------------------------------------
            public BinaryImage()
            {
                // The constructor fills the preamble so that a new image is ready to serialise:
                // layout 0, the binary-image magic number, and a length that matches BlockSize.
                this.preamble = new BlockPreamble();
                this.preamble.layout = (byte)0;
                this.preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_BINARY_IMAGE;
                // This is the same literal that BlockSize returns. The two are written separately,
                // so changing one does not change the other.
                this.preamble.length = 526;
                // Starts at the full array size. ParseBlock replaces it with the count read from
                // the block.
                this.binaryLength = BINARY_IMAGE_SIZE;
                this.binary = new byte[BINARY_IMAGE_SIZE];
            }//BinaryImage

            //----------------------------------------------------------------------------------------------------
            public void ParseBlock(ref Protocol.GenericPkt pkt)
            {
                // Reading starts at offset 0, so pkt.block must begin with this block's preamble.
                int index = 0;
                this.preamble.Parse(ref pkt.block, ref index);
                // The address, the length and the last-block flag come straight after the
                // preamble, in that order, and ToByteArray writes them in the same order.
                this.address = Protocol.ParseUInt32(ref pkt.block, ref index);
                this.binaryLength = Protocol.ParseUInt16(ref pkt.block, ref index);
                this.isLastBlock = Protocol.ParseBool(ref pkt.block, ref index);

                // The loop count comes from binary.Length, not from the binaryLength just read.
                // Every block therefore fills the whole array, and binaryLength only records the
                // count that the block itself carries.
                for (int i = 0; i < this.binary.Length; i++)
                {
                    this.binary[i] = Protocol.ParseByte(ref pkt.block, ref index);
                }
            }//ParseBlock

            //----------------------------------------------------------------------------------------------------
            public byte[] ToByteArray()
            {
                // BinaryWriter writes the 4-byte address little-endian and the bool as a single
                // byte of 0 or 1. The field order mirrors ParseBlock.
                var bytes = new System.IO.MemoryStream();
                var bWriter = new System.IO.BinaryWriter(bytes);

                bWriter.Write(this.preamble.ToByteArray());
                bWriter.Write(this.address);
                bWriter.Write(this.binaryLength);
                bWriter.Write(this.isLastBlock);
                // Writes every byte of the array, whatever binaryLength says.
                bWriter.Write(this.binary, 0, this.binary.Length);
                return bytes.ToArray();
            }//ToRawBytes

            //----------------------------------------------------------------------------------------------------
            public UInt16 BlockSize()
            {
                // Returns a fixed size that does not depend on binaryLength or on the array
                // length.
                return 526;
            }//BlockSize()

            //--------------------------------------------------------------------------------
            public override string ToString()
            {
                // The list of public properties is looked up by reflection on the first call, then
                // cached and reused on later calls.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    // A property with no value is printed as the text "(null)" so that
                    // value.ToString() cannot throw.
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    // Strings are IEnumerable too, so they are excluded here. Any other enumerable
                    // property gets one indexed line per element: a binary array of three bytes
                    // adds the lines "0: …", "1: …" and "2: …" after the property's own line.
                    if (value is System.Collections.IEnumerable
                        && info.PropertyType != typeof(string))
                    {
                        int n = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(n++ + ": " + item.ToString());
                    }
                }

                // The separator line marks where one block ends when several dumps are joined
                // together.
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
            //--------------------------------------------------------------------------------

        }//BinaryImage        
        //-------------------------------------------------------------------------------------------------------------------------------------------------
        public class BinaryImageRequest
        {
            /// <summary>
            /// A fixed block size that only BlockSize reports. The constructor does not copy it
            /// into the preamble.
            /// </summary>
            const UInt16 blockLength = 15;
            public BlockPreamble preamble { get; set; }
            public UInt32 startAddress { get; set; }
            public UInt32 endAddress { get; set; }
            /// <summary>
            /// Cache for ToString, filled on the first call.
            /// </summary>
            PropertyInfo[] _PropertyInfos = null;

            public BinaryImageRequest()
            {
                // Unlike AppDescriptor, this constructor leaves the preamble's magic number,
                // layout and length as BlockPreamble's own constructor sets them.
                this.preamble = new BlockPreamble();
            }//BinaryImageRequest

            /// <summary>
            /// Writes the preamble followed by the two addresses, 4 bytes each and little-endian.
            /// No parse method in this class reads the result back.
            /// </summary>
            public byte[] ToBytesArray()
            {
                var bytes = new System.IO.MemoryStream();
                var bWriter = new System.IO.BinaryWriter(bytes);

                bWriter.Write(this.preamble.ToByteArray());
                bWriter.Write(this.startAddress);
                bWriter.Write(this.endAddress);
                return bytes.ToArray();
            }//ToRawBytes

            public UInt16 BlockSize()
            {
                // Returns the constant, not preamble.length.
                return blockLength;
            }//BlockSize()

            //--------------------------------------------------------------------------------
            public override string ToString()
            {
                // Same reflection dump as BinaryImage: the property list is cached on the first
                // call, and enumerable values other than strings are listed element by element.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable
                        && info.PropertyType != typeof(string))
                    {
                        int n = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(n++ + ": " + item.ToString());
                    }
                }

                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
            //--------------------------------------------------------------------------------
        }
        //-------------------------------------------------------------------------------------------------------------------------------------------------
        public class AppDescriptor
        {
            public BlockPreamble preamble { get; set; }
            public UInt32 startAddress { get; set; }
            public UInt32 endAddress { get; set; }
            public UInt32 pcChecksum { get; set; }
            public UInt32 targetChecksum { get; set; }
            public uint bootloaderVersion { get; set; }
            PropertyInfo[] _PropertyInfos = null;
            /// <summary>
            /// The constructor copies this value into preamble.length and BlockSize returns it, so
            /// the two always agree unless preamble.length is changed later.
            /// </summary>
            UInt16 blockLength = 27;
            //----------------------------------------------------------------------------------------------------
            public AppDescriptor()
            {
                this.preamble = new BlockPreamble();
                // The magic number, the length and layout 0 are set here so that a descriptor
                // built in code serialises as a complete block.
                this.preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_APP_DESCRIPTOR;
                this.preamble.length = blockLength;
                this.preamble.layout = (byte)0;
            }//AppDescriptor

            // -----------------------------------------------------------------------------
            public UInt16 BlockSize()
            {
                return this.blockLength;
            }//BlockSize()
            //----------------------------------------------------------------------------------------------------
            public void ParseBlock(ref Protocol.GenericPkt pkt)
            {
                // Reading starts at offset 0. Five 4-byte values follow the preamble in the order
                // start, end, pcChecksum, targetChecksum, bootloaderVersion.
                int index = 0;
                this.preamble.Parse(ref pkt.block, ref index);
                this.startAddress = Protocol.ParseUInt32(ref pkt.block, ref index);
                this.endAddress = Protocol.ParseUInt32(ref pkt.block, ref index);
                this.pcChecksum = Protocol.ParseUInt32(ref pkt.block, ref index);
                this.targetChecksum = Protocol.ParseUInt32(ref pkt.block, ref index);
                // bootloaderVersion is read as a full 32-bit value, the same width that
                // ToByteArray writes for it.
                this.bootloaderVersion = Protocol.ParseUInt32(ref pkt.block, ref index);

            }//ParseBlock

            //----------------------------------------------------------------------------------------------------
            public byte[] ToByteArray()
            {
                // The order mirrors ParseBlock, so a parsed descriptor writes its fields back in
                // the order they arrived.
                var bytes = new System.IO.MemoryStream();
                var bWriter = new System.IO.BinaryWriter(bytes);

                bWriter.Write(this.preamble.ToByteArray());
                bWriter.Write(this.startAddress);
                bWriter.Write(this.endAddress);
                bWriter.Write(this.pcChecksum);
                bWriter.Write(this.targetChecksum);
                bWriter.Write(this.bootloaderVersion);
                return bytes.ToArray();
            }//ToRawBytes
            //--------------------------------------------------------------------------------
            public override string ToString()
            {
                // Cached reflection dump with a trailing separator, as in the other block types.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable
                        && info.PropertyType != typeof(string))
                    {
                        int n = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(n++ + ": " + item.ToString());
                    }
                }

                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
            //--------------------------------------------------------------------------------

        }//AppDescriptor
        //-------------------------------------------------------------------------------------------------------------------------------------------------
        public class EventPacket
        {
            PropertyInfo[] _PropertyInfos = null;
            /// <summary>
            /// This size is copied into preamble.length by the constructor and returned by
            /// BlockSize. No magic number is set here.
            /// </summary>
            UInt16 blockSize = 23;
            public BlockPreamble preamble { get; set; }
            public Event newEvent { get; set; }

            //----------------------------------------------------------------------------------------------------
            public EventPacket()
            {
                this.preamble = new BlockPreamble();
                // The event is created up front because Parse fills it in place.
                this.newEvent = new Event();
                this.preamble.length = blockSize;
            } //EventPacket

            // -----------------------------------------------------------------------------
            public UInt16 BlockSize()
            {
                return this.blockSize;
            }//BlockSize()
            //----------------------------------------------------------------------------------------------------
            public void Parse(ref byte[] block, ref int index)
            {
                // Continues from the caller's index and leaves it after the event's last byte, so
                // the next item in a larger buffer can be read straight after.
                this.preamble.Parse(ref block, ref index);
                this.newEvent.Parse(ref block, ref index);

            }//Parse

            //----------------------------------------------------------------------------------------------------
            public byte[] ToByteArray()
            {
                // The event's bytes come from Event.ToByteArray. After a parse, that writes the
                // event id without its device bits.
                var bytes = new System.IO.MemoryStream();
                var bWriter = new System.IO.BinaryWriter(bytes);

                bWriter.Write(this.preamble.ToByteArray());
                bWriter.Write(this.newEvent.ToByteArray());


                return bytes.ToArray();
            }//ToRawBytes
            //--------------------------------------------------------------------------------
            public override string ToString()
            {
                // Unlike most types here, this dump has no per-element branch. newEvent is printed
                // through Event.ToString, which gives one line for each of its properties.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                }

                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
            //--------------------------------------------------------------------------------

        }//EventPacket
        //-------------------------------------------------------------------------------------------------------------------------------------------------
        public class BluetoothOptions
        {
            /// <summary>
            /// Unlike the other types with Parse, this one has no preamble: its four fields start
            /// right at the caller's index.
            /// </summary>
            PropertyInfo[] _PropertyInfos = null;

            public uint serialNumber { get; set; }
            public UInt16 jurisdictionID { get; set; }
            public UInt64 vehicleID { get; set; }
            public byte locationEnabled { get; set; }

            /// <summary>
            /// Reads the fields in the order serial number, jurisdiction, vehicle and location
            /// flag, and advances the caller's index past them.
            /// </summary>
            public void Parse(ref byte[] block, ref int index)
            {
                this.serialNumber = Protocol.ParseUInt32(ref block, ref index);
                this.jurisdictionID = Protocol.ParseUInt16(ref block, ref index);
                this.vehicleID = Protocol.ParseUInt64(ref block, ref index);
                this.locationEnabled = Protocol.ParseByte(ref block, ref index);
            }//Parse
            //----------------------------------------------------------------------------------------------------
            //----------------------------------------------------------------------------------------------------
            public byte[] ToByteArray()
            {
                // Writes 4 + 2 + 8 + 1 = 15 bytes, little-endian, in the same order that Parse
                // reads them.
                var bytes = new System.IO.MemoryStream();
                var bWriter = new System.IO.BinaryWriter(bytes);

                bWriter.Write(this.serialNumber);
                bWriter.Write(this.jurisdictionID);
                bWriter.Write(this.vehicleID);
                bWriter.Write(this.locationEnabled);

                return bytes.ToArray();
            }//ToRawBytes
            //--------------------------------------------------------------------------------
            public override string ToString()
            {
                // Cached reflection dump, one line per property, with no per-element listing.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                }

                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
            //--------------------------------------------------------------------------------

        }//BluetoothOptions
        //-------------------------------------------------------------------------------------------------------------------------------------------------


        public class FcAnalysis
        {
            PropertyInfo[] _PropertyInfos = null;

            public BlockPreamble preamble { get; set; }
            public float response { get; set; }
            public float baseline { get; set; }
            public float sensorValue { get; set; }
            public UInt16 startIndex { get; set; }
            public UInt16 stopIndex { get; set; }
            public UInt16 peakIndex { get; set; }
            public float peakValue { get; set; }
            public UInt32 integratedArea { get; set; }
            public float calFactor { get; set; }
            public float bracFloat { get; set; }
            public UInt16 brac { get; set; }
            public float integrationPercent { get; set; }
            public UInt16 earlyPeakIndex { get; set; }
            public UInt16 addInfo { get; set; }
            /// <summary>
            /// Holds a parsed float only for firmware in the range 1070 to 1099. For every other
            /// version it is 0 and no bytes were read for it.
            /// </summary>
            public float impedance { get; set; }

            public FcAnalysis()
            {
                // Layout 3 and the analysis-method magic number are set here. The preamble length
                // is left unset, and this class has no ToByteArray.
                this.preamble = new BlockPreamble();
                this.preamble.layout = 3;
                this.preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_ANALYSIS_METHOD;
            }



            //----------------------------------------------------------------------------------------------------
            public void ParseBlock(ref Protocol.GenericPkt pkt)
            {
                // Reading starts at offset 0. The firmware version that decides the last field
                // comes from the packet's own preamble, not from the block.
                int index = 0;

                this.preamble.Parse(ref pkt.block, ref index);
                // The order and widths must match the handset's layout exactly: a single misread
                // width shifts every field after it.
                this.response = Protocol.ParseFloat(ref pkt.block, ref index);
                this.baseline = Protocol.ParseFloat(ref pkt.block, ref index);
                this.sensorValue = Protocol.ParseFloat(ref pkt.block, ref index);
                this.startIndex = Protocol.ParseUInt16(ref pkt.block, ref index);
                this.stopIndex = Protocol.ParseUInt16(ref pkt.block, ref index);
                this.peakIndex = Protocol.ParseUInt16(ref pkt.block, ref index);
                this.peakValue = Protocol.ParseFloat(ref pkt.block, ref index);
                this.integratedArea = Protocol.ParseUInt32(ref pkt.block, ref index);
                this.calFactor = Protocol.ParseFloat(ref pkt.block, ref index);
                this.bracFloat = Protocol.ParseFloat(ref pkt.block, ref index);
                this.brac = Protocol.ParseUInt16(ref pkt.block, ref index);
                this.integrationPercent = Protocol.ParseFloat(ref pkt.block, ref index);
                this.earlyPeakIndex = Protocol.ParseUInt16(ref pkt.block, ref index);
                this.addInfo = Protocol.ParseUInt16(ref pkt.block, ref index);

                // 1070 handset has had imp sense since fw 1070 up until 1100
                // so we have to read it differently.
                if (pkt.pktPreamble.fwVersion >= 1070
                     && pkt.pktPreamble.fwVersion < 1100)

                {
                    // For example, fwVersion 1085 reads one more float here. Versions 1069 and
                    // 1100 read nothing more, so the index stays just after addInfo.
                    this.impedance = Protocol.ParseFloat(ref pkt.block, ref index);
                }
                else
                    this.impedance = 0;


            }





            //----------------------------------------------------------------------------------------------------
            public void Parse(ref byte[] block, ref int index, UInt16 fwVersion = 1100)
            {


                // The default of 1100 means that a caller who omits fwVersion gets the layout
                // without impedance. Any data after the block is then read from the byte that
                // follows addInfo.
                this.preamble.Parse(ref block, ref index);
                this.response = Protocol.ParseFloat(ref block, ref index);
                this.baseline = Protocol.ParseFloat(ref block, ref index);
                this.sensorValue = Protocol.ParseFloat(ref block, ref index);
                this.startIndex = Protocol.ParseUInt16(ref block, ref index);
                this.stopIndex = Protocol.ParseUInt16(ref block, ref index);
                this.peakIndex = Protocol.ParseUInt16(ref block, ref index);
                this.peakValue = Protocol.ParseFloat(ref block, ref index);
                this.integratedArea = Protocol.ParseUInt32(ref block, ref index);
                this.calFactor = Protocol.ParseFloat(ref block, ref index);
                this.bracFloat = Protocol.ParseFloat(ref block, ref index);
                this.brac = Protocol.ParseUInt16(ref block, ref index);
                this.integrationPercent = Protocol.ParseFloat(ref block, ref index);
                this.earlyPeakIndex = Protocol.ParseUInt16(ref block, ref index);
                this.addInfo = Protocol.ParseUInt16(ref block, ref index);
                // 1070 handset has had imp sense since fw 1070 up until 1100
                // so we have to read it differently.
                if (fwVersion >= 1070
                     && fwVersion < 1100)

                {
                    // Consumes the extra float only inside the same version range that ParseBlock
                    // uses.
                    this.impedance = Protocol.ParseFloat(ref block, ref index);
                }
                else
                    this.impedance = 0;


            } //Parse


            //--------------------------------------------------------------------------------
            public override string ToString()
            {
                // Cached reflection dump with separator, as in BinaryImage.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable
                        && info.PropertyType != typeof(string))
                    {
                        int n = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(n++ + ": " + item.ToString());
                    }
                }

                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
            //--------------------------------------------------------------------------------
        }//FcAnalysis
        //-------------------------------------------------------------------------------------------------------------------------------------------------
        public class Blow
        {
            PropertyInfo[] _PropertyInfos = null;
            //----------------------------------------------------------------------------------------------------
            public BlockPreamble preamble { get; set; }
            public int highestBreathPressure { get; set; }
            public int lowestBreathPressure { get; set; }
            public float initialBreathTemp { get; set; }
            public float cellCaseTemp { get; set; }
            public float cellInternalTemp { get; set; }
            public Protocol.HandsetStatus.eHeaterState heaterState { get; set; }
            public uint integratedVolume { get; set; }
            public float finalBreathTemp { get; set; }
            /// <summary>
            /// Created by the constructor and filled in place by both parse methods. It must not be
            /// set to null before parsing.
            /// </summary>
            public DateTime250 timeOfTest { get; set; }

            //----------------------------------------------------------------------------------------------------
            public Blow()
            {
                this.preamble = new BlockPreamble();
                // Layout 1 and the blow-block magic number identify the block. The length is left
                // as BlockPreamble's own constructor sets it.
                this.preamble.layout = (byte)1;
                this.preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_BLOW_BLOCK;
                this.timeOfTest = new DateTime250();
            } //Blow


            //----------------------------------------------------------------------------------------------------
            public void ParseBlock(ref Protocol.GenericPkt pkt)
            {
                // Reading starts at offset 0 of the packet block. The fields follow the preamble
                // in declaration order, and the six-byte test time comes last.
                int index = 0;
                this.preamble.Parse(ref pkt.block, ref index);
                this.highestBreathPressure = Protocol.ParseInt32(ref pkt.block, ref index);
                this.lowestBreathPressure = Protocol.ParseInt32(ref pkt.block, ref index);
                this.initialBreathTemp = Protocol.ParseFloat(ref pkt.block, ref index);
                this.cellCaseTemp = Protocol.ParseFloat(ref pkt.block, ref index);
                this.cellInternalTemp = Protocol.ParseFloat(ref pkt.block, ref index);
                // Any byte is accepted by the enum cast. A value with no named member is kept as
                // it is, and ToString prints it as a number.
                this.heaterState = (Protocol.HandsetStatus.eHeaterState)Protocol.ParseByte(ref pkt.block, ref index);
                this.integratedVolume = Protocol.ParseUInt32(ref pkt.block, ref index);
                this.finalBreathTemp = Protocol.ParseFloat(ref pkt.block, ref index);
                this.timeOfTest.Parse(ref pkt.block, ref index);

            }

            //----------------------------------------------------------------------------------------------------
            public void Parse(ref byte[] block, ref int index)
            {
                // Same layout as ParseBlock, but it continues from the caller's index and advances
                // it, for use when a blow block sits inside a larger buffer.
                this.preamble.Parse(ref block, ref index);
                this.highestBreathPressure = Protocol.ParseInt32(ref block, ref index);
                this.lowestBreathPressure = Protocol.ParseInt32(ref block, ref index);
                this.initialBreathTemp = Protocol.ParseFloat(ref block, ref index);
                this.cellCaseTemp = Protocol.ParseFloat(ref block, ref index);
                this.cellInternalTemp = Protocol.ParseFloat(ref block, ref index);
                this.heaterState = (Protocol.HandsetStatus.eHeaterState)Protocol.ParseByte(ref block, ref index);
                this.integratedVolume = Protocol.ParseUInt32(ref block, ref index);
                this.finalBreathTemp = Protocol.ParseFloat(ref block, ref index);
                this.timeOfTest.Parse(ref block, ref index);
            }
            //--------------------------------------------------------------------------------
            public override string ToString()
            {
                // Cached reflection dump. timeOfTest is printed through DateTime250.ToString, one
                // line per field.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable
                        && info.PropertyType != typeof(string))
                    {
                        int n = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(n++ + ": " + item.ToString());
                    }
                }

                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }//ToString
            //--------------------------------------------------------------------------------



        }//class Blow

        /// <summary>
        /// A date and time packed into six bytes. year is the offset from 2000: ToSystemDateTime
        /// adds 2000 and FromSystemDateTime subtracts it.
        /// </summary>
        public class DateTime250
        {
            /// <summary>
            /// Cache for ToString, filled on the first call.
            /// </summary>
            PropertyInfo[] _PropertyInfos = null;

            public byte year { get; set; }
            public byte month { get; set; }
            public byte day { get; set; }
            public byte hour { get; set; }
            public byte minute { get; set; }
            public byte second { get; set; }

            //--------------------------------------------------------------------------------
            public DateTime250() : this(0, 0, 0, 0, 0, 0) { }//empty DateTime250 Constructor
            //--------------------------------------------------------------------------------
            public DateTime250(byte newYear = 0, byte newMon = 0, byte newDay = 0, byte newHour = 0, byte newMin = 0, byte newSec = 0)//Initialization constructor DateTime250
            {
                // Any omitted argument defaults to 0. Month 0 is the value that ToSystemDateTime
                // treats as "no date".
                year = newYear;
                month = newMon;
                day = newDay;
                hour = newHour;
                minute = newMin;
                second = newSec;
            }//DateTime250
            //--------------------------------------------------------------------------------
            public DateTime250(Protocol.DateTime250 date)
            {
                // Copies all six fields into a new instance, so changing the copy leaves the
                // source unchanged.
                year = date.year;
                month = date.month;
                day = date.day;
                hour = date.hour;
                minute = date.minute;
                second = date.second;
            }//DateTime250
            //--------------------------------------------------------------------------------
            #region extracts


            //----------------------------------------------------------------------------------------------------
            public void Parse(ref byte[] block, ref int index)
            {
                // Reads six single bytes in the order year, month, day, hour, minute, second.
                // ToByteArray writes the same order.
                this.year = Protocol.ParseByte(ref block, ref index);
                this.month = Protocol.ParseByte(ref block, ref index);
                this.day = Protocol.ParseByte(ref block, ref index);
                this.hour = Protocol.ParseByte(ref block, ref index);
                this.minute = Protocol.ParseByte(ref block, ref index);
                this.second = Protocol.ParseByte(ref block, ref index);
            }//Parse  

            /// <summary>
            /// Same as the ref overload. Only the index is passed by ref, so the caller still sees
            /// it advance by six.
            /// </summary>
            public void Parse(byte[] block, ref int index)
            {

                this.year = Protocol.ParseByte(ref block, ref index);
                this.month = Protocol.ParseByte(ref block, ref index);
                this.day = Protocol.ParseByte(ref block, ref index);
                this.hour = Protocol.ParseByte(ref block, ref index);
                this.minute = Protocol.ParseByte(ref block, ref index);
                this.second = Protocol.ParseByte(ref block, ref index);
            }
            //--------------------------------------------------------------------------------
            public byte[] ToByteArray()
            {
                // Always returns exactly six bytes, one per field, with no validation.
                var bytes = new System.IO.MemoryStream();
                var bWriter = new System.IO.BinaryWriter(bytes);

                bWriter.Write(this.year);
                bWriter.Write(this.month);
                bWriter.Write(this.day);
                bWriter.Write(this.hour);
                bWriter.Write(this.minute);
                bWriter.Write(this.second);

                return bytes.ToArray();
            }//ToRawBytes()
             //--------------------------------------------------------------------------------
            public System.DateTime ToSystemDateTime()
            {
                // Returns DateTime(0), tick zero, in two cases: when month is 0, and when the
                // System.DateTime constructor rejects the fields, for example day 31 with month 4,
                // or hour 24. Callers cannot tell those two cases apart.
                try
                {
                    if (this.month > 0)
                        return new System.DateTime(this.year + 2000, this.month, this.day, this.hour, this.minute, this.second);
                    else
                        return new System.DateTime(0);
                }
                catch
                {
                    return new System.DateTime(0);
                }
            }
            //--------------------------------------------------------------------------------
            public Protocol.DateTime250 FromSystemDateTime(System.DateTime date)
            {
                // Reads nothing from this instance. It builds and returns a new DateTime250 from
                // date.
                try
                {

                    // In an unchecked context each byte cast keeps only the low 8 bits, so a year
                    // below 2000 or above 2255 wraps instead of throwing. For example, 2300 gives
                    // 300, which is stored as 44.
                    var dt =  new Protocol.DateTime250(
                                                        (byte)((int)date.Year - 2000), 
                                                        (byte)date.Month, 
                                                        (byte)date.Day, 
                                                        (byte)date.Hour, 
                                                        (byte)date.Minute, 
                                                        (byte) date.Second
                                                      );


                    return dt;
                }
                catch
                {
                    // The fallback is year byte 1, month 1, day 1 at midnight, which
                    // ToSystemDateTime reads back as the start of 2001.
                    return new DateTime250((byte)1, (byte)1, (byte)1, (byte)0, (byte)0, (byte)0);
                }
            }//FromSystemDateTime
            //--------------------------------------------------------------------------------

            #endregion extracts
            //----------------------------------------------------------------------------------------------------
            #region utils
            //--------------------------------------------------------------------------------
            public void Zeroize()
            {
                // After this call, month is 0, so ToSystemDateTime returns tick zero and isValid
                // returns false.
                this.hour = 0;
                this.minute = 0;
                this.second = 0;
                this.day = 0;
                this.month = 0;
                this.year = 0;
            }
            //--------------------------------------------------------------------------------
            public bool isEqual(DateTime250 dt)
            {
                // Compares all six fields one by one. dt must not be null.
                if (this.hour == dt.hour
                                && this.minute == dt.minute
                                     && this.second == dt.second
                                         && this.year == dt.year
                                             && this.month == dt.month
                                                 && this.day == dt.day)
                    return true;
                else
                    return false;
            }
            //--------------------------------------------------------------------------------
            public bool isValid()
            {
                // Checks only the upper bounds of the time fields and that year, month and day are
                // non-zero. Month and day ranges are left to ToSystemDateTime, which falls back to
                // tick zero for impossible values.
                if (this.hour >= 24 ||
                    this.minute >= 60 ||
                    this.second >= 60 ||
                    this.year == 0 ||
                    this.month == 0 ||
                    this.day == 0)
                    return false;
                else
                    return true;
            }

            //--------------------------------------------------------------------------------
            public override string ToString()
            {
                // Each line ends with a space and there is no separator line, so the text reads as
                // one piece inside the dump of an enclosing block.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString() + " ");

                    if (value is System.Collections.IEnumerable
                        && info.PropertyType != typeof(string))
                    {
                        int n = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(n++ + ": " + item.ToString() + " ");
                    }
                }

                return sb.ToString();
            }
            //--------------------------------------------------------------------------------




            #endregion utils

        }//DateTime250

        //-------------------------------------------------------------------------------------------------------------------------------------------------
        public class Event
        {
            /// <summary>
            /// The detail word's layout: the lower 12 bits hold a BrAC reading, bits 12 and 13 a
            /// sample type, and the top two bits the retest number that Parse turns into testType.
            /// </summary>
            public enum DetailMask : UInt16
            {
                BRAC_RESULT = 0x0FFF, // (bits 0-11)
                SAMPLE_TYPE = 0x3000,    // (bits 12 and 13)
                RETEST_NUM = 0xC000  // (bits 14 and 15)
            }

            /// <summary>
            /// The top two bits of the raw event id name the source device: 00 handset, 01 relay,
            /// 10 camera, 11 host. DEVICE has the same value as HOST and serves as the mask
            /// covering both bits.
            /// </summary>
            public enum DeviceMask : UInt16
            {
                HANDSET = 0x0000,
                RELAY = 0x4000,
                CAMERA = 0x8000,
                HOST = 0xC000,
                DEVICE = 0xC000,
            }


            /// <summary>
            /// The four values 0 to 3 cover every result of shifting the two retest bits down by
            /// 14.
            /// </summary>
            public enum TestType : Int32
            {
                STARTUP_TEST = 0,
                RETEST,
                ARRIVAL_TEST,
                UNDEFINED
            };

            //----------------------------------------------------------------------------------------------------
            UInt16 rawDetail;
            Double parsedDetails;   // details as Parse decoded them from rawDetail
            PropertyInfo[] _PropertyInfos = null;


            //----------------------------------------------------------------------------------------------------
            public DateTime250 dateTime { get; set; }
            public UInt32 referenceNumber { get; set; }
            /// <summary>
            /// Holds the raw id, device bits included, only between reading and UnMaskEvent inside
            /// Parse. After that, it holds the id with the top two bits cleared.
            /// </summary>
            public Protocol.Events eventId { get; set; }
            /// <summary>
            /// The scaled value that ExtractDetails produces. Its meaning depends on eventId.
            /// </summary>
            public Double details { get; set; }
            /// <summary>
            /// Stored as read. Parse does not compare it with CalculateCrc.
            /// </summary>
            public UInt16 crc { get; set; }
            public Protocol.DeviceType sourceDevice { get; set; }
            public TestType testType { get; set; }

            //----------------------------------------------------------------------------------------------------
            public Event()
            {
                // Created here because Parse fills dateTime in place rather than assigning a new
                // one.
                this.dateTime = new DateTime250();
            }




            //----------------------------------------------------------------------------------------------------
            public UInt16 CalculateCrc()
            {
                // A 16-bit sum of the bytes ToByteArray writes, wrapping on overflow: bytes adding
                // to 70000 give 4464. That byte string includes the current crc field, the
                // unmasked event id, not the raw id read in, and the detail word.
                UInt16 _crc = 0;
                byte[] tmpBlcok = this.ToByteArray();
                for (int i = 0; i < tmpBlcok.Length; i++)
                {
                    // Compound assignment narrows the int sum back to UInt16 on each step.
                    _crc += tmpBlcok[i];
                }
                return _crc;
            }//CalculateCrc


            //----------------------------------------------------------------------------------------------------
            public void Parse(ref byte[] block, ref int index)
            {
                // The event layout is a six-byte date, a 4-byte reference number, then three
                // 16-bit words: id, detail and crc.
                this.dateTime.Parse(ref block, ref index);


                this.referenceNumber = Protocol.ParseUInt32(ref block, ref index);
                // The cast keeps the device bits in the top two bits of the id for now.
                this.eventId = (Events)Protocol.ParseUInt16(ref block, ref index);
                this.rawDetail = Protocol.ParseUInt16(ref block, ref index);
                this.crc = Protocol.ParseUInt16(ref block, ref index);

                // Must run before UnMaskEvent, because it reads the device bits that UnMaskEvent
                // clears. For example, raw id 0x4012 gives the relay device here and then becomes
                // 0x0012. In the opposite order, every event would report the handset.
                this.sourceDevice = GetSourceDevice();
                this.eventId = UnMaskEvent();

                // Bits 14 and 15 of the detail word: 0x8123 & 0xC000 = 0x8000, which shifted right
                // by 14 gives 2, ARRIVAL_TEST.
                this.testType = (TestType)(((UInt16)rawDetail & (UInt16)DetailMask.RETEST_NUM) >> 14);
                // Runs after unmasking so that the id matches the switch labels in ExtractDetails.
                this.details = ExtractDetails();
                // This snapshot lets ToByteArray tell whether details has been changed since the
                // parse.
                this.parsedDetails = this.details;
            }

            /// <summary>
            /// Same steps in the same order as the ref overload. The block is passed by value, and
            /// the index still advances for the caller.
            /// </summary>
            public void Parse(byte[] block, ref int index)
            {
                this.dateTime.Parse(ref block, ref index);

                this.referenceNumber = Protocol.ParseUInt32(ref block, ref index);
                this.eventId = (Events)Protocol.ParseUInt16(ref block, ref index);
                this.rawDetail = Protocol.ParseUInt16(ref block, ref index);
                this.crc = Protocol.ParseUInt16(ref block, ref index);

                this.sourceDevice = GetSourceDevice();
                this.eventId = UnMaskEvent();

                this.testType = (TestType)(((UInt16)rawDetail & (UInt16)DetailMask.RETEST_NUM) >> 14);

                this.details = ExtractDetails();
                this.parsedDetails = this.details;

            }

            //----------------------------------------------------------------------------------------------------
            public byte[] ToByteArray()
            {
                // Writes 6 + 4 + 2 + 2 + 2 = 16 bytes in the order Parse reads them.
                var bytes = new System.IO.MemoryStream();
                var bWriter = new System.IO.BinaryWriter(bytes);

                bWriter.Write(this.dateTime.ToByteArray());
                bWriter.Write(this.referenceNumber); //referenceNumber
                // sourceDevice is not folded back into the id, so a relay event parsed from 0x4012
                // is written out as 0x0012.
                bWriter.Write((UInt16)this.eventId); // eventId
                // A parsed event goes out with the detail word it came with, not its scaled value;
                // details set by the caller go out as the word itself.
                bWriter.Write(this.details == this.parsedDetails ? this.rawDetail : (UInt16)this.details); //details
                bWriter.Write(this.crc); //crc        

                return bytes.ToArray();
            }//ToRawBytes


            //----------------------------------------------------------------------------------------------------
            public Protocol.DeviceType GetSourceDevice()
            {
                // Masks the current id with 0xC000, keeping only the two device bits.
                var dm = (Event.DeviceMask)((UInt16)this.eventId & (UInt16)Event.DeviceMask.DEVICE);
                // The pattern 0xC000 matches none of the three named checks, so it falls through
                // to the PC device.
                if ((UInt16)dm == (UInt16)Event.DeviceMask.HANDSET)
                    return Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE;
                else if (dm == Event.DeviceMask.RELAY)
                    return Protocol.DeviceType.PRO_FC250_RELAY_DEVICE;
                else if (dm == Event.DeviceMask.CAMERA)
                    return Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE;
                else
                    return Protocol.DeviceType.PRO_PC_DEVICE;
            }

            //----------------------------------------------------------------------------------------------------
            public Protocol.Events UnMaskEvent()
            {
                // ~0xC000 as a 16-bit value is 0x3FFF, so this clears the top two bits and keeps
                // the event number in the lower 14.
                return (Protocol.Events)((UInt16)this.eventId & (UInt16)~Event.DeviceMask.DEVICE);
            }
            # region extracts
            //----------------------------------------------------------------------------------------------------
            public Double ExtractDetails()
            {
                // The switch expects the unmasked id. With the device bits still set, most ids
                // would fall to the default case and come back unscaled.
                switch (this.eventId)
                {
                    case Protocol.Events.EVENT_HS_HIGH_BAC_VIOLATION:
                    case Protocol.Events.EVENT_HS_BAC_FAILED:
                    case Protocol.Events.EVENT_HS_BAC_WARN:
                    case Protocol.Events.EVENT_HS_BAC_PASS:
                    case Protocol.Events.EVENT_HS_CALIBRATION:
                    case Protocol.Events.EVENT_HS_BRAC:
                    case Protocol.Events.EVENT_HS_BRAC_CALIBRATION_STABILITY:
                    case Protocol.Events.EVENT_HS_BRAC_CALIBRATION_VERIFICATION:
                    case Protocol.Events.EVENT_HS_PERSONAL_BREATH_TEST:
                    case Protocol.Events.BAC_MMU_EVENT:
                        {
                            // Takes the lower 12 bits, drops the last digit, then divides by 1000.
                            // For example, 0x3123 gives 0x123 = 291, then 29.1, truncated to 29,
                            // and 0.029 as the result.
                            return Math.Truncate((this.rawDetail & (UInt16)Event.DetailMask.BRAC_RESULT) / 10.0) / 1000.0;
                        }

                    case Protocol.Events.EVENT_HS_CAR_BATT_VOLTAGE_LOW:
                    case Protocol.Events.EVENT_HS_INPUT_VOLTAGE_LOW:
                    case Protocol.Events.EVENT_HS_CAR_BATTERY_VOLTAGE:
                        {
                            // Uses the whole 16-bit word: 125 gives 12.5.
                            return this.rawDetail / 10.0;

                        }
                    case Protocol.Events.EVENT_HS_FAILED_LITHIUM_BATTERY:
                    case Protocol.Events.EVENT_HS_WORKING_LITHIUM_BATTERY:
                        {
                            // Uses the whole word in hundredths: 305 gives 3.05.
                            return this.rawDetail / 100.0;
                        }
                    case Protocol.Events.EVENT_HS_BREATH_TEMP_DATA:
                        {
                            // if the data is greater than 327.67 degrees C then the unit is sending us data
                            // expected values for this event are 23C - 42C so far, so the high order bit
                            // will indicate that this data is negative.
                            // strip off the high order bit and multiply the result by -1

                            if ((this.rawDetail & 0x8000) == 0x8000)
                            {
                                // This writes the magnitude into details as a side effect. Parse
                                // overwrites details with the return value straight away, so only
                                // the returned value remains.
                                this.details = (double)(this.rawDetail & 0x7FFF);
                                // For example, 0x80C8 keeps 0x00C8 = 200 and returns -2.0.
                                return -this.details / 100.0f;
                            }
                            else
                            {
                                // For example, 0x0E42 = 3650 gives 36.5.
                                return this.rawDetail / 100.0;
                            }
                        }
                    default:
                        // Any other event returns the whole word unscaled, including the retest
                        // bits.
                        return this.rawDetail;
                }
            }

            # endregion extracts

            //----------------------------------------------------------------------------------------------------
            #region utils
            public bool isNull()
            {
                // A freshly constructed Event returns true. details is compared after scaling, and
                // only the year of dateTime is checked.
                if ((UInt16)this.eventId == 0 &&
                    this.details == 0 &&
                    this.crc == 0 &&
                    this.referenceNumber == 0 &&
                    this.dateTime.year == 0)
                    return true;
                else
                    return false;
            }
            public bool isEqual(Event evt)
            {
                // crc, sourceDevice and testType are not compared. After parsing, eventId has no
                // device bits, so the same event number from two devices with the same time,
                // reference and details counts as equal.
                if (this.dateTime.isEqual(evt.dateTime) &&
                    this.eventId == evt.eventId &&
                    this.details == evt.details &&
                    this.referenceNumber == evt.referenceNumber)
                    return true;
                else
                    return false;
            }



            //--------------------------------------------------------------------------------
            public override string ToString()
            {
                // Dumps each property, with dateTime printed one field per line, and adds no
                // separator.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable
                        && info.PropertyType != typeof(string))
                    {
                        int n = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(n++ + ": " + item.ToString());
                    }

                }

                return sb.ToString();
            }
            #endregion utils

        }//Event
        //-------------------------------------------------------------------------------------------------------------------------------------------------
        public partial class GpsData
        {

            /// <summary>
            /// Cache for the reflection dump used by ToString.
            /// </summary>
            PropertyInfo[] _PropertyInfos = null;
            /// <summary>
            /// Decimal degrees that Parse rebuilds from the whole and fraction fields. They are set
            /// to -1 if the rebuilt text does not parse.
            /// </summary>
            public double latitude { get; set; }
            public double longitude { get; set; }
            //----------------------------------------------------------------------------------------------------
            public byte fix { get; set; }
            public byte numberOfSatellites { get; set; }
            /// <summary>
            /// The wire form of each coordinate is a signed 16-bit whole part plus an unsigned
            /// count of five decimal places.
            /// </summary>
            public Int16 latitudeWhole { get; set; }
            public UInt32 latitudeFraction { get; set; }
            public Int16 longitudeWhole { get; set; }
            public UInt32 longitudeFraction { get; set; }
            public DateTime250 fixTime { get; set; }
            public UInt32 altitude { get; set; }
            public float speedKM { get; set; }
            public float courseOverGround { get; set; }

            public GpsData()
            {
                // fixTime is created here so that Parse can fill it in place.
                this.fixTime = new DateTime250();
            }
            //--------------------------------------------------------------------------------
            public void ConvertToWholeAndFraction(double latitude, double longitude)
            {
                // The parameters hide the properties of the same name, so this sets only the four
                // wire fields and leaves latitude and longitude as they were. The casts to Int16
                // truncate toward zero.
                this.latitudeWhole = (Int16)latitude;
                this.longitudeWhole = (Int16)longitude;
                // For example, -33.865143 gives a whole part of -33, a fraction of -0.865143
                // scaled to -86514.3, and 86514 once the absolute value is taken and the decimals
                // dropped.
                double tmpd = (latitude - Math.Truncate(latitude)) * 100000;
                this.latitudeFraction = (UInt32)(Math.Abs(tmpd));
                tmpd = (longitude - Math.Truncate(longitude)) * 100000;
                this.longitudeFraction = (UInt32)(Math.Abs(tmpd));
            }

            //----------------------------------------------------------------------------------------------------
            public void Parse(ref byte[] block, ref int index)
            {
                // Reads in the order fix, satellites, latitude whole and fraction, longitude whole
                // and fraction, six-byte fix time, altitude, speed and course. It advances the
                // caller's index past all of them.
                this.fix = Protocol.ParseByte(ref block, ref index);
                this.numberOfSatellites = Protocol.ParseByte(ref block, ref index);
                this.latitudeWhole = Protocol.ParseInt16(ref block, ref index);
                this.latitudeFraction = Protocol.ParseUInt32(ref block, ref index);
                this.longitudeWhole = Protocol.ParseInt16(ref block, ref index);
                this.longitudeFraction = Protocol.ParseUInt32(ref block, ref index);
                this.fixTime.Parse(ref block, ref index);
                this.altitude = Protocol.ParseUInt32(ref block, ref index);
                this.speedKM = Protocol.ParseFloat(ref block, ref index);
                this.courseOverGround = Protocol.ParseFloat(ref block, ref index);

                double d;

                // The invariant culture keeps "." as the decimal separator on any machine locale.
                // "D5" pads the fraction to five digits, so whole -33 with fraction 512 gives
                // "-33.00512", which is -33.00512.
                if (double.TryParse(this.latitudeWhole.ToString(CultureInfo.InvariantCulture) + "." + this.latitudeFraction.ToString("D5", CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out d))
                    this.latitude = d;
                else
                    this.latitude = -1;

                // Longitude is rebuilt the same way as latitude.
                if (double.TryParse(this.longitudeWhole.ToString(CultureInfo.InvariantCulture) + "." + this.longitudeFraction.ToString("D5", CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out d))
                    this.longitude = d;
                else
                    this.longitude = -1;

            }//Parse
            //----------------------------------------------------------------------------------------------------
            public void Parse(byte[] block, ref int index)
            {
                // Same layout and rebuild as the ref overload. Only the index is passed by ref, so
                // the caller sees it advance.
                this.fix = Protocol.ParseByte(ref block, ref index);
                this.numberOfSatellites = Protocol.ParseByte(ref block, ref index);
                this.latitudeWhole = Protocol.ParseInt16(ref block, ref index);
                this.latitudeFraction = Protocol.ParseUInt32(ref block, ref index);
                this.longitudeWhole = Protocol.ParseInt16(ref block, ref index);
                this.longitudeFraction = Protocol.ParseUInt32(ref block, ref index);
                this.fixTime.Parse(ref block, ref index);
                this.altitude = Protocol.ParseUInt32(ref block, ref index);
                this.speedKM = Protocol.ParseFloat(ref block, ref index);
                this.courseOverGround = Protocol.ParseFloat(ref block, ref index);

                double d;

                // Whole part, ".", then the fraction padded to five digits, parsed with the
                // invariant culture as above.
                if (double.TryParse(this.latitudeWhole.ToString(CultureInfo.InvariantCulture) + "." + this.latitudeFraction.ToString("D5", CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out d))
                    this.latitude = d;
                else
                    this.latitude = -1;


                if (double.TryParse(this.longitudeWhole.ToString(CultureInfo.InvariantCulture) + "." + this.longitudeFraction.ToString("D5", CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out d))
                    this.longitude = d;
                else
                    this.longitude = -1;

            }//Parse  
        }//GpsData
        //-------------------------------------------------------------------------------------------------------------------------------------------------
    }
}
