/*
 * Holds the data models for several device blocks: override limits that can be parsed from bytes
 * and written back, a status snapshot that is only parsed, the option-tagged configuration
 * settings with their bit-field constants, and a debug printer for the unit description. Each
 * ParseBlock starts at offset 0 of pkt.block, reads the BlockPreamble first, then reads the fields
 * one after another through shared readers that take the offset by ref. The order of those reads
 * is the block layout. The constructors stamp a magic number, layout 0 and a length into a fresh
 * preamble, and ParseBlock needs that preamble to exist before it can parse into it. All three
 * ToString overrides build the same reflection-based dump of every public property.
 */
using System;
using System.Reflection;
using System.IO;
using System.Net.Sockets;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Newtonsoft.Json;
using System.ComponentModel;

using PlusDeviceHandler;

namespace L250_DLL
{
    public partial class Protocol
    {
        //============================================================
        // From the L-250 PRO:

        // Description of VMS Unit (contains lots of raw info)
        public partial class VmsUnitInfo
        {
            ///////////////////////////////////////////////////////
            // Display routines.
            //
            // Useful for debug output.

            /// <summary>
            /// ToString() Override
            /// </summary>
            public override string ToString()
            {
                // The property list is fetched by reflection on the first call and reused on later
                // calls.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    // A null property value prints as the text (null) instead of throwing.
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    // Collections also get one indexed line per element, so a three-element list
                    // adds lines starting 0:, 1: and 2:. Strings are excluded because a string is
                    // itself enumerable and would otherwise be listed one character per line.
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int i = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(i++ + ": " + item.ToString());
                    }
                }
                
                // The dash line closes the dump, so consecutive dumps in a log stay apart.
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
            //
            /////////////////////////////////////////////////////////
        }

        //------------------------------------------------------------
        // System Override Limits Management
        public class VmsOverrideLimits
        {
            ///////////////////////////////////////////////////////
            // Preamble
            //
            public BlockPreamble preamble { get; set; }

            public const int OVERRIDE_LIMIT_RECEIVE_BLOCK_LEN = 87;
            /// <summary>
            /// This is the length stamped into preamble.length by both the constructor and
            /// ToByteArray, so every outgoing block carries it whatever a parsed preamble held.
            /// </summary>
            public const int OVERRIDE_LIMIT_TRANSMIT_BLOCK_LEN = 47;
            //
            ///////////////////////////////////////////////////////

            // TLV Bindings
            [UnifiedOption("flooredPedalDurationLimit", typeof(int))]
            public uint flooredPedalDurationLimit { get; set; }

            /// <summary>
            /// Each limit is tagged with an option name equal to its property name and an int
            /// option type, while the property itself is a uint.
            /// </summary>
            [UnifiedOption("pedalPumpDurationLimit", typeof(int))]
            public uint pedalPumpDurationLimit { get; set; }

            [UnifiedOption("inputSw1DurationLimit", typeof(int))]
            public uint inputSw1DurationLimit { get; set; }

            [UnifiedOption("inputSw2DurationLimit", typeof(int))]
            public uint inputSw2DurationLimit { get; set; }

            [UnifiedOption("hmiInvokeDurationLimit", typeof(int))]
            public uint hmiInvokeDurationLimit { get; set; }

            [UnifiedOption("flooredPedalCountLimit", typeof(int))]
            public uint flooredPedalCountLimit { get; set; }

            [UnifiedOption("pedalPumpCountLimit", typeof(int))]
            public uint pedalPumpCountLimit { get; set; }

            [UnifiedOption("inputSw1CountLimit", typeof(int))]
            public uint inputSw1CountLimit { get; set; }

            [UnifiedOption("inputSw2CountLimit", typeof(int))]
            public uint inputSw2CountLimit { get; set; }

            [UnifiedOption("hmiInvokeCountLimit", typeof(int))]
            public uint hmiInvokeCountLimit { get; set; }

            // Current values -- include in this class to make life 
            // easier.
            public uint flooredPedalDurationValue { get; set; }

            /// <summary>
            /// The ten value properties carry no option tag. ParseBlock fills them and ToByteArray
            /// writes them back, but LimitsMatch ignores them.
            /// </summary>
            public uint pedalPumpDurationValue { get; set; }

            public uint inputSw1DurationValue { get; set; }

            public uint inputSw2DurationValue { get; set; }

            public uint hmiInvokeDurationValue { get; set; }

            public uint flooredPedalCountValue { get; set; }

            public uint pedalPumpCountValue { get; set; }

            public uint inputSw1CountValue { get; set; }

            public uint inputSw2CountValue { get; set; }

            public uint hmiInvokeCountValue { get; set; }

            public VmsOverrideLimits()
            {
                // Preamble:
                preamble = new BlockPreamble();
                // LimitsMatch compares the magic number and layout, so a limits object built here
                // matches a parsed one only if the parsed preamble has this magic number and
                // layout 0.
                preamble.magicNumber = Protocol.MagicNumber.PRO_MAGIC_NUMBER_VMS_OVERRIDE_LIMITS;
                preamble.layout = 0;
                preamble.length = OVERRIDE_LIMIT_TRANSMIT_BLOCK_LEN;

                // Initialize to some defaults.
                flooredPedalDurationLimit   = 10080;
                // Every duration limit defaults to 10080 and every count limit to 10000 until
                // ParseBlock or a caller overwrites them. The current values start at zero, the
                // uint default.
                flooredPedalCountLimit      = 10000;

                pedalPumpDurationLimit      = 10080;
                pedalPumpCountLimit         = 10000;

                inputSw1DurationLimit       = 10080;
                inputSw1CountLimit          = 10000;

                inputSw2DurationLimit       = 10080;
                inputSw2CountLimit          = 10000;

                hmiInvokeDurationLimit      = 10080;
                hmiInvokeCountLimit         = 10000;
            }

            public VmsOverrideLimits(VmsOverrideLimits limits)
            {
                // The preamble reference is shared, not cloned. ToByteArray on either copy
                // rewrites preamble.length for both, and parsing into one copy changes the other's
                // preamble. A null limits argument throws NullReferenceException here.
                this.preamble                   = limits.preamble;
                this.flooredPedalDurationLimit  = limits.flooredPedalDurationLimit;
                this.pedalPumpDurationLimit     = limits.pedalPumpDurationLimit;
                this.inputSw1DurationLimit      = limits.inputSw1DurationLimit;
                this.inputSw2DurationLimit      = limits.inputSw2DurationLimit;
                this.hmiInvokeDurationLimit     = limits.hmiInvokeDurationLimit;

                this.flooredPedalCountLimit     = limits.flooredPedalCountLimit;
                this.pedalPumpCountLimit        = limits.pedalPumpCountLimit;
                this.inputSw1CountLimit         = limits.inputSw1CountLimit;
                this.inputSw2CountLimit         = limits.inputSw2CountLimit;
                this.hmiInvokeCountLimit        = limits.hmiInvokeCountLimit;

                this.flooredPedalDurationValue  = limits.flooredPedalDurationValue;
                this.pedalPumpDurationValue     = limits.pedalPumpDurationValue;
                this.inputSw1DurationValue      = limits.inputSw1DurationValue;
                this.inputSw2DurationValue      = limits.inputSw2DurationValue;
                this.hmiInvokeDurationValue     = limits.hmiInvokeDurationValue;

                this.flooredPedalCountValue     = limits.flooredPedalCountValue;
                this.pedalPumpCountValue        = limits.pedalPumpCountValue;
                this.inputSw1CountValue         = limits.inputSw1CountValue;
                this.inputSw2CountValue         = limits.inputSw2CountValue;
                this.hmiInvokeCountValue        = limits.hmiInvokeCountValue;
            }

            /// <summary>
            /// Reads the preamble, then twenty values through ParseUInt32 in a fixed order: five
            /// duration limits, five count limits, five duration values and five count values. This
            /// order must mirror ToByteArray, or a block written and read back lands in the wrong
            /// properties.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
                // The offset is passed by ref through every reader, which is how the reads walk
                // the block in sequence. Moving one read shifts every field after it.
                int offset = 0;
                preamble.Parse(ref pkt.block, ref offset);

                this.flooredPedalDurationLimit = ParseUInt32(ref pkt.block, ref offset);
                this.pedalPumpDurationLimit = ParseUInt32(ref pkt.block, ref offset);
                this.inputSw1DurationLimit = ParseUInt32(ref pkt.block, ref offset);
                this.inputSw2DurationLimit = ParseUInt32(ref pkt.block, ref offset);
                this.hmiInvokeDurationLimit = ParseUInt32(ref pkt.block, ref offset);

                this.flooredPedalCountLimit = ParseUInt32(ref pkt.block, ref offset);
                this.pedalPumpCountLimit = ParseUInt32(ref pkt.block, ref offset);
                this.inputSw1CountLimit = ParseUInt32(ref pkt.block, ref offset);
                this.inputSw2CountLimit = ParseUInt32(ref pkt.block, ref offset);
                this.hmiInvokeCountLimit = ParseUInt32(ref pkt.block, ref offset);

                // The current values follow the limits in the same five-field order: floored
                // pedal, pedal pump, switch 1, switch 2, HMI invoke.
                this.flooredPedalDurationValue = ParseUInt32(ref pkt.block, ref offset);
                this.pedalPumpDurationValue = ParseUInt32(ref pkt.block, ref offset);
                this.inputSw1DurationValue = ParseUInt32(ref pkt.block, ref offset);
                this.inputSw2DurationValue = ParseUInt32(ref pkt.block, ref offset);
                this.hmiInvokeDurationValue = ParseUInt32(ref pkt.block, ref offset);

                this.flooredPedalCountValue = ParseUInt32(ref pkt.block, ref offset);
                this.pedalPumpCountValue = ParseUInt32(ref pkt.block, ref offset);
                this.inputSw1CountValue = ParseUInt32(ref pkt.block, ref offset);
                this.inputSw2CountValue = ParseUInt32(ref pkt.block, ref offset);
                this.hmiInvokeCountValue = ParseUInt32(ref pkt.block, ref offset);
            }

            /// <summary>
            /// Serializes the fields in the same order ParseBlock reads them. BinaryWriter writes
            /// each uint as four little-endian bytes.
            /// </summary>
            public byte[] ToByteArray()
            {
                var stream = new MemoryStream();
                var writer = new BinaryWriter(stream);


                // The length is forced to the transmit constant just before writing, replacing
                // whatever ParseBlock stored. Because the preamble may be shared with a copy, the
                // copy sees this change too.
                this.preamble.length = OVERRIDE_LIMIT_TRANSMIT_BLOCK_LEN;
                writer.Write(this.preamble.ToByteArray());

                writer.Write(this.flooredPedalDurationLimit);
                writer.Write(this.pedalPumpDurationLimit);
                writer.Write(this.inputSw1DurationLimit);
                writer.Write(this.inputSw2DurationLimit);
                writer.Write(this.hmiInvokeDurationLimit);

                writer.Write(this.flooredPedalCountLimit);
                writer.Write(this.pedalPumpCountLimit);
                writer.Write(this.inputSw1CountLimit);
                writer.Write(this.inputSw2CountLimit);
                writer.Write(this.hmiInvokeCountLimit);

                writer.Write(this.flooredPedalDurationValue);
                writer.Write(this.pedalPumpDurationValue);
                writer.Write(this.inputSw1DurationValue);
                writer.Write(this.inputSw2DurationValue);
                writer.Write(this.hmiInvokeDurationValue);

                writer.Write(this.flooredPedalCountValue);
                writer.Write(this.pedalPumpCountValue);
                writer.Write(this.inputSw1CountValue);
                writer.Write(this.inputSw2CountValue);
                writer.Write(this.hmiInvokeCountValue);

                // ToArray returns only the bytes written, not the stream's spare capacity.
                return stream.ToArray();
            }

            /// <summary>
            /// Compares the preamble magic number, the layout and the ten limits only. The current
            /// values and preamble.length are left out, so a freshly parsed block whose counters
            /// moved still matches. For example, two objects that differ only in
            /// pedalPumpCountValue (3 vs 7) give true, while 10000 vs 9999 in pedalPumpCountLimit
            /// gives false.
            /// </summary>
            public bool LimitsMatch(VmsOverrideLimits other)
            {
                // A null other never matches, and this check also keeps the field reads below from
                // throwing.
                if (other == null)
                {
                    return false;
                }

                // The same instance matches without any field being compared.
                if (ReferenceEquals(this, other))
                {
                    return true;
                }

                return (preamble.magicNumber == other.preamble.magicNumber) &&
                    (preamble.layout == other.preamble.layout) &&

                    (this.flooredPedalDurationLimit == other.flooredPedalDurationLimit) &&
                    (this.pedalPumpDurationLimit == other.pedalPumpDurationLimit) &&
                    (this.inputSw1DurationLimit == other.inputSw1DurationLimit) &&
                    (this.inputSw2DurationLimit == other.inputSw2DurationLimit) &&
                    (this.hmiInvokeDurationLimit == other.hmiInvokeDurationLimit) &&

                    (this.flooredPedalCountLimit == other.flooredPedalCountLimit) &&
                    (this.pedalPumpCountLimit == other.pedalPumpCountLimit) &&
                    (this.inputSw1CountLimit == other.inputSw1CountLimit) &&
                    (this.inputSw2CountLimit == other.inputSw2CountLimit) &&
                    (this.hmiInvokeCountLimit == other.hmiInvokeCountLimit);
            }

            ///////////////////////////////////////////////////////
            // Display routines.
            //
            // Useful for debug output.

            private PropertyInfo[] _PropertyInfos = null;

            /// <summary>
            /// ToString() Override
            /// </summary>
            public override string ToString()
            {
                // This is the same reflection dump as the other printers. Each uint property gives
                // one line, and preamble prints through its own ToString.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    // Only preamble can come back null here, because the uint properties always
                    // hold a value.
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int i = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(i++ + ": " + item.ToString());
                    }
                }
                
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
            //
            /////////////////////////////////////////////////////////
        }

        //------------------------------------------------------------

        // This is System Status.
        public class IsamStatus
        {
            /// <summary>
            /// Reflection cache for ToString, filled on the first call.
            /// </summary>
            private PropertyInfo[] _PropertyInfos = null;

            ///////////////////////////////////////////////////////
            // Preamble
            //
            public BlockPreamble preamble { get; set; }            

            public VmsVehicleCommProtocol vehicleComProtocol { get; set; }

            public VmsCanBaudRate canBaud { get; set; }
            public VmsCanMode canMode { get; set; }

            /// <summary>
            /// GPS speed is kept both as the raw figure read from the block and as miles per hour
            /// derived from it in ParseBlock.
            /// </summary>
            public float roadSpeed_GPS_CmPS { get; set; }
            public float roadSpeed_GPS_MPH { get; set; }

            public UInt16 engineSpeed { get; set; }

            public bool gpsConnected { get; set; }
            public float gpsHDOP { get; set; }

            public float gpsLatitude { get; set; }
            public float gpsLongitude { get; set; }

            public Byte adasSpeedLimit { get; set; }

            public bool cellConnected { get; set; }
            public Byte cellSignalStrength { get; set; }

            public bool wifiConnected { get; set; }
            public Byte wifiSignalStrength { get; set; }
            /// <summary>
            /// Decoded from a fixed-width byte field and cut at its first zero byte.
            /// </summary>
            public string wifiSSID { get; set; }

            public bool trackingServerConnected { get; set; }
            public bool adasActive { get; set; }
            public bool loggingActive { get; set; }

            /// <summary>
            /// Built in ParseBlock as dotted text from four raw bytes.
            /// </summary>
            public string wifiIpAddress { get; set; }

            public float roadSpeed_Vehicle_KmPH { get; set; }
            public float roadSpeed_Vehicle_MPH { get; set; }

            /// <summary>
            /// The fixed width of the SSID field. ParseBlock always consumes exactly this many
            /// bytes whatever the text length, which keeps the later fields aligned.
            /// </summary>
            private const int WIFI_SSID_LEN = 33;
        
            //
            ///////////////////////////////////////////////////////
           
            public IsamStatus()
            {
                // ParseBlock parses into this preamble object, so a status must come from a
                // constructor before it is parsed.
                preamble = new BlockPreamble();
                preamble.magicNumber = Protocol.MagicNumber.PRO_MAGIC_NUMBER_VMS_ISAM_STATUS;
                preamble.layout = 0;
                preamble.length = 168;
            }

            public IsamStatus(IsamStatus stat)
            {
                // Shares the preamble object with stat, so parsing into either instance changes
                // both preambles. The other fields are values or immutable strings and stay
                // independent.
                this.preamble = stat.preamble;

                this.vehicleComProtocol = stat.vehicleComProtocol;

                this.canBaud = stat.canBaud;
                this.canMode = stat.canMode;

                this.roadSpeed_GPS_CmPS = stat.roadSpeed_GPS_CmPS;
                this.roadSpeed_GPS_MPH = stat.roadSpeed_GPS_MPH;

                this.engineSpeed = stat.engineSpeed;

                this.gpsConnected = stat.gpsConnected;
                this.gpsHDOP = stat.gpsHDOP;

                this.gpsLatitude = stat.gpsLatitude;
                this.gpsLongitude = stat.gpsLongitude;

                this.adasSpeedLimit = stat.adasSpeedLimit;

                this.cellConnected = stat.cellConnected;
                this.cellSignalStrength = stat.cellSignalStrength;

                this.wifiConnected = stat.wifiConnected;
                this.wifiSignalStrength = stat.wifiSignalStrength;
                this.wifiSSID = stat.wifiSSID;

                this.trackingServerConnected = stat.trackingServerConnected;
                this.adasActive = stat.adasActive;
                this.loggingActive = stat.loggingActive;

                this.wifiIpAddress = stat.wifiIpAddress;

                this.roadSpeed_Vehicle_KmPH = stat.roadSpeed_Vehicle_KmPH;
                this.roadSpeed_Vehicle_MPH = stat.roadSpeed_Vehicle_MPH;
            }

            /// <summary>
            /// Walks the status block field by field from offset 0. Every read advances the offset,
            /// so the order of these statements is the wire layout.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
                int offset = 0;
                preamble.Parse(ref pkt.block, ref offset);

                // The byte is cast straight to the enum. A value with no named member still
                // converts and prints as its number.
                this.vehicleComProtocol = (Protocol.VmsVehicleCommProtocol)ParseByte(ref pkt.block, ref offset);

                // One byte carries two CAN settings: bit 0 is the baud selector and bits 6–7 are
                // the mode, while bits 1–5 are ignored. For example, 0xC1 gives baud 1 and mode 3,
                // and 0x40 gives baud 0 and mode 1.
                byte canNotes = ParseByte(ref pkt.block, ref offset);
                this.canBaud = (VmsCanBaudRate)(canNotes & 0x01);
                this.canMode = (VmsCanMode)((canNotes >> 6) & 0x03);

                // The raw speed comes from a 16-bit read, and multiplying by 0.0223694 converts
                // centimetres per second to MPH. For example, 1000 becomes about 22.37 MPH.
                this.roadSpeed_GPS_CmPS = ParseUInt16(ref pkt.block, ref offset);
                this.roadSpeed_GPS_MPH = this.roadSpeed_GPS_CmPS * 0.0223694f;

                this.engineSpeed = ParseUInt16(ref pkt.block, ref offset);
                this.gpsConnected = ParseBool(ref pkt.block, ref offset);

                // HDOP is sent in tenths: a byte of 15 becomes 1.5, and the largest byte, 255,
                // becomes 25.5.
                this.gpsHDOP = (ParseByte(ref pkt.block, ref offset) / 10f);

                // Latitude and longitude arrive as unsigned 32-bit values spread over their whole
                // range, and the converters at the end of the class map them to degrees.
                this.gpsLatitude = ConvertIsamGpsLatitude(ParseUInt32(ref pkt.block, ref offset));
                this.gpsLongitude = ConvertIsamGpsLongitude(ParseUInt32(ref pkt.block, ref offset));

                this.adasSpeedLimit = ParseByte(ref pkt.block, ref offset);

                this.cellConnected = ParseBool(ref pkt.block, ref offset);
                this.cellSignalStrength = ParseByte(ref pkt.block, ref offset);

                this.wifiConnected = ParseBool(ref pkt.block, ref offset);
                this.wifiSignalStrength = ParseByte(ref pkt.block, ref offset);

                // All 33 bytes are read even for a shorter SSID, so the offset lands on the next
                // field.
                byte[] bytes = new byte[WIFI_SSID_LEN];

                for (int i = 0; i < WIFI_SSID_LEN; i++)
                {
                    bytes[i] = ParseByte(ref pkt.block, ref offset);
                }

                // Decodes up to the first zero byte, or all 33 bytes if there is none. For
                // example, bytes H, o, m, e, 0 and then anything give "Home". ASCII decoding turns
                // bytes above 127 into '?'.
                this.wifiSSID = Encoding.ASCII.GetString(bytes, 0,
                    (Array.IndexOf(bytes, (Byte)0x00) >= 0 ? Array.IndexOf(bytes, (Byte)0x00) : bytes.Length));

                this.trackingServerConnected = ParseBool(ref pkt.block, ref offset);
                this.adasActive = ParseBool(ref pkt.block, ref offset);
                this.loggingActive = ParseBool(ref pkt.block, ref offset);

                // The SSID buffer is reused for the four address bytes. Only indexes 0–3 are
                // overwritten and then read, so the leftover SSID bytes beyond them are never
                // used.
                for (int i = 0; i < 4; i++)
                {
                    bytes[i] = ParseByte(ref pkt.block, ref offset);
                }

                // Each byte prints as a decimal number, first byte first, joined with dots.
                this.wifiIpAddress = string.Format("{0}.{1}.{2}.{3}",
                    bytes[0], bytes[1], bytes[2], bytes[3]);

                // Vehicle speed is a single byte, so it ranges from 0 to 255 km/h. Multiplying by
                // 0.621371 converts it to MPH, so 100 becomes about 62.14.
                this.roadSpeed_Vehicle_KmPH = ParseByte(ref pkt.block, ref offset);
                this.roadSpeed_Vehicle_MPH = this.roadSpeed_Vehicle_KmPH * 0.621371f;
            }

            ///////////////////////////////////////////////////////
            // Display routines.
            //
            // Useful for debug output.

            /// <summary>
            /// ToString() Override
            /// </summary>
            public override string ToString()
            {
                // This is the same dump as the other printers. The strings wifiSSID and
                // wifiIpAddress print once as text, and before any parse they show as (null).
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int i = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(i++ + ": " + item.ToString());
                    }
                }
                
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
            //
            /////////////////////////////////////////////////////////

            private const float GPS_SCALE_FACTOR = 4294967296f;

            /// <summary>
            /// Maps the unsigned range 0 to 2^32 (GPS_SCALE_FACTOR) linearly onto -90 to +90
            /// degrees. For example, 0 gives -90 and 2^31 gives 0. The maximum, 4294967295, rounds
            /// to 2^32 as a float and gives exactly +90.
            /// </summary>
            private static float ConvertIsamGpsLatitude(uint value)
            {
                return (float)value * 180f / GPS_SCALE_FACTOR - 90f;
            }

            /// <summary>
            /// Uses the same mapping over 360 degrees: 0 gives -180, 2^30 gives -90 and 2^31 gives
            /// 0.
            /// </summary>
            private static float ConvertIsamGpsLongitude(uint value)
            {
                return (float)value * 360f / GPS_SCALE_FACTOR - 180f;
            }
        }
        
        //------------------------------------------------------------
        // System Configuration Management
        public partial class IsamConfiguration
        {
            /// <summary>
            /// As private fields these carry no option tag and are not returned by GetProperties.
            /// </summary>
            private uint isaTagReserved1;
            private uint isaTagReserved2;
            private uint isaTagReserved3;
            private uint isaTagReserved4;

            /// <summary>
            /// Reflection cache for the property list; it starts null.
            /// </summary>
            private PropertyInfo[] _PropertyInfos;

            ///////////////////////////////////////////////////////
            // Variables associated with ISAM configuration, which 
            // may also be stored in the database.

            [UnifiedOption("hardAccelThreshold", typeof(double))]
            public float hardAccelThreshold { get; set; }
            
            /// <summary>
            /// The option type can differ from the property type. The thresholds are tagged double
            /// but stored as float, and the byte settings such as overspeedThreshold are tagged
            /// int. Any value placed in a property must still fit its own type, for example 0–255
            /// for a byte.
            /// </summary>
            [UnifiedOption("hardBrakeThreshold", typeof(double))]
            public float hardBrakeThreshold { get; set; }

            [UnifiedOption("overspeedThreshold", typeof(int))]
            public Byte overspeedThreshold { get; set; }

            [UnifiedOption("wifiSSID_1", typeof(string))]
            public string wifiSSID_1 { get; set; }

            /// <summary>
            /// Four SSID and password pairs follow as free text. The constants near the end of the
            /// class name fixed widths of 33 and 65 bytes for these fields.
            /// </summary>
            [UnifiedOption("wifiPassword_1", typeof(string))]
            public string wifiPassword_1 { get; set; }


            [UnifiedOption("wifiSSID_2", typeof(string))]
            public string wifiSSID_2 { get; set; }

            [UnifiedOption("wifiPassword_2", typeof(string))]
            public string wifiPassword_2 { get; set; }


            [UnifiedOption("wifiSSID_3", typeof(string))]
            public string wifiSSID_3 { get; set; }

            [UnifiedOption("wifiPassword_3", typeof(string))]
            public string wifiPassword_3 { get; set; }


            [UnifiedOption("wifiSSID_4", typeof(string))]
            public string wifiSSID_4 { get; set; }

            [UnifiedOption("wifiPassword_4", typeof(string))]
            public string wifiPassword_4 { get; set; }

            [UnifiedOption("tripLoggingEnabled", typeof(bool))]
            public bool tripLoggingEnabled { get; set; }

            [UnifiedOption("overspeedDebounceSec", typeof(int))]
            public Byte overspeedDebounceSec { get; set; }

            [UnifiedOption("tripServerCell", typeof(bool))]
            public bool tripServerCell { get; set; }

            [UnifiedOption("maxLogDays", typeof(int))]
            public Byte maxLogDays { get; set; }



            [UnifiedOption("overspeedLockoutHours", typeof(int))]
            public Byte overspeedLockoutHours { get; set; }


            // isaTagConfigGnss2
            [UnifiedOption("isaTagConfigGnss2_RecordEnabled", typeof(bool))]
            public bool isaTagConfigGnss2_RecordEnabled { get; set; }

            /// <summary>
            /// Each tag group has the same five settings: three switches and two frequencies. The
            /// switches correspond to the three flag masks below, and the frequencies to the two
            /// bit fields.
            /// </summary>
            [UnifiedOption("isaTagConfigGnss2_CellTransmit", typeof(bool))]
            public bool isaTagConfigGnss2_CellTransmit { get; set; }

            [UnifiedOption("isaTagConfigGnss2_LsListenerTransmit", typeof(bool))]
            public bool isaTagConfigGnss2_LsListenerTransmit { get; set; }

            /// <summary>
            /// The option name carries a suffix (_mSec) that the property name lacks, so the two
            /// names differ here.
            /// </summary>
            [UnifiedOption("isaTagConfigGnss2_RecordFrequency_mSec", typeof(uint))]
            public uint isaTagConfigGnss2_RecordFrequency { get; set; }

            /// <summary>
            /// This is a UInt16 property, but the bit field named by LS_TX_FREQ_MASK holds at most
            /// 511.
            /// </summary>
            [UnifiedOption("isaTagConfigGnss2_LsTxFrequency_Sec", typeof(ushort))]
            public UInt16 isaTagConfigGnss2_LsTxFrequency { get; set; }

            // isaTagConfigGnssST
            [UnifiedOption("isaTagConfigGnssST_RecordEnabled", typeof(bool))]
            public bool isaTagConfigGnssST_RecordEnabled { get; set; }

            [UnifiedOption("isaTagConfigGnssST_CellTransmit", typeof(bool))]
            public bool isaTagConfigGnssST_CellTransmit { get; set; }

            [UnifiedOption("isaTagConfigGnssST_LsListenerTransmit", typeof(bool))]
            public bool isaTagConfigGnssST_LsListenerTransmit { get; set; }

            [UnifiedOption("isaTagConfigGnssST_RecordFrequency_mSec", typeof(uint))]
            public uint isaTagConfigGnssST_RecordFrequency { get; set; }

            [UnifiedOption("isaTagConfigGnssST_LsTxFrequency_Sec", typeof(ushort))]
            public UInt16 isaTagConfigGnssST_LsTxFrequency { get; set; }

            //isaTagConfigGnssLT
            [UnifiedOption("isaTagConfigGnssLT_RecordEnabled", typeof(bool))]
            public bool isaTagConfigGnssLT_RecordEnabled { get; set; }

            [UnifiedOption("isaTagConfigGnssLT_CellTransmit", typeof(bool))]
            public bool isaTagConfigGnssLT_CellTransmit { get; set; }

            [UnifiedOption("isaTagConfigGnssLT_LsListenerTransmit", typeof(bool))]
            public bool isaTagConfigGnssLT_LsListenerTransmit { get; set; }

            [UnifiedOption("isaTagConfigGnssLT_RecordFrequency_mSec", typeof(uint))]
            public uint isaTagConfigGnssLT_RecordFrequency { get; set; }

            [UnifiedOption("isaTagConfigGnssLT_LsTxFrequency_Sec", typeof(ushort))]
            public UInt16 isaTagConfigGnssLT_LsTxFrequency { get; set; }

            //isaTagConfigGnssAN
            [UnifiedOption("isaTagConfigGnssAN_RecordEnabled", typeof(bool))]
            public bool isaTagConfigGnssAN_RecordEnabled { get; set; }

            [UnifiedOption("isaTagConfigGnssAN_CellTransmit", typeof(bool))]
            public bool isaTagConfigGnssAN_CellTransmit { get; set; }

            [UnifiedOption("isaTagConfigGnssAN_LsListenerTransmit", typeof(bool))]
            public bool isaTagConfigGnssAN_LsListenerTransmit { get; set; }

            [UnifiedOption("isaTagConfigGnssAN_RecordFrequency_mSec", typeof(uint))]
            public uint isaTagConfigGnssAN_RecordFrequency { get; set; }

            [UnifiedOption("isaTagConfigGnssAN_LsTxFrequency_Sec", typeof(ushort))]
            public UInt16 isaTagConfigGnssAN_LsTxFrequency { get; set; }

            // isaTagConfigAdasLC
            [UnifiedOption("isaTagConfigAdasLC2_RecordEnabled", typeof(bool))]
            public bool isaTagConfigAdasLC2_RecordEnabled { get; set; }

            [UnifiedOption("isaTagConfigAdasLC2_CellTransmit", typeof(bool))]
            public bool isaTagConfigAdasLC2_CellTransmit { get; set; }

            [UnifiedOption("isaTagConfigAdasLC2_LsListenerTransmit", typeof(bool))]
            public bool isaTagConfigAdasLC2_LsListenerTransmit { get; set; }

            [UnifiedOption("isaTagConfigAdasLC2_RecordFrequency_mSec", typeof(uint))]
            public uint isaTagConfigAdasLC2_RecordFrequency { get; set; }

            [UnifiedOption("isaTagConfigAdasLC2_LsTxFrequency_Sec", typeof(ushort))]
            public UInt16 isaTagConfigAdasLC2_LsTxFrequency { get; set; }

            // isaTagConfigAdasLP
            [UnifiedOption("isaTagConfigAdasLP2_RecordEnabled", typeof(bool))]
            public bool isaTagConfigAdasLP2_RecordEnabled { get; set; }

            [UnifiedOption("isaTagConfigAdasLP2_CellTransmit", typeof(bool))]
            public bool isaTagConfigAdasLP2_CellTransmit { get; set; }

            [UnifiedOption("isaTagConfigAdasLP2_LsListenerTransmit", typeof(bool))]
            public bool isaTagConfigAdasLP2_LsListenerTransmit { get; set; }

            [UnifiedOption("isaTagConfigAdasLP2_RecordFrequency_mSec", typeof(uint))]
            public uint isaTagConfigAdasLP2_RecordFrequency { get; set; }

            [UnifiedOption("isaTagConfigAdasLP2_LsTxFrequency_Sec", typeof(ushort))]
            public UInt16 isaTagConfigAdasLP2_LsTxFrequency { get; set; }

            // isaTagConfigEvent2
            [UnifiedOption("isaTagConfigEvent2_RecordEnabled", typeof(bool))]
            public bool isaTagConfigEvent2_RecordEnabled { get; set; }
            //
            ///////////////////////////////////////////////////////

            ///////////////////////////////////////////////////////
            // Preamble
            //
            public BlockPreamble preamble { get; set; }
            //
            ///////////////////////////////////////////////////////

            const int WIFI_SSID_LEN = 33;
            /// <summary>
            /// Both widths are byte counts, and the SSID width matches the one IsamStatus reads.
            /// </summary>
            const int WIFI_SSID_PASSWORD_LEN = 65;

            /// <summary>
            /// The top three bits of a 32-bit tag word are single flags: bit 29 is record enable,
            /// bit 30 is cell transmit and bit 31 is LS transmit.
            /// </summary>
            const uint RECORD_ENABLE_MASK   = 0x20000000;
            const uint CELL_TRANSMIT_MASK   = 0x40000000;
            const uint LS_TRANSMIT_MASK     = 0x80000000;

            /// <summary>
            /// Bits 20–28 hold the LS transmit frequency: masking with 0x1FF00000 and shifting
            /// right by 20 yields 0–511. For example, a stored value of 5 sits in the word as 5
            /// &lt;&lt; 20 = 0x00500000.
            /// </summary>
            const int LS_TX_FREQ_SHIFT = 20;
            const uint LS_TX_FREQ_MASK = 0x1FF00000;
            const UInt16 LS_TX_FREQ_MAX = 511;

            /// <summary>
            /// Bits 0–19 hold the record frequency, from 0 to 1048575 (2^20 − 1). Together with the
            /// flags and the LS field, the masks cover all 32 bits without overlap. For example,
            /// record enabled, LS frequency 5 and record frequency 1000 combine to 0x20000000 |
            /// 0x00500000 | 0x3E8 = 0x205003E8.
            /// </summary>
            const uint RECORD_FREQ_MASK = 0x000FFFFF;
            const uint RECORD_FREQ_MAX = 1048575;
        }
    }
}
