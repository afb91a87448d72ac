/*
 * Encodes and decodes the camera engineering options block. The constructor sets the defaults,
 * ParseBlock reads a received packet's block into the properties one field at a time, and
 * ToByteArray writes them back in the same order. Both directions follow one rule: preamble.layout
 * decides which fields are present. Masks 21-32 exist only from layout 10, roamingEnabled only
 * from layout 8, and a reserved tail is written from layout 11. The copy constructor copies every
 * value, and ToString renders all public properties through reflection, which Equals compares as
 * text.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using PlusDeviceHandler;

namespace L250_DLL
{
    public partial class Protocol
    {
        public partial class CameraOptions
        {
            /// <summary>
            /// Resolution choice serialised as one byte, because ToByteArray casts it to byte, so
            /// every value must stay within 0-255.
            /// </summary>
            public enum ImageSize : int
            {
                LOW = 0,
                MEDIUM = 1,
                HIGH = 2
            }

            /// <summary>
            /// These numbers are what goes on the wire as one byte. ParseBlock casts any received
            /// byte straight to this type, so a value other than 10, 25 or 75 is kept as a bare
            /// number rather than rejected.
            /// </summary>
            public enum ImageCompression : int
            {
                LOW = 10,
                STANDARD = 25,
                HIGH = 75
            }

            /// <summary>
            /// Display labels count from 0 while property suffixes count from 1, so
            /// eventTransmitMask26 carries the label 25. Masks 21-32 are exchanged with the device
            /// only when preamble.layout is 10 or higher.
            /// </summary>
            [UnifiedOption("Transmit Mask 25", typeof(uint), DbStorageUnitType.Default, 1)]
            public uint eventTransmitMask26 { get; set; }            
            [UnifiedOption("Transmit Mask 26", typeof(uint), DbStorageUnitType.Default, 1)]
            public uint eventTransmitMask27 { get; set; }            
            [UnifiedOption("Transmit Mask 27", typeof(uint), DbStorageUnitType.Default, 1)]
            public uint eventTransmitMask28 { get; set; }            
            [UnifiedOption("Transmit Mask 28", typeof(uint), DbStorageUnitType.Default, 1)]
            public uint eventTransmitMask29 { get; set; }            
            [UnifiedOption("Transmit Mask 29", typeof(uint), DbStorageUnitType.Default, 1)]
            public uint eventTransmitMask30 { get; set; }            
            [UnifiedOption("Transmit Mask 30", typeof(uint), DbStorageUnitType.Default, 1)]
            public uint eventTransmitMask31 { get; set; }            
            [UnifiedOption("Transmit Mask 31", typeof(uint), DbStorageUnitType.Default, 1)]
            public uint eventTransmitMask32 { get; set; }            

            /// <summary>
            /// Holds a raw count of minutes as uint, although the option is declared to the option
            /// system as a TimeSpan stored in Minutes.
            /// </summary>
            [UnifiedOption("Daily Server Ping Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public uint dailyServerPingMinutes { get; set; }

            [UnifiedOption("Failed Server Ping Period", typeof(TimeSpan), DbStorageUnitType.Minutes, 1)]
            public uint failedServerPingMinutes { get; set; }

            /// <summary>
            /// Raw count of whole seconds, declared as a TimeSpan stored in Seconds.
            /// </summary>
            [UnifiedOption("Status Update Period", typeof(TimeSpan), DbStorageUnitType.Seconds, 1)]
            public uint statusUpdateSeconds { get; set; }

            /// <summary>
            /// Declared to the option system as int but held as UInt16, so it cannot hold values
            /// above 65535. It is written as two bytes.
            /// </summary>
            [UnifiedOption("Server Port", typeof(int), DbStorageUnitType.Default, 1)]
            public UInt16 serverPort { set; get; }

            [UnifiedOption("GPS Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool gpsEnabled { set; get; }

            [UnifiedOption("Server Connect Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool cellularEnabled { set; get; }

            [UnifiedOption("WDMS Debug Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool wdmsDebug { set; get; }

            [UnifiedOption("Filesys Debug Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool filesysDebug { set; get; }

            [UnifiedOption("Serial Debug Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool serialDebug { set; get; }

            [UnifiedOption("Store GPS Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool storeGps { set; get; }

            /// <summary>
            /// Declared as int for the option system but serialised as a single byte holding the
            /// ImageCompression value.
            /// </summary>
            [UnifiedOption("JPEG Compression Ratio", typeof(int), DbStorageUnitType.Default, 1)]
            public ImageCompression jpegCompressionRatio { set; get; }

            [UnifiedOption("Heartbeat LED Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool ledHeartbeatEnabled { set; get; }

            /// <summary>
            /// Declared as int for the option system, but written with a byte cast and read back
            /// with ParseByte.
            /// </summary>
            [UnifiedOption("Image Resolution", typeof(int), DbStorageUnitType.Default, 1)]
            public ImageSize L250_imageSize { set; get; }

            [UnifiedOption("Image Footer Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool imageFooterEnabled { set; get; }

            [UnifiedOption("System Log Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool systemLogEnabled { set; get; }

            /// <summary>
            /// Present in the block only from layout 8. Parsing an older layout leaves whatever
            /// value the object already holds.
            /// </summary>
            [UnifiedOption("Roaming Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool roamingEnabled { set; get; }

            /// <summary>
            /// Entry n is the default for eventImageMask(n+1), and the constructor copies all 32
            /// entries into the matching properties. This is an instance field initializer, so it
            /// is filled before any constructor body runs.
            /// </summary>
            private uint[] DEFAULT_IMAGE_MASK = new uint[]
            {
                0x54A3F000, 0x7101100D, 0x00000120, 0x00024800, 0x00000000, 0x00000000, 0x00000080, 0x08000000, //  0-7
                0x00002200, 0x0020004C, 0x02520000, 0x00000034, 0x80000000, 0x2A000007, 0x00000002, 0xB4000000, //  8-15
                0x00000001, 0x08000000, 0x00400200, 0x00000000, 0x00000000, 0x00000020, 0x00000000, 0x00000000, // 16-23
                0x00000000, 0x00000000, 0x00000000, 0x00000000, 0x00000000, 0x00000000, 0x00000000, 0x00000000  // 24-31
            };

            /// <summary>
            /// Indexed the same way as DEFAULT_IMAGE_MASK: entry n seeds eventTransmitMask(n+1).
            /// </summary>
            private uint[] DEFAULT_TRANSMIT_MASK = new uint[]
            {
			         0xFFFFFFF7, 0x7FFFFFFF, 0xFF001FFE, 0xFFFFFFF8, 0x01FFFFFF, 0xFFFF8000, 0xE01BFFFF, 0x4FFFFFF0, //  0-7
			         0xFFDF2E00, 0x2000F84E, 0xFFFE0030, 0x09800083, 0xECCC203D, 0xFE629007, 0x002FFF01, 0xFE7F8000, //  8-15
			         0x00790001, 0xBC01C000, 0x0040023F, 0x00000000, 0x00000000, 0x00000000, 0x00000000, 0x00000000, // 16-23
			         0x00000000, 0x00000000, 0x00000000, 0x00000000, 0x00000000, 0x00000000, 0x00000000, 0x00000000  // 24-31
            };

            /// <summary>
            /// Builds defaults for layout 11, the highest layout any gate below tests for, so a
            /// fresh object serialises every optional field including the reserved tail.
            /// </summary>
            public CameraOptions()
            {
                preamble = new BlockPreamble();
                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_CAMERA_ENGINEERING;
                // Stored as given. In layout 11 the fields after the preamble take 282 bytes
                // before the reserved tail: 64 masks of 4 bytes (256), three 4-byte periods (12),
                // a 2-byte port and 12 one-byte flags and enums.
                preamble.length = 321;
                // The layout controls the block's shape in both ParseBlock and ToByteArray.
                // Lowering it below 10 or 8 drops fields from the output.
                preamble.layout = 11;

				// The default arrays are already populated here because field initializers run
				// before this body.
				eventImageMask1 = DEFAULT_IMAGE_MASK[0];
                eventImageMask2 = DEFAULT_IMAGE_MASK[1];
                eventImageMask3 = DEFAULT_IMAGE_MASK[2];
                eventImageMask4 = DEFAULT_IMAGE_MASK[3];
                eventImageMask5 = DEFAULT_IMAGE_MASK[4];
                eventImageMask6 = DEFAULT_IMAGE_MASK[5];
                eventImageMask7 = DEFAULT_IMAGE_MASK[6];
                eventImageMask8 = DEFAULT_IMAGE_MASK[7];
                eventImageMask9 = DEFAULT_IMAGE_MASK[8];
                eventImageMask10 = DEFAULT_IMAGE_MASK[9];
                eventImageMask11 = DEFAULT_IMAGE_MASK[10];
                eventImageMask12 = DEFAULT_IMAGE_MASK[11];
                eventImageMask13 = DEFAULT_IMAGE_MASK[12];
                eventImageMask14 = DEFAULT_IMAGE_MASK[13];
                eventImageMask15 = DEFAULT_IMAGE_MASK[14];
                eventImageMask16 = DEFAULT_IMAGE_MASK[15];
                eventImageMask17 = DEFAULT_IMAGE_MASK[16];
                eventImageMask18 = DEFAULT_IMAGE_MASK[17];
                eventImageMask19 = DEFAULT_IMAGE_MASK[18];
                eventImageMask20 = DEFAULT_IMAGE_MASK[19];
				eventImageMask21 = DEFAULT_IMAGE_MASK[20];
                eventImageMask22 = DEFAULT_IMAGE_MASK[21];
                eventImageMask23 = DEFAULT_IMAGE_MASK[22];
                eventImageMask24 = DEFAULT_IMAGE_MASK[23];
                eventImageMask25 = DEFAULT_IMAGE_MASK[24];
                eventImageMask26 = DEFAULT_IMAGE_MASK[25];
                eventImageMask27 = DEFAULT_IMAGE_MASK[26];
                eventImageMask28 = DEFAULT_IMAGE_MASK[27];
                eventImageMask29 = DEFAULT_IMAGE_MASK[28];
                eventImageMask30 = DEFAULT_IMAGE_MASK[29];
                eventImageMask31 = DEFAULT_IMAGE_MASK[30];
                eventImageMask32 = DEFAULT_IMAGE_MASK[31];

				eventTransmitMask1 = DEFAULT_TRANSMIT_MASK[0];
                eventTransmitMask2 = DEFAULT_TRANSMIT_MASK[1];
                eventTransmitMask3 = DEFAULT_TRANSMIT_MASK[2];
                eventTransmitMask4 = DEFAULT_TRANSMIT_MASK[3];
                eventTransmitMask5 = DEFAULT_TRANSMIT_MASK[4];
                eventTransmitMask6 = DEFAULT_TRANSMIT_MASK[5];
                eventTransmitMask7 = DEFAULT_TRANSMIT_MASK[6];
                eventTransmitMask8 = DEFAULT_TRANSMIT_MASK[7];
                eventTransmitMask9 = DEFAULT_TRANSMIT_MASK[8];
                eventTransmitMask10 = DEFAULT_TRANSMIT_MASK[9];
                eventTransmitMask11 = DEFAULT_TRANSMIT_MASK[10];
                eventTransmitMask12 = DEFAULT_TRANSMIT_MASK[11];
                eventTransmitMask13 = DEFAULT_TRANSMIT_MASK[12];
                eventTransmitMask14 = DEFAULT_TRANSMIT_MASK[13];
                eventTransmitMask15 = DEFAULT_TRANSMIT_MASK[14];
                eventTransmitMask16 = DEFAULT_TRANSMIT_MASK[15];
                eventTransmitMask17 = DEFAULT_TRANSMIT_MASK[16];
                eventTransmitMask18 = DEFAULT_TRANSMIT_MASK[17];
                eventTransmitMask19 = DEFAULT_TRANSMIT_MASK[18];
                eventTransmitMask20 = DEFAULT_TRANSMIT_MASK[19];
				eventTransmitMask21 = DEFAULT_TRANSMIT_MASK[20];
                eventTransmitMask22 = DEFAULT_TRANSMIT_MASK[21];
                eventTransmitMask23 = DEFAULT_TRANSMIT_MASK[22];
                eventTransmitMask24 = DEFAULT_TRANSMIT_MASK[23];
                eventTransmitMask25 = DEFAULT_TRANSMIT_MASK[24];
                eventTransmitMask26 = DEFAULT_TRANSMIT_MASK[25];
                eventTransmitMask27 = DEFAULT_TRANSMIT_MASK[26];
                eventTransmitMask28 = DEFAULT_TRANSMIT_MASK[27];
                eventTransmitMask29 = DEFAULT_TRANSMIT_MASK[28];
                eventTransmitMask30 = DEFAULT_TRANSMIT_MASK[29];
                eventTransmitMask31 = DEFAULT_TRANSMIT_MASK[30];
                eventTransmitMask32 = DEFAULT_TRANSMIT_MASK[31];

				// Periods are in the units their names state: 24 * 60 = 1440 minutes (one day), 3
				// * 24 * 60 = 4320 minutes (three days), and 30 seconds.
				dailyServerPingMinutes = 24 * 60;
                failedServerPingMinutes = 3 * 24 * 60;
                statusUpdateSeconds = 30;

                gpsEnabled = true;
                cellularEnabled = true;
                serverPort = 8585;

                wdmsDebug = false;
                filesysDebug = false;
                serialDebug = false;
                storeGps = false;
                // When serialised, STANDARD goes out as byte 25 and MEDIUM as byte 1.
                jpegCompressionRatio = ImageCompression.STANDARD;
                ledHeartbeatEnabled = true;
                L250_imageSize = ImageSize.MEDIUM;
                imageFooterEnabled = true;
                systemLogEnabled = false;
                roamingEnabled = true;
            }

            /// <summary>
            /// Copies every property of opt individually and does not chain to the default
            /// constructor. opt is dereferenced without a check, so null throws
            /// NullReferenceException. Any property added to the class must also be copied here, or
            /// copies will hold its type's default value.
            /// </summary>
            public CameraOptions(CameraOptions opt)
            {				
                // Copying the preamble also copies its layout, so the copy serialises to the same
                // block shape as the source.
                preamble = opt.preamble;

                eventImageMask1 = opt.eventImageMask1;
                eventImageMask2 = opt.eventImageMask2;
                eventImageMask3 = opt.eventImageMask3;
                eventImageMask4 = opt.eventImageMask4;
                eventImageMask5 = opt.eventImageMask5;
                eventImageMask6 = opt.eventImageMask6;
                eventImageMask7 = opt.eventImageMask7;
                eventImageMask8 = opt.eventImageMask8;
                eventImageMask9 = opt.eventImageMask9;
                eventImageMask10 = opt.eventImageMask10;
                eventImageMask11 = opt.eventImageMask11;
                eventImageMask12 = opt.eventImageMask12;
                eventImageMask13 = opt.eventImageMask13;
                eventImageMask14 = opt.eventImageMask14;
                eventImageMask15 = opt.eventImageMask15;
                eventImageMask16 = opt.eventImageMask16;
                eventImageMask17 = opt.eventImageMask17;
                eventImageMask18 = opt.eventImageMask18;
                eventImageMask19 = opt.eventImageMask19;
                eventImageMask20 = opt.eventImageMask20;
				eventImageMask21 = opt.eventImageMask21;
                eventImageMask22 = opt.eventImageMask22;
                eventImageMask23 = opt.eventImageMask23;
                eventImageMask24 = opt.eventImageMask24;
                eventImageMask25 = opt.eventImageMask25;
                eventImageMask26 = opt.eventImageMask26;
                eventImageMask27 = opt.eventImageMask27;
                eventImageMask28 = opt.eventImageMask28;
                eventImageMask29 = opt.eventImageMask29;
                eventImageMask30 = opt.eventImageMask30;
                eventImageMask31 = opt.eventImageMask31;
                eventImageMask32 = opt.eventImageMask32;

				eventTransmitMask1 = opt.eventTransmitMask1;
                eventTransmitMask2 = opt.eventTransmitMask2;
                eventTransmitMask3 = opt.eventTransmitMask3;
                eventTransmitMask4 = opt.eventTransmitMask4;
                eventTransmitMask5 = opt.eventTransmitMask5;
                eventTransmitMask6 = opt.eventTransmitMask6;
                eventTransmitMask7 = opt.eventTransmitMask7;
                eventTransmitMask8 = opt.eventTransmitMask8;
                eventTransmitMask9 = opt.eventTransmitMask9;
                eventTransmitMask10 = opt.eventTransmitMask10;
                eventTransmitMask11 = opt.eventTransmitMask11;
                eventTransmitMask12 = opt.eventTransmitMask12;
                eventTransmitMask13 = opt.eventTransmitMask13;
                eventTransmitMask14 = opt.eventTransmitMask14;
                eventTransmitMask15 = opt.eventTransmitMask15;
                eventTransmitMask16 = opt.eventTransmitMask16;
                eventTransmitMask17 = opt.eventTransmitMask17;
                eventTransmitMask18 = opt.eventTransmitMask18;
                eventTransmitMask19 = opt.eventTransmitMask19;
                eventTransmitMask20 = opt.eventTransmitMask20;
				eventTransmitMask21 = opt.eventTransmitMask21;
                eventTransmitMask22 = opt.eventTransmitMask22;
                eventTransmitMask23 = opt.eventTransmitMask23;
                eventTransmitMask24 = opt.eventTransmitMask24;
                eventTransmitMask25 = opt.eventTransmitMask25;
                eventTransmitMask26 = opt.eventTransmitMask26;
                eventTransmitMask27 = opt.eventTransmitMask27;
                eventTransmitMask28 = opt.eventTransmitMask28;
                eventTransmitMask29 = opt.eventTransmitMask29;
                eventTransmitMask30 = opt.eventTransmitMask30;
                eventTransmitMask31 = opt.eventTransmitMask31;
                eventTransmitMask32 = opt.eventTransmitMask32;

				dailyServerPingMinutes = opt.dailyServerPingMinutes;
                failedServerPingMinutes = opt.failedServerPingMinutes;
                statusUpdateSeconds = opt.statusUpdateSeconds;

                gpsEnabled = opt.gpsEnabled;
                cellularEnabled = opt.cellularEnabled;
                serverPort = opt.serverPort;

                wdmsDebug = opt.wdmsDebug;
                filesysDebug = opt.filesysDebug;
                serialDebug = opt.serialDebug;
                storeGps = opt.storeGps;
                jpegCompressionRatio = opt.jpegCompressionRatio;
                ledHeartbeatEnabled = opt.ledHeartbeatEnabled;
                L250_imageSize = opt.L250_imageSize;
                imageFooterEnabled = opt.imageFooterEnabled;
                systemLogEnabled = opt.systemLogEnabled;
                roamingEnabled = opt.roamingEnabled;
            }

            /// <summary>
            /// Reads the block in the exact order ToByteArray writes it. offset is passed by
            /// reference and advanced by each Parse helper, so every read position depends on the
            /// sizes of all fields before it.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
                int offset = 0;

                // Must run first: the layout tested below comes from this parse, not from the
                // constructor's default.
                preamble.Parse(ref pkt.block, ref offset);

                eventImageMask1 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask2 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask3 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask4 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask5 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask6 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask7 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask8 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask9 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask10 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask11 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask12 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask13 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask14 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask15 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask16 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask17 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask18 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask19 = ParseUInt32(ref pkt.block, ref offset);
                eventImageMask20 = ParseUInt32(ref pkt.block, ref offset);
				
                // Layouts below 10 carry only 20 image masks, and masks 21-32 then keep their
                // current values, which are the constructor defaults on a fresh object. Example:
                // with layout 9 the transmit masks begin 80 bytes after the preamble instead of
                // 128.
                if (preamble.layout >= 10)
				{
					eventImageMask21 = ParseUInt32(ref pkt.block, ref offset);
					eventImageMask22 = ParseUInt32(ref pkt.block, ref offset);
					eventImageMask23 = ParseUInt32(ref pkt.block, ref offset);
					eventImageMask24 = ParseUInt32(ref pkt.block, ref offset);
					eventImageMask25 = ParseUInt32(ref pkt.block, ref offset);
					eventImageMask26 = ParseUInt32(ref pkt.block, ref offset);
					eventImageMask27 = ParseUInt32(ref pkt.block, ref offset);
					eventImageMask28 = ParseUInt32(ref pkt.block, ref offset);
					eventImageMask29 = ParseUInt32(ref pkt.block, ref offset);
					eventImageMask30 = ParseUInt32(ref pkt.block, ref offset);
					eventImageMask31 = ParseUInt32(ref pkt.block, ref offset);
					eventImageMask32 = ParseUInt32(ref pkt.block, ref offset);
				}

				eventTransmitMask1 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask2 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask3 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask4 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask5 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask6 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask7 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask8 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask9 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask10 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask11 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask12 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask13 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask14 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask15 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask16 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask17 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask18 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask19 = ParseUInt32(ref pkt.block, ref offset);
                eventTransmitMask20 = ParseUInt32(ref pkt.block, ref offset);

				// Must use the same condition as the matching write in ToByteArray, or every later
				// field is read from the wrong position.
				if (preamble.layout >= 10)
				{
					eventTransmitMask21 = ParseUInt32(ref pkt.block, ref offset);
					eventTransmitMask22 = ParseUInt32(ref pkt.block, ref offset);
					eventTransmitMask23 = ParseUInt32(ref pkt.block, ref offset);
					eventTransmitMask24 = ParseUInt32(ref pkt.block, ref offset);
					eventTransmitMask25 = ParseUInt32(ref pkt.block, ref offset);
					eventTransmitMask26 = ParseUInt32(ref pkt.block, ref offset);
					eventTransmitMask27 = ParseUInt32(ref pkt.block, ref offset);
					eventTransmitMask28 = ParseUInt32(ref pkt.block, ref offset);
					eventTransmitMask29 = ParseUInt32(ref pkt.block, ref offset);
					eventTransmitMask30 = ParseUInt32(ref pkt.block, ref offset);
					eventTransmitMask31 = ParseUInt32(ref pkt.block, ref offset);
					eventTransmitMask32 = ParseUInt32(ref pkt.block, ref offset);
				}

				dailyServerPingMinutes = ParseUInt32(ref pkt.block, ref offset);
                failedServerPingMinutes = ParseUInt32(ref pkt.block, ref offset);
                statusUpdateSeconds = ParseUInt32(ref pkt.block, ref offset);

                // The port is two bytes, followed by one-byte flags. The two enums are read as raw
                // bytes and cast without range checks.
                serverPort = ParseUInt16(ref pkt.block, ref offset);
                gpsEnabled = ParseBool(ref pkt.block, ref offset);
                cellularEnabled = ParseBool(ref pkt.block, ref offset);
                wdmsDebug = ParseBool(ref pkt.block, ref offset);
                filesysDebug = ParseBool(ref pkt.block, ref offset);
                serialDebug = ParseBool(ref pkt.block, ref offset);
                storeGps = ParseBool(ref pkt.block, ref offset);
                jpegCompressionRatio = (ImageCompression)ParseByte(ref pkt.block, ref offset);
                ledHeartbeatEnabled = ParseBool(ref pkt.block, ref offset);
                L250_imageSize = (ImageSize)ParseByte(ref pkt.block, ref offset);
                imageFooterEnabled = ParseBool(ref pkt.block, ref offset);
                systemLogEnabled = ParseBool(ref pkt.block, ref offset);

                // The roaming flag exists from layout 8. For older layouts parsing ends here and
                // roamingEnabled is left unchanged.
                if (preamble.layout >= 8)
                {
                    roamingEnabled = ParseBool(ref pkt.block, ref offset);
                }                
            }

            /// <summary>
            /// Serialises the preamble and then the properties with BinaryWriter, which writes uint
            /// as 4 little-endian bytes, UInt16 as 2 and bool as 1. It applies the same layout
            /// gates as ParseBlock, so layout 11 produces 282 field bytes plus the reserved tail
            /// after the preamble.
            /// </summary>
            public byte[] ToByteArray()
            {
                MemoryStream ms = new MemoryStream();
                BinaryWriter bw = new BinaryWriter(ms);

                // Preamble bytes come first so a reader learns the layout before reaching any
                // gated field.
                bw.Write(preamble.ToByteArray());

                bw.Write(eventImageMask1);
                bw.Write(eventImageMask2);
                bw.Write(eventImageMask3);
                bw.Write(eventImageMask4);
                bw.Write(eventImageMask5);
                bw.Write(eventImageMask6);
                bw.Write(eventImageMask7);
                bw.Write(eventImageMask8);
                bw.Write(eventImageMask9);
                bw.Write(eventImageMask10);
                bw.Write(eventImageMask11);
                bw.Write(eventImageMask12);
                bw.Write(eventImageMask13);
                bw.Write(eventImageMask14);
                bw.Write(eventImageMask15);
                bw.Write(eventImageMask16);
                bw.Write(eventImageMask17);
                bw.Write(eventImageMask18);
                bw.Write(eventImageMask19);
                bw.Write(eventImageMask20);
				// This gate has to match ParseBlock's so that a block written here is read back
				// aligned field for field.
				if (preamble.layout >= 10)
				{
					bw.Write(eventImageMask21);
					bw.Write(eventImageMask22);
					bw.Write(eventImageMask23);
					bw.Write(eventImageMask24);
					bw.Write(eventImageMask25);
					bw.Write(eventImageMask26);
					bw.Write(eventImageMask27);
					bw.Write(eventImageMask28);
					bw.Write(eventImageMask29);
					bw.Write(eventImageMask30);
					bw.Write(eventImageMask31);
					bw.Write(eventImageMask32);
				}

				// Transmit masks follow the image masks directly, with no separator, matching the
				// read order.
				bw.Write(eventTransmitMask1);
                bw.Write(eventTransmitMask2);
                bw.Write(eventTransmitMask3);
                bw.Write(eventTransmitMask4);
                bw.Write(eventTransmitMask5);
                bw.Write(eventTransmitMask6);
                bw.Write(eventTransmitMask7);
                bw.Write(eventTransmitMask8);
                bw.Write(eventTransmitMask9);
                bw.Write(eventTransmitMask10);
                bw.Write(eventTransmitMask11);
                bw.Write(eventTransmitMask12);
                bw.Write(eventTransmitMask13);
                bw.Write(eventTransmitMask14);
                bw.Write(eventTransmitMask15);
                bw.Write(eventTransmitMask16);
                bw.Write(eventTransmitMask17);
                bw.Write(eventTransmitMask18);
                bw.Write(eventTransmitMask19);
                bw.Write(eventTransmitMask20);
				if (preamble.layout >= 10)
				{
					bw.Write(eventTransmitMask21);
					bw.Write(eventTransmitMask22);
					bw.Write(eventTransmitMask23);
					bw.Write(eventTransmitMask24);
					bw.Write(eventTransmitMask25);
					bw.Write(eventTransmitMask26);
					bw.Write(eventTransmitMask27);
					bw.Write(eventTransmitMask28);
					bw.Write(eventTransmitMask29);
					bw.Write(eventTransmitMask30);
					bw.Write(eventTransmitMask31);
					bw.Write(eventTransmitMask32);
				}
				// The periods go out as three 4-byte uint values.
				bw.Write(dailyServerPingMinutes);
                bw.Write(failedServerPingMinutes);
                bw.Write(statusUpdateSeconds);
                // serverPort is UInt16, so this overload writes exactly 2 bytes.
                bw.Write(serverPort);
                bw.Write(gpsEnabled);
                bw.Write(cellularEnabled);
                bw.Write(wdmsDebug);
                bw.Write(filesysDebug);
                bw.Write(serialDebug);
                bw.Write(storeGps);
                // The byte cast selects the one-byte overload, so each enum occupies a single byte
                // on the wire.
                bw.Write((byte)jpegCompressionRatio);
                bw.Write(ledHeartbeatEnabled);
                bw.Write((byte)L250_imageSize);
                bw.Write(imageFooterEnabled);
                bw.Write(systemLogEnabled);

                if (preamble.layout >= 8)
                {
                    bw.Write(roamingEnabled);
                }

                // From layout 11 the block ends with MAX_EVENT_MASK zero bytes. ParseBlock reads
                // nothing after roamingEnabled, so these bytes are never loaded back into
                // properties.
                if (preamble.layout >= 11)
                {
                    byte[] reserved = new byte[MAX_EVENT_MASK];
                    bw.Write(reserved);
                }

                // ToArray returns only the bytes written, not the stream's unused capacity.
                return ms.ToArray();
            }

            /// <summary>
            /// Two options are equal when their ToString texts match, which compares every public
            /// property as rendered text. A null argument gives false.
            /// </summary>
            public bool Equals(ref CameraOptions opt)
            {
                if (opt == null)
                    return false;
                if (this.ToString() == opt.ToString())
                    return true;
                else
                    return false;
            }

            /// <summary>
            /// Uses reflection to write one "Name: value" line per public property, looking up the
            /// property list on the first call only. Enumerable values also get one indexed line
            /// per item, and a dashed line ends the text.
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    // Null values print as "(null)", so the ToString call below is never made on
                    // null.
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    // string is excluded because it is itself enumerable and would otherwise be
                    // split into one line per character.
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int i = 0;

                        // Example: an array holding 5 and 7 adds the lines "0: 5" and "1: 7" after
                        // its own line.
                        foreach (var item in (value as System.Collections.IEnumerable))
                            sb.AppendLine((i++) + ": " + item.ToString());
                    }
                }
                // The separator keeps successive dumps apart and is part of the text Equals
                // compares.
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
        }
    }
}
