/*
 * Holds one block of device configuration: a preamble, thirty-two image-mask and thirty-two
 * transmit-mask words, server timing and port settings, feature and debug switches, image
 * settings, and two arrays of test times. The parameterless constructor fills every value from
 * built-in defaults, taking the mask words from two private tables, and gives both test arrays 24
 * slots. The copy constructor takes the source's preamble first, because its layout number decides
 * whether 6 or 24 programmed-test slots are made. It then copies each scalar value and builds a
 * new test entry from each source entry through the test types' own copy constructors. The
 * auto-properties here, apart from the two test arrays, carry UnifiedOption tags that pair each
 * value with a display label, an exposed type and, for durations, a storage unit.
 */
using System;
using SerDeviceComm;
using System.IO.Ports;
using FTD2XX_NET;
using PlusDeviceHandler;
#pragma warning disable CS0169
namespace L250_DLL
{
    public partial class Protocol
    {
        /// <summary>
        /// Contains all of the MMU configuration options.
        /// </summary>
        public partial class MmuOptions
        {
            /// <summary>
            /// Default image capture masks.
            /// </summary>
            private readonly uint[] DEFAULT_IMAGE_MASK = 
            {
                0x54A3F000,
                0x7101100D,
                0x00000120,
                0x00024800,
                0x00000000,
                0x00000000,
                0x00000080,
                0x08000000,
                0x00002200,
                0x0020004C,
                0x02520000,
                0x00000034,
                0x80000000,
                0x2A000007,
                0x00000002,
                0xB4000000,
                0x00000001,
                0x08000000,
                0x00400200,
                0x00000000,
                0x00000000,
                0x08000000,
                0x00000000,
                0x00000000,
                0x00000000,
                0x08000000,
                0x00000000,
                0x00000000,
                0x00000000,
                0x08000000,
                0x00000000,
                0x00000000
            };

            /// <summary>
            /// Default transmit masks.
            /// </summary>
            private readonly uint[] DEFAULT_TRANSMIT_MASK = 
            {
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF,
                0xFFFFFFFF
            };


            /// <summary>
            /// Construct a default options object.
            /// </summary>
            public MmuOptions()
            {
                // The preamble is built first, and its magic number marks the block as the camera
                // engineering kind; length and layout are fixed values for a freshly built block.
                // Layout 8 is at least 4, so copying a default object takes the 24-slot branch of
                // the copy constructor, which matches the 24 programmed tests allocated below.
                preamble = new BlockPreamble();
                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_CAMERA_ENGINEERING;
                preamble.length = 639;
                preamble.layout = 8;

                // DEFAULT_IMAGE_MASK is an instance field initializer, so it has already run when
                // this body starts. Entry i goes to the mask whose name ends in i+1: index 0 fills
                // eventImageMask1 and index 31 fills eventImageMask32. Each element is read as a
                // uint value, so a later change to a property leaves the table as it is.
                eventImageMask1 = DEFAULT_IMAGE_MASK[ 0];
                eventImageMask2 = DEFAULT_IMAGE_MASK[ 1];
                eventImageMask3 = DEFAULT_IMAGE_MASK[ 2];
                eventImageMask4 = DEFAULT_IMAGE_MASK[ 3];
                eventImageMask5 = DEFAULT_IMAGE_MASK[ 4];
                eventImageMask6 = DEFAULT_IMAGE_MASK[ 5];
                eventImageMask7 = DEFAULT_IMAGE_MASK[ 6];
                eventImageMask8 = DEFAULT_IMAGE_MASK[ 7];
                eventImageMask9 = DEFAULT_IMAGE_MASK[ 8];
                eventImageMask10 = DEFAULT_IMAGE_MASK[ 9];
                eventImageMask11 = DEFAULT_IMAGE_MASK[ 10];
                eventImageMask12 = DEFAULT_IMAGE_MASK[ 11];
                eventImageMask13 = DEFAULT_IMAGE_MASK[ 12];
                eventImageMask14 = DEFAULT_IMAGE_MASK[ 13];
                eventImageMask15 = DEFAULT_IMAGE_MASK[ 14];
                eventImageMask16 = DEFAULT_IMAGE_MASK[ 15];
                eventImageMask17 = DEFAULT_IMAGE_MASK[ 16];
                eventImageMask18 = DEFAULT_IMAGE_MASK[ 17];
                eventImageMask19 = DEFAULT_IMAGE_MASK[ 18];
                eventImageMask20 = DEFAULT_IMAGE_MASK[ 19];
                eventImageMask21 = DEFAULT_IMAGE_MASK[ 20];
                eventImageMask22 = DEFAULT_IMAGE_MASK[ 21];
                eventImageMask23 = DEFAULT_IMAGE_MASK[ 22];
                eventImageMask24 = DEFAULT_IMAGE_MASK[ 23];
                eventImageMask25 = DEFAULT_IMAGE_MASK[ 24];
                eventImageMask26 = DEFAULT_IMAGE_MASK[ 25];
                eventImageMask27 = DEFAULT_IMAGE_MASK[ 26];
                eventImageMask28 = DEFAULT_IMAGE_MASK[ 27];
                eventImageMask29 = DEFAULT_IMAGE_MASK[ 28];
                eventImageMask30 = DEFAULT_IMAGE_MASK[ 29];
                eventImageMask31 = DEFAULT_IMAGE_MASK[ 30];
                eventImageMask32 = DEFAULT_IMAGE_MASK[ 31];


                // Each entry of DEFAULT_TRANSMIT_MASK is 0xFFFFFFFF, so every transmit mask word
                // starts with all 32 bits set. The index-to-name offset is the same as for the
                // image masks: index 0 fills eventTransmitMask1.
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

                // Units come from the DbStorageUnitType tags on these properties: 1440 minutes is
                // 24 hours, 4320 minutes is 72 hours, and the status period of 30 is in seconds.
                dailyServerPingMinutes = 1440;
                failedServerPingMinutes = 4320;
                statusUpdateSeconds = 30;
                gpsEnabled = true;
                cellularEnabled = true;

                // The port is held as a ushort, so only values from 0 to 65535 fit, and 8585 is
                // within that range.
                serverPort = 8585;

                wdmsDebug = false;
                filesysDebug = false;
                serialDebug = false;

                storeGps = false;

                // Compression and image size take members of enums nested in PamV3Options, so the
                // defaults are named members rather than raw numbers.
                jpegCompressionRatio = PamV3Options.ImageCompression.STANDARD;

                ledHeartbeatEnabled = true;

                imageSize = PamV3Options.ImageSize.MEDIUM;
                imageFooterEnabled = true;
                systemLogEnabled = false;
                roamingEnabled = true;
                
                // Both arrays get 24 slots, and each slot is filled with a default-constructed
                // entry so no slot is left null. The copy constructor later reads these slots by
                // index.
                programTests = new ProgramTestTime[24];
                for (int i = 0; i < programTests.Length; ++i)
                {
                    programTests[i] = new ProgramTestTime();
                }

                randomTests = new RandomTestTime[24];
                for (int i = 0; i < randomTests.Length; ++i)
                {
                    randomTests[i] = new RandomTestTime();
                }

                humanFaceDetection = false;
                clientFaceRecognition = false;
                // imageConfirmationAttempts is a byte, so it can range from 0 to 255. The timeout
                // on the next line is tagged with seconds as its unit, so 60 means one minute.
                imageConfirmationAttempts = 2;
                enableManualAlcoholTest = true;
                imageConfirmationTimeout = 60; // default
            }

            /// <summary>
            /// Copy constructor.
            /// </summary>
            public MmuOptions(MmuOptions opt)
            {
                // The source must not be null, since its preamble is read at once. The preamble is
                // taken before anything else because its layout number picks the size of the
                // programmed-test array below.
                preamble = opt.preamble;

                // Layouts below 4 get 6 programmed tests, and layout 4 and above get 24. For
                // example, a source with layout 3 yields 6 slots, while the default layout 8
                // yields 24. This count, not the length of the source array, is what the copy loop
                // further down walks.
                if (opt.preamble.layout < 4)
                {
                    programTests = new ProgramTestTime[6];
                    for (int i = 0; i < programTests.Length; ++i)
                    {
                        programTests[i] = new ProgramTestTime();
                    }
                }
                else
                {
                    programTests = new ProgramTestTime[24];
                    for (int i = 0; i < programTests.Length; ++i)
                    {
                        programTests[i] = new ProgramTestTime();
                    }
                }

                // Random tests always get 24 slots, whatever the layout.
                randomTests = new RandomTestTime[24];
                for (int i = 0; i < randomTests.Length; ++i)
                {
                    randomTests[i] = new RandomTestTime();
                }

                // The mask words are copied one by one as uint values, with the same index for
                // source and target, so eventImageMask7 takes the source's eventImageMask7.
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


                // Transmit masks are copied the same way as the image masks. None of these values
                // is checked, so whatever the source holds is carried over as it stands.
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

                // The timing, port, switch and image settings are copied as plain values, and the
                // enum-typed compression and size keep the source's members.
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

                imageSize = opt.imageSize;
                imageFooterEnabled = opt.imageFooterEnabled;

                systemLogEnabled = opt.systemLogEnabled;
                roamingEnabled = opt.roamingEnabled;

                // The loop runs up to this object's slot count, so the source array must have at
                // least that many entries. With layout 3 only source indices 0 to 5 are read, and
                // with layout 4 or above all 24 are read. Each slot is replaced by a new entry
                // built from the source entry at the same index, so the default entries placed
                // above are overwritten.
                for (int i = 0; i < programTests.Length; ++i)
                {
                    programTests[i] = new ProgramTestTime(opt.programTests[i]);
                }

                // The source's randomTests must hold at least 24 entries, since all 24 indices are
                // read. Each slot gets a new entry built from the source entry at that index.
                for (int i = 0; i < randomTests.Length; ++i)
                {
                    randomTests[i] = new RandomTestTime(opt.randomTests[i]);
                }

                // The last group of settings is copied after the test arrays. Their order does not
                // matter, since none of these assignments reads another value of this object.
                humanFaceDetection = opt.humanFaceDetection;
                clientFaceRecognition = opt.clientFaceRecognition;
                imageConfirmationAttempts = opt.imageConfirmationAttempts;
                enableManualAlcoholTest = opt.enableManualAlcoholTest;
                imageConfirmationTimeout = opt.imageConfirmationTimeout;
            }

            /// <summary>
            /// The label numbers count from 0 while the property suffix counts from 1, so "Image
            /// Mask 10" labels eventImageMask11. Keep this offset when adding or renaming masks, or
            /// labels and properties will fall out of step.
            /// </summary>
            [UnifiedOption("Image Mask 10", typeof(uint))]
            public uint eventImageMask11
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 11", typeof(uint))]
            public uint eventImageMask12
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 12", typeof(uint))]
            public uint eventImageMask13
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 13", typeof(uint))]
            public uint eventImageMask14
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 14", typeof(uint))]
            public uint eventImageMask15
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 15", typeof(uint))]
            public uint eventImageMask16
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 16", typeof(uint))]
            public uint eventImageMask17
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 17", typeof(uint))]
            public uint eventImageMask18
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 18", typeof(uint))]
            public uint eventImageMask19
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 19", typeof(uint))]
            public uint eventImageMask20
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 20", typeof(uint))]
            public uint eventImageMask21
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 21", typeof(uint))]
            public uint eventImageMask22
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 22", typeof(uint))]
            public uint eventImageMask23
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 23", typeof(uint))]
            public uint eventImageMask24
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 24", typeof(uint))]
            public uint eventImageMask25
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 25", typeof(uint))]
            public uint eventImageMask26
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 26", typeof(uint))]
            public uint eventImageMask27
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 27", typeof(uint))]
            public uint eventImageMask28
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 28", typeof(uint))]
            public uint eventImageMask29
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 29", typeof(uint))]
            public uint eventImageMask30
            {
                get;
                set;
            }

            [UnifiedOption("Image Mask 30", typeof(uint))]
            public uint eventImageMask31
            {
                get;
                set;
            }

            /// <summary>
            /// "Image Mask 31" is the last image mask label and belongs to eventImageMask32, which
            /// the default constructor fills from DEFAULT_IMAGE_MASK[31], the final table entry.
            /// </summary>
            [UnifiedOption("Image Mask 31", typeof(uint))]
            public uint eventImageMask32
            {
                get;
                set;
            }

            // Transmit Mask
            //

            [UnifiedOption("Transmit Mask 0", typeof(uint))]
            public uint eventTransmitMask1
            {
                get;
                set;
            }

            /// <summary>
            /// The transmit labels follow the same count-from-0 rule as the image masks: "Transmit
            /// Mask 1" labels eventTransmitMask2.
            /// </summary>
            [UnifiedOption("Transmit Mask 1", typeof(uint))]
            public uint eventTransmitMask2
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 2", typeof(uint))]
            public uint eventTransmitMask3
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 3", typeof(uint))]
            public uint eventTransmitMask4
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 4", typeof(uint))]
            public uint eventTransmitMask5
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 5", typeof(uint))]
            public uint eventTransmitMask6
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 6", typeof(uint))]
            public uint eventTransmitMask7
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 7", typeof(uint))]
            public uint eventTransmitMask8
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 8", typeof(uint))]
            public uint eventTransmitMask9
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 9", typeof(uint))]
            public uint eventTransmitMask10
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 10", typeof(uint))]
            public uint eventTransmitMask11
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 11", typeof(uint))]
            public uint eventTransmitMask12
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 12", typeof(uint))]
            public uint eventTransmitMask13
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 13", typeof(uint))]
            public uint eventTransmitMask14
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 14", typeof(uint))]
            public uint eventTransmitMask15
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 15", typeof(uint))]
            public uint eventTransmitMask16
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 16", typeof(uint))]
            public uint eventTransmitMask17
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 17", typeof(uint))]
            public uint eventTransmitMask18
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 18", typeof(uint))]
            public uint eventTransmitMask19
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 19", typeof(uint))]
            public uint eventTransmitMask20
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 20", typeof(uint))]
            public uint eventTransmitMask21
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 21", typeof(uint))]
            public uint eventTransmitMask22
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 22", typeof(uint))]
            public uint eventTransmitMask23
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 23", typeof(uint))]
            public uint eventTransmitMask24
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 24", typeof(uint))]
            public uint eventTransmitMask25
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 25", typeof(uint))]
            public uint eventTransmitMask26
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 26", typeof(uint))]
            public uint eventTransmitMask27
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 27", typeof(uint))]
            public uint eventTransmitMask28
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 28", typeof(uint))]
            public uint eventTransmitMask29
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 29", typeof(uint))]
            public uint eventTransmitMask30
            {
                get;
                set;
            }

            [UnifiedOption("Transmit Mask 30", typeof(uint))]
            public uint eventTransmitMask31
            {
                get;
                set;
            }

            /// <summary>
            /// "Transmit Mask 31" is the last transmit label and belongs to eventTransmitMask32,
            /// filled from DEFAULT_TRANSMIT_MASK[31].
            /// </summary>
            [UnifiedOption("Transmit Mask 31", typeof(uint))]
            public uint eventTransmitMask32
            {
                get;
                set;
            }

            /// <summary>
            /// The option is exposed as a TimeSpan with minutes as the storage unit, so the uint
            /// holds a count of minutes. The default of 1440 is one day.
            /// </summary>
            [UnifiedOption("Daily Server Ping Period", typeof(TimeSpan), DbStorageUnitType.Minutes)]
            public uint dailyServerPingMinutes
            {
                get;
                set;
            }

            /// <summary>
            /// Same unit as the daily period. The default of 4320 minutes is three days, three
            /// times the daily period.
            /// </summary>
            [UnifiedOption("Failed Server Ping Period", typeof(TimeSpan), DbStorageUnitType.Minutes)]
            public uint failedServerPingMinutes
            {
                get;
                set;
            }

            /// <summary>
            /// The unit here is seconds, not minutes, so the default of 30 is half a minute. Mixing
            /// up the two units would scale a value by 60.
            /// </summary>
            [UnifiedOption("Status Update Period", typeof(TimeSpan), DbStorageUnitType.Seconds)]
            public uint statusUpdateSeconds
            {
                get;
                set;
            }

            /// <summary>
            /// The option is declared with type int, but the property is a ushort. Only port
            /// numbers from 0 to 65535 can be stored here.
            /// </summary>
            [UnifiedOption("Server Port", typeof(int))]
            public ushort serverPort
            {
                get;
                set;
            }

            /// <summary>
            /// The label and the property name match here, so this option can be found by either
            /// name.
            /// </summary>
            [UnifiedOption("GPS Enabled", typeof(bool))]
            public bool gpsEnabled
            {
                get;
                set;
            }

            /// <summary>
            /// The label "Server Connect Enabled" does not match the property name cellularEnabled.
            /// A setting looked up by label lands on this property. The default is true.
            /// </summary>
            [UnifiedOption("Server Connect Enabled", typeof(bool))]
            public bool cellularEnabled
            {
                get;
                set;
            }

            /// <summary>
            /// The three debug switches are independent booleans, and all three default to false.
            /// </summary>
            [UnifiedOption("WDMS Debug Enabled", typeof(bool))]
            public bool wdmsDebug
            {
                get;
                set;
            }

            [UnifiedOption("Filesys Debug Enabled", typeof(bool))]
            public bool filesysDebug
            {
                get;
                set;
            }

            [UnifiedOption("Serial Debug Enabled", typeof(bool))]
            public bool serialDebug
            {
                get;
                set;
            }

            /// <summary>
            /// The option is off by default and is separate from gpsEnabled, which defaults to
            /// true.
            /// </summary>
            [UnifiedOption("Store GPS Enabled", typeof(bool))]
            public bool storeGps
            {
                get;
                set;
            }

            /// <summary>
            /// The option is exposed as an int while the property holds a
            /// PamV3Options.ImageCompression member, so the int form is the enum's underlying
            /// value. The default is STANDARD.
            /// </summary>
            [UnifiedOption("JPEG Compression Ratio", typeof(int))]
            public PamV3Options.ImageCompression jpegCompressionRatio
            {
                get;
                set;
            }

            [UnifiedOption("Heartbeat LED Enabled", typeof(bool))]
            public bool ledHeartbeatEnabled
            {
                get;
                set;
            }

            /// <summary>
            /// The option is exposed as an int like the compression setting, while the property
            /// holds a PamV3Options.ImageSize member. The default is MEDIUM.
            /// </summary>
            [UnifiedOption("Image Resolution", typeof(int))]
            public PamV3Options.ImageSize imageSize
            {
                get;
                set;
            }

            /// <summary>
            /// Footer images default to on, while the system log on the next option defaults to
            /// off.
            /// </summary>
            [UnifiedOption("Image Footer Enabled", typeof(bool))]
            public bool imageFooterEnabled
            {
                get;
                set;
            }

            [UnifiedOption("System Log Enabled", typeof(bool))]
            public bool systemLogEnabled
            {
                get;
                set;
            }

            /// <summary>
            /// Roaming defaults to on, and the copy constructor takes it from the source like the
            /// other switches.
            /// </summary>
            [UnifiedOption("Roaming Enabled", typeof(bool))]
            public bool roamingEnabled
            {
                get;
                set;
            }
       
            // This structure is defined after the above structure
            // for backward compatibilty with existing devices.
            // Also, to preserve backward compatibilty and layouts greater than 3
            // layout 4 devices now support 24 programmed tests instead of 6
            //
            //
            public ProgramTestTime[] programTests
            {
                // The array has no UnifiedOption tag. Default objects hold 24 entries, and copies
                // hold 6 or 24 depending on the source layout, so code that walks it should use
                // Length rather than assume 24.
                get;
                set;
            }

            public RandomTestTime[] randomTests
            {
                // Both constructors make 24 entries. The setter accepts an array of any length,
                // but the copy constructor reads 24 entries from the source, so a shorter array
                // assigned here can't be copied.
                get;
                set;
            }

            /// <summary>
            /// For this and the later options, the label is the property name itself. Face
            /// detection and client face recognition both default to false.
            /// </summary>
            [UnifiedOption("humanFaceDetection", typeof(bool))]
            public bool humanFaceDetection
            {
                get;
                set;
            }

            [UnifiedOption("clientFaceRecognition", typeof(bool))]
            public bool clientFaceRecognition
            {
                get;
                set;
            }

            /// <summary>
            /// The option is declared with type byte, matching the property, so the count ranges
            /// from 0 to 255. The default is 2.
            /// </summary>
            [UnifiedOption("imageConfirmationAttempts", typeof(byte))]
            public byte imageConfirmationAttempts
            {
                get;
                set;
            }

            /// <summary>
            /// The manual test option defaults to true, the only one of the last five options that
            /// starts enabled.
            /// </summary>
            [UnifiedOption("enableManualAlcoholTest", typeof(bool))]
            public bool enableManualAlcoholTest
            {
                get;
                set;
            }

            /// <summary>
            /// The option is exposed as a TimeSpan stored in seconds, and held in a ushort, so the
            /// longest timeout is 65535 seconds. The default is 60 seconds.
            /// </summary>
            [UnifiedOption("imageConfirmationTimeout", typeof(TimeSpan), DbStorageUnitType.Seconds)]
            public ushort imageConfirmationTimeout
            {
                get;
                set;
            }
        }

    }
}
