/*
 * Holds records that Protocol turns into byte blocks or reads back from them: GPS data, program
 * and random test times, a day-of-week bit mask, the VMS Hello and status blocks, and the VMS
 * configuration settings. Incoming blocks are decoded by Parse or ParseBlock. These read fields
 * one after another through the ParseByte, ParseUInt16 and ParseBool helpers, which share one
 * index passed by reference, so each read starts where the previous one stopped. Outgoing bytes
 * come from ToByteArray, which writes the same fields in the same order with a BinaryWriter over a
 * MemoryStream. Each ToString lists the public properties by reflection and caches the
 * PropertyInfo array after its first call.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Linq;
using System.Xml.Serialization;
using PlusDeviceHandler;
using System.IO;
using System.Reflection;


namespace L250_DLL
{
    public partial class Protocol
    {

        public partial class GpsData
        {
            /// <summary>
            /// Writes the GPS fields back to back in a fixed order. BinaryWriter gives each value
            /// its own binary width, little-endian for multi-byte numbers, with no separators. A
            /// reader therefore has to know both the field types and this order to decode the
            /// result.
            /// </summary>
            public byte[] ToByteArray()
            {
                var stm = new MemoryStream();
                var writer = new BinaryWriter(stm);

                writer.Write(fix);
                writer.Write(numberOfSatellites);
                writer.Write(latitudeWhole);
                writer.Write(latitudeFraction);
                writer.Write(longitudeWhole);
                writer.Write(longitudeFraction);
                // The fix time is embedded as its own serialized bytes. Write(byte[]) adds no
                // length prefix, so every field after it lands at a fixed offset only if fixTime
                // always produces the same number of bytes.
                writer.Write(fixTime.ToByteArray());
                writer.Write(altitude);
                writer.Write(speedKM);
                writer.Write(courseOverGround);

                // Returns a copy of everything written, sized exactly to the data.
                return stm.ToArray();
            }

            public override string ToString()
            {
                // Reflection is costly, so the property list is fetched on the first call and
                // reused on later ones.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    // A null property value prints as the text (null) instead of causing a call on
                    // a null reference.
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    // Collections also get one numbered line per item, counting from 0. String is
                    // excluded because it is enumerable and would otherwise be listed one
                    // character at a time.
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int ii = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(ii++ + ": " + item.ToString());
                    }
                }
                return sb.ToString();
            }
        }

        /// <summary>
        /// Holds one scheduled test time: hour and minute, a 16-bit window and a dayMask built from
        /// DayMask bits. It serializes to five bytes.
        /// </summary>
        public class ProgramTestTime
        {
            public byte hour { get; set; }
            public byte minute { get; set; }
            public UInt16 window { get; set; }
            public byte dayMask { get; set; }

            /// <summary>
            /// Empty ProgramTestTime
            /// </summary>
            public ProgramTestTime()
            {
                // A new record has no days selected, and hour, minute and window stay at zero
                // until they are set or parsed.
                dayMask = 0x00;
            }

            /// <summary>
            /// Copy constructor 
            /// </summary>
            /// <param name="ptt"></param>
            public ProgramTestTime(ProgramTestTime ptt)
            {
                // Every member is a value type, so the copy does not depend on the source
                // afterwards.
                hour = ptt.hour;
                minute = ptt.minute;
                window = ptt.window;
                dayMask = ptt.dayMask;
            }
            //-------------------------------------------------
            public void Parse(ref byte[] block, ref int index)
            {
                // Reads hour, minute, a two-byte window and dayMask, leaving index just past
                // dayMask so the caller can go on to the next record. This order must stay in step
                // with ToByteArray, or values land in the wrong fields.
                hour = ParseByte(ref block, ref index);
                minute = ParseByte(ref block, ref index);
                window = ParseUInt16(ref block, ref index);
                dayMask = ParseByte(ref block, ref index);
            }
            //-------------------------------------------------
            public byte[] ToByteArray()
            {
                var stm = new MemoryStream();
                var writer = new BinaryWriter(stm);

                // Layout is hour, minute, window as two little-endian bytes, then dayMask, five
                // bytes in all. Example: 7:30 with window 15 on Monday and Friday (0x22) gives 07
                // 1E 0F 00 22.
                writer.Write(this.hour);
                writer.Write(this.minute);
                writer.Write(this.window);
                writer.Write(this.dayMask);

                return stm.ToArray();
            }

            /// <summary>
            /// Filled on the first ToString call and kept for this instance only.
            /// </summary>
            private PropertyInfo[] _PropertyInfos = null;
            //-------------------------------------------------
            public override string ToString()
            {
                // Uses the same property listing as GpsData.ToString, including the per-item lines
                // for collection properties.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int ii = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(ii++ + ": " + item.ToString());
                    }
                }
                return sb.ToString();
            }
        }

        /// <summary>
        /// Holds a test time given as a start and an end hour and minute, plus window, dayMask and
        /// a noPrompt flag. It serializes to eight bytes.
        /// </summary>
        public class RandomTestTime
        {
            public byte startHour { get; set; }
            public byte startMinute { get; set; }
            public byte endHour { get; set; }
            public byte endMinute { get; set; }
            public UInt16 window { get; set; }
            public byte dayMask { get; set; }	// Used for diagnostic messages only
            public bool noPrompt {get; set;}
            /// <summary>
            /// Empty RandomTestTime
            /// </summary>
            public RandomTestTime()
            {
                // As with ProgramTestTime, a new record has no days selected and all other fields
                // start at zero or false.
                dayMask = 0x00;
            }

            public RandomTestTime(RandomTestTime rtt)
            {
                // Every member is a value type, so this is a full, independent copy that includes
                // noPrompt.
                startHour = rtt.startHour;
                startMinute = rtt.startMinute;
                endHour = rtt.endHour;
                endMinute = rtt.endMinute;
                window = rtt.window;
                dayMask = rtt.dayMask;
                noPrompt = rtt.noPrompt;
            }
            //-------------------------------------------------
            public void Parse(ref byte[] block, ref int index)
            {
                // Reads four one-byte time fields, the two-byte window, dayMask and a one-byte
                // bool, eight bytes in total. The order must match ToByteArray exactly.
                startHour = ParseByte(ref block, ref index);
                startMinute = ParseByte(ref block, ref index);
                endHour = ParseByte(ref block, ref index);
                endMinute = ParseByte(ref block, ref index);
                window = ParseUInt16(ref block, ref index);
                dayMask = ParseByte(ref block, ref index);
                noPrompt = ParseBool(ref block, ref index);
            }
            //-------------------------------------------------
            public byte[] ToByteArray()
            {
                var stm = new MemoryStream();
                var writer = new BinaryWriter(stm);

                writer.Write(this.startHour);
                writer.Write(this.startMinute);
                writer.Write(this.endHour);
                writer.Write(this.endMinute);
                writer.Write(this.window);
                writer.Write(this.dayMask);
                // BinaryWriter writes a bool as one byte, 1 for true and 0 for false, which makes
                // the record 4 + 2 + 1 + 1 = 8 bytes.
                writer.Write(this.noPrompt);

                return stm.ToArray();
            }

            /// <summary>
            /// Cached property list for ToString, filled on the first call.
            /// </summary>
            private PropertyInfo[] _PropertyInfos = null;
            //-------------------------------------------------
            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int ii = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(ii++ + ": " + item.ToString());
                    }
                }
                return sb.ToString();
            }

        }

        /// <summary>
        /// Bit mask for days of the week.  One day per bit
        /// </summary>
        public static class DayMask
        {
            /// <summary>
            /// Bit 0x01 has no day assigned, so Monday starts at 0x02. Combine days with bitwise
            /// OR, for example MONDAY | WEDNESDAY | FRIDAY = 0x2A, cast back to byte because OR on
            /// bytes yields an int. Test a single day with (mask &amp; TUESDAY) != 0.
            /// </summary>
            public static byte MONDAY = 0x02;
            public static byte TUESDAY = 0x04;
            public static byte WEDNESDAY = 0x08;
            public static byte THURSDAY = 0x10;
            public static byte FRIDAY = 0x20;
            public static byte SATURDAY = 0x40;
            public static byte SUNDAY = 0x80;
        }


        /// <summary>
        /// A Hello from VMS device
        /// </summary>
        public partial class VmsHello
        {
            /// <summary>
            /// Cached property list used only by ToString.
            /// </summary>
            private PropertyInfo[] _PropertyInfos = null;
            public BlockPreamble preamble { get; set; }
            public VmsDeviceId deviceId { get; set; }

            /// <summary>
            /// Holds dotted three-part text. ParseBlock builds it from three bytes, and ToByteArray
            /// splits it back into three bytes.
            /// </summary>
            public string version { get; set; }

            /// <summary>
            /// Does the device require a host Hello?
            /// </summary>
            public bool needHello { get; set; }
            //-------------------------------------------------
            public VmsHello()
            {
                // Set up preamble
                preamble = new BlockPreamble();
                // Sets up the preamble for a block sent from the host. ParseBlock overwrites it
                // with whatever the received block carries.
                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_VMS_HELLO;
                preamble.layout = 0;		// Layout not used in Host to Comm Device data xfers
                preamble.length = 12;      // Just the size of the Hello Block
                // This default is what gets sent if the object goes out before a version is set or
                // parsed.
                version = "1.2.3";
            }
            //-------------------------------------------------
            public VmsHello(VmsHello hello)
            {
                // The preamble reference is shared, not copied, so changing it through either
                // object affects both. deviceId is copied by value.
                preamble = hello.preamble;
                deviceId = hello.deviceId;
                version = hello.version;

                needHello = hello.needHello;
            }
            //-------------------------------------------------
            public void ParseBlock(ref GenericPkt pkt)
            {
                int index = 0;	// Start at beginning of block

                // Relies on preamble already being non-null, which both constructors provide. The
                // preamble is read first, and index then points at the first body byte.
                preamble.Parse(ref pkt.block, ref index);
                // The device id is one byte cast straight to VmsDeviceId. A value with no matching
                // enum member is kept as it is, not rejected.
                deviceId = (VmsDeviceId)ParseByte(ref pkt.block, ref index);
                byte byte1 = ParseByte(ref pkt.block, ref index);
                byte byte2 = ParseByte(ref pkt.block, ref index);
                byte byte3 = ParseByte(ref pkt.block, ref index);

                // Example: the bytes 1, 2 and 3 give the version text "1.2.3".
                version = byte1.ToString() + "." + byte2.ToString() + "." + byte3.ToString();
                // needHello is the last body field, so the body is five bytes after the preamble.
                needHello = ParseBool(ref pkt.block, ref index);
            }
            //-------------------------------------------------
            /// <summary>
            /// Gets a Hello packet in the form required to send to the device.
            /// </summary>
            /// <returns></returns>
            public byte[] ToByteArray()
            {
                // Output is the preamble bytes followed by device id, three version bytes and
                // needHello, the same order ParseBlock reads.
                var stm = new MemoryStream();
                var writer = new BinaryWriter(stm);
                // Only receives TryParse's out value. Its contents are never used.
                byte tempByte;
                
                writer.Write(this.preamble.ToByteArray());
                writer.Write((byte)this.deviceId);
                string[] vects = version.Split('.');
                if (vects.Length != 3 || !vects.All(v => byte.TryParse(v, out tempByte)))
                    vects = new string[] { "0","0","0"}; // in case split failed or version digits are not byte type.
                // Byte.Parse does not throw here, because every part has already passed
                // byte.TryParse under the same default number style and culture.
                writer.Write(Byte.Parse(vects[0]));
                writer.Write(Byte.Parse(vects[1]));
                writer.Write(Byte.Parse(vects[2]));
                writer.Write(this.needHello);

                return stm.ToArray();
            }
            //-------------------------------------------------
            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int ii = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(ii++ + ": " + item.ToString());
                    }
                }
                // Keeps the dumps of consecutive messages visibly apart when they are written one
                // after another.
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
        }


        /// <summary>
        /// Basic VMS Device Status
        /// </summary>
        public partial class VmsStatus
        {
            /// <summary>
            /// Cached property list used only by ToString.
            /// </summary>
            private PropertyInfo[] _PropertyInfos = null;

            public BlockPreamble preamble { get; set; }
            public VmsVehicleCommProtocol vehicleComProtocol { get; set; }
            public VmsCanBaudRate canBaud { get; set; }
            public VmsCanMode canMode { get; set; }
            public bool isaEnabled { get; set; }
            public bool rtuActive { get; set; }
            public bool inTunnel { get; set; }
            public bool gpsValid { get; set; }
            public bool speedLimitLookup { get; set; }
            public float roadSpeed { get; set; }
            public UInt16 engineSpeed { get; set; }
            public byte accelPedalPosition { get; set; }
        
            /// <summary>
            /// Prepares a preamble with length 10 for host-to-device sends. All status fields stay
            /// at their default values until ParseBlock fills them.
            /// </summary>
            public VmsStatus()
            {
                // Set up preamble for host to dev sends.
                preamble = new BlockPreamble();
                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_VMS_HELLO;
                preamble.layout = 0;		// Layout not used in Host to Comm Device data xfers
                preamble.length = 10;
            }

            public VmsStatus(VmsStatus stat)
            {
                // The preamble reference is shared with the source, as in VmsHello's copy
                // constructor. Every other member is a value type and is copied.
                preamble = stat.preamble;
                vehicleComProtocol = stat.vehicleComProtocol;
                canBaud = stat.canBaud;
                canMode = stat.canMode;
                isaEnabled = stat.isaEnabled;
                rtuActive = stat.rtuActive;
                inTunnel = stat.inTunnel;
                gpsValid = stat.gpsValid;
                speedLimitLookup = stat.speedLimitLookup;
                roadSpeed = stat.roadSpeed;
                engineSpeed = stat.engineSpeed;
                accelPedalPosition = stat.accelPedalPosition;
            }


            /// <summary>
            /// Decodes a received status block. After the preamble come a protocol byte, a CAN bit
            /// byte, a flag byte, two 16-bit values and one byte, eight body bytes in that order.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
                // Parsing starts at offset 0 because the block begins with its own preamble.
                int index = 0;	// Start at beginning of block

                preamble.Parse(ref pkt.block, ref index);
                
                vehicleComProtocol = (VmsVehicleCommProtocol)ParseByte(ref pkt.block, ref index);
                // Only bit 0 and bits 6 to 7 of this byte are read, and bits 1 to 5 are ignored.
                // Example: 0xC1 gives canBaud 1 and canMode 3.
                byte getBits = ParseByte(ref pkt.block, ref index);
                canBaud = (VmsCanBaudRate)(getBits & 0x01);
                canMode = (VmsCanMode)((getBits >> 6) & 0x03);
                

                // Only bits 0 to 4 are read, one flag each, and bits 5 to 7 are ignored. Example:
                // 0x09 sets isaEnabled and gpsValid and clears the other three flags.
                getBits = ParseByte(ref pkt.block, ref index);
                isaEnabled = (getBits & 0x01) != 0x00;
                rtuActive = (getBits & 0x02) != 0x00;
                inTunnel = (getBits & 0x04) != 0x00;
                gpsValid = (getBits & 0x08) != 0x00;
                speedLimitLookup = (getBits & 0x10) != 0x00;
                // Road speed arrives in hundredths as a 16-bit value. A raw 6550 becomes 65.5, and
                // the largest raw value, 65535, gives 655.35.
                roadSpeed =  ParseUInt16(ref pkt.block, ref index) /100f;
                engineSpeed = ParseUInt16(ref pkt.block, ref index);
                // The single pedal byte is the last body field, so its value is kept as a raw 0 to
                // 255 number.
                accelPedalPosition = ParseByte(ref pkt.block, ref index);
            }


            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int ii = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(ii++ + ": " + item.ToString());
                    }
                }
                // Separator line, the same as in VmsHello.ToString, so status and Hello dumps read
                // alike.
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
        }


        public partial class VmsConfiguration
        {
            /// <summary>
            /// These are single bits from 0x01 to 0x10 that do not overlap, so any combination fits
            /// in one byte. Each has a like-named Enabled property below.
            /// </summary>
            private const byte LIMIT_STATE_ENGINE_SPEED             = 0x01;
            private const byte LIMIT_STATE_ROAD_SPEED               = 0x02;
            private const byte LIMIT_STATE_ACCELERATION_CTRL        = 0x04;
            private const byte LIMIT_STATE_FORWARD_PREDICT          = 0x08;
            private const byte LIMIT_STATE_PEDAL_PUMP               = 0x10;
            private PropertyInfo[] _PropertyInfos = null;

            public BlockPreamble preamble { get; set; }

            /// <summary>
            /// Each UnifiedOption gives the setting a name string and a value type. Float settings
            /// are tagged double; byte, sbyte, UInt16 and enum settings are tagged int; bool
            /// settings are tagged bool.
            /// </summary>
            [UnifiedOption("engineSpeedLimitingEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool engineSpeedLimitingEnabled { get; set; }
            [UnifiedOption("roadSpeedLimitingEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool roadSpeedLimitingEnabled { get; set; }
            [UnifiedOption("accelerationControlEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool accelerationControlEnabled { get; set; }
            [UnifiedOption("forwardPredictEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool forwardPredictEnabled { get; set; }
            [UnifiedOption("pedalPumpEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool pedalPumpEnabled { get; set; }
            /// <summary>
            /// Private whole and fraction bytes kept beside the public float roadSpeedLimit. Being
            /// private, they carry no UnifiedOption and are not among the public properties that
            /// reflection lists.
            /// </summary>
            private byte roadSpeedLimitWhole { get; set; }
            private byte roadSpeedLimitFraction { get; set; }
            [UnifiedOption("roadSpeedLimit", typeof(double), DbStorageUnitType.Default, 1)]
            public float roadSpeedLimit { get; set; }
            /// <summary>
            /// Private whole and fraction pair beside the public float roadSpeedPoles, laid out the
            /// same way as the road speed limit pair.
            /// </summary>
            private byte roadSpeedPolesWhole { get; set; }
            private byte roadSpeedPolesFraction { get; set; }
            [UnifiedOption("roadSpeedPoles", typeof(double), DbStorageUnitType.Default, 1)]
            public float roadSpeedPoles { get; set; }
            [UnifiedOption("engineSpeedLimit",typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 engineSpeedLimit { get; set; }
            /// <summary>
            /// Private whole and fraction pair beside the public float engineAlternatorPulse, with
            /// no option attribute.
            /// </summary>
            private byte engineAlternatorPulseWhole { get; set; }
            private byte engineAlternatorPulseFraction { get; set; }
            [UnifiedOption("engineAlternatorPulse", typeof(double), DbStorageUnitType.Default, 1)]
            public float engineAlternatorPulse { get; set; }
            [UnifiedOption("roadSpeedLossThrottlePercent", typeof(int), DbStorageUnitType.Default, 1)]
            public byte roadSpeedLossThrottlePercent { get; set; }
            [UnifiedOption("pedalPumpTimeout", typeof(int), DbStorageUnitType.Default, 1)]
            public byte pedalPumpTimeout { get; set; }
            [UnifiedOption("accelerationRampCurve", typeof(int), DbStorageUnitType.Default, 1)]
            public byte accelerationRampCurve { get; set; }
            [UnifiedOption("vehicleClassification", typeof(int), DbStorageUnitType.Default, 1)]
            public VmsVehicleClass vehicleClassification { get; set; }
            /// <summary>
            /// Signed, unlike most byte settings here, so it can hold a negative offset from -128
            /// to 127.
            /// </summary>
            [UnifiedOption("maxSpeedOffset", typeof(int), DbStorageUnitType.Default, 1)]
            public sbyte maxSpeedOffset { get; set; }
            [UnifiedOption("pwmIdleLimit", typeof(int), DbStorageUnitType.Default, 1)]
            public byte pwmIdleLimit { get; set; }
            [UnifiedOption("inputSwitch1Function", typeof(int), DbStorageUnitType.Default, 1)]
            public VmsInputSwitch1Function inputSwitch1Function { get; set; }
            [UnifiedOption("inputSwitch1Polarity", typeof(int), DbStorageUnitType.Default, 1)]
            public VmsInputSwitchPolarity inputSwitch1Polarity { get; set; }
            [UnifiedOption("isaControlEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaControlEnabled { get; set; }
            [UnifiedOption("isaSpeedUnits", typeof(int), DbStorageUnitType.Default, 1)]
            public VmsSpeedUnits isaSpeedUnits { get; set; }
            [UnifiedOption("isaDistanceUnits", typeof(int), DbStorageUnitType.Default, 1)]
            public VmsDistanceUnits isaDistanceUnits { get; set; }
            [UnifiedOption("isaDisplayStyle", typeof(int), DbStorageUnitType.Default, 1)]
            public VmsDisplayStyle isaDisplayStyle { get; set; }
            [UnifiedOption("isaForwardPredictAssistEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaForwardPredictAssistEnabled { get; set; }
            [UnifiedOption("range1SpeedLimit", typeof(int), DbStorageUnitType.Default, 1)]
            public byte range1SpeedLimit { get; set; }
            [UnifiedOption("range1RpmAdder", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 range1RpmAdder { get; set; }
            [UnifiedOption("range2SpeedLimit", typeof(int), DbStorageUnitType.Default, 1)]
            public byte range2SpeedLimit { get; set; }
            [UnifiedOption("range2RpmAdder", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 range2RpmAdder { get; set; }
            [UnifiedOption("hmiConfigItemsEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool hmiConfigItemsEnabled { get; set; }
            [UnifiedOption("hmiOverrideButton", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool hmiOverrideButton { get; set; }
            [UnifiedOption("hmiSpeedHoldButton", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool hmiSpeedHoldButton { get; set; }
            /// <summary>
            /// Signed like maxSpeedOffset, so the bias can be set anywhere from -128 to 127.
            /// </summary>
            [UnifiedOption("speedBias", typeof(int), DbStorageUnitType.Default, 1)]
            public sbyte speedBias { get; set; }
            [UnifiedOption("trailerHitchSpeed", typeof(int), DbStorageUnitType.Default, 1)]
            public byte trailerHitchSpeed { get; set; }
            [UnifiedOption("floorPedalOverrideDelaySec", typeof(int), DbStorageUnitType.Default, 1)]
            public byte floorPedalOverrideDelaySec { get; set; }
            [UnifiedOption("floorPedalOverrideEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool floorPedalOverrideEnabled { get; set; }
            /// <summary>
            /// The first of nine byte settings, one per band named 0_9 through 70_79, then 80. Keep
            /// all nine together when adding or renaming a band.
            /// </summary>
            [UnifiedOption("msoValuesinMph0_9", typeof(int), DbStorageUnitType.Default, 1)]
            public byte msoValuesinMph0_9 { get; set; }
            [UnifiedOption("msoValuesinMph10_19", typeof(int), DbStorageUnitType.Default, 1)]
            public byte msoValuesinMph10_19 {get; set; }
            [UnifiedOption("msoValuesinMph20_29", typeof(int), DbStorageUnitType.Default, 1)]
            public byte msoValuesinMph20_29 { get; set; }
            [UnifiedOption("msoValuesinMph30_39", typeof(int), DbStorageUnitType.Default, 1)]
            public byte msoValuesinMph30_39 { get; set; }
            [UnifiedOption("msoValuesinMph40_49", typeof(int), DbStorageUnitType.Default, 1)]
            public byte msoValuesinMph40_49 { get; set; }
            [UnifiedOption("msoValuesinMph50_59", typeof(int), DbStorageUnitType.Default, 1)]
            public byte msoValuesinMph50_59 { get; set; }
            [UnifiedOption("msoValuesinMph60_69", typeof(int), DbStorageUnitType.Default, 1)]
            public byte msoValuesinMph60_69 { get; set; }
            [UnifiedOption("msoValuesinMph70_79", typeof(int), DbStorageUnitType.Default, 1)]
            public byte msoValuesinMph70_79 { get; set; }
            [UnifiedOption("msoValuesinMph80", typeof(int), DbStorageUnitType.Default, 1)]
            public byte msoValuesinMph80 { get; set; }
            [UnifiedOption("inputSwitch2Function", typeof(int), DbStorageUnitType.Default, 1)]
            public VmsInputSwitch2Function inputSwitch2Function { get; set; }
            [UnifiedOption("inputSwitch2Polarity", typeof(int), DbStorageUnitType.Default, 1)]
            public VmsInputSwitchPolarity inputSwitch2Polarity { get; set; }
            [UnifiedOption("speedLimitLostSpeedLimit", typeof(int), DbStorageUnitType.Default, 1)]
            public byte speedLimitLostSpeedLimit { get; set; }
            [UnifiedOption("limitedOverrideSpeedAdder", typeof(int), DbStorageUnitType.Default, 1)]
            public byte limitedOverrideSpeedAdder { get; set; }
            [UnifiedOption("floorPedalTimeout", typeof(int), DbStorageUnitType.Default, 1)]
            public byte floorPedalTimeout { get; set; }
            /// <summary>
            /// This is a ushort, not a byte, yet it is tagged int like the other whole-number
            /// settings.
            /// </summary>
            [UnifiedOption("hmiOverride", typeof(int), DbStorageUnitType.Default, 1)]
            public ushort hmiOverride { get; set; }
            /// <summary>
            /// driverID, vehicleId and jurisdictionId carry no UnifiedOption attribute, unlike the
            /// settings around them.
            /// </summary>
            public ulong driverID { get; set; }
            public ulong vehicleId { get; set; }
            public UInt16 jurisdictionId { get; set; }
            [UnifiedOption("governToMaxSpeed", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool governToMaxSpeed { get; set; }
            [UnifiedOption("hmiOverrideSpeedAdder", typeof(int), DbStorageUnitType.Default, 1)]
            public byte hmiOverrideSpeedAdder { get; set; }
            [UnifiedOption("hmiOverrideType", typeof(int), DbStorageUnitType.Default, 1)]
            public HmiOverrideType hmiOverrideType { get; set; }
            [UnifiedOption("hmiOverrideDays", typeof(int), DbStorageUnitType.Default, 1)]
            public byte hmiOverrideDays { get; set; }
            /// <summary>
            /// A second set of nine bands with the same 0_9 through 80 naming as the msoValuesinMph
            /// settings.
            /// </summary>
            [UnifiedOption("hmiAdderValuesinMph0_9", typeof(int), DbStorageUnitType.Default, 1)]
            public byte hmiAdderValuesinMph0_9 { get; set; }
            [UnifiedOption("hmiAdderValuesinMph10_19", typeof(int), DbStorageUnitType.Default, 1)]
            public byte hmiAdderValuesinMph10_19 { get; set; }
            [UnifiedOption("hmiAdderValuesinMph20_29", typeof(int), DbStorageUnitType.Default, 1)]
            public byte hmiAdderValuesinMph20_29 { get; set; }
            [UnifiedOption("hmiAdderValuesinMph30_39", typeof(int), DbStorageUnitType.Default, 1)]
            public byte hmiAdderValuesinMph30_39 { get; set; }
            [UnifiedOption("hmiAdderValuesinMph40_49", typeof(int), DbStorageUnitType.Default, 1)]
            public byte hmiAdderValuesinMph40_49 { get; set; }
            [UnifiedOption("hmiAdderValuesinMph50_59", typeof(int), DbStorageUnitType.Default, 1)]
            public byte hmiAdderValuesinMph50_59 { get; set; }
            [UnifiedOption("hmiAdderValuesinMph60_69", typeof(int), DbStorageUnitType.Default, 1)]
            public byte hmiAdderValuesinMph60_69 { get; set; }
            [UnifiedOption("hmiAdderValuesinMph70_79", typeof(int), DbStorageUnitType.Default, 1)]
            public byte hmiAdderValuesinMph70_79 { get; set; }
            [UnifiedOption("hmiAdderValuesinMph80", typeof(int), DbStorageUnitType.Default, 1)]
            public byte hmiAdderValuesinMph80 { get; set; }
            /// <summary>
            /// The option name is stallProtectMinutes, not the property name stallProtect, so keep
            /// both in mind when renaming either.
            /// </summary>
            [UnifiedOption("stallProtectMinutes", typeof(int), DbStorageUnitType.Default, 1)]
            public byte stallProtect { get; set; }
            [UnifiedOption("InvalidSpeedLimitMode", typeof(int), DbStorageUnitType.Default, 1)]
            public InvalidSpeedLimitMode invalidSpeedLimitMode { get; set; }
        }

    }

}
