/*
 * Holds a unit's controller and sampler settings as flat properties, and converts the MmuOptions
 * form of them to and from a fixed-order binary block. MmuOptions.ParseBlock walks pkt.block with
 * one shared offset. It reads the preamble first and lets its layout choose between 6 and 24
 * program-test entries. MmuOptions.ToByteArray writes the same fields in the same order with a
 * BinaryWriter, then zero-pads the result to the preamble's length. The two methods must change
 * together, since adding, removing or moving a field in one shifts every later byte for the other.
 * PamV3Options starts with a preamble stamped with the camera-engineering magic number, 24-entry
 * test tables and fresh date objects, and its copy constructor clones an instance by writing it to
 * bytes and parsing them back.
 */
using System.Reflection;

namespace L250_DLL
{
    public partial class Protocol
    {
        /// <summary>
        /// PAMv3 controller and sampler options (PRO_PKT_TYPE_MMU_OPTIONS from a PAMv3 unit). The block is the
        /// PAMv2 (MmuOptions) block followed by the handset-style test, grace and display settings.
        /// Wire order: ParseBlock / ToByteArray.
        /// </summary>
        public partial class PamV3Options
        {
            private PropertyInfo[] _PropertyInfos = null;

            /// <summary>
            /// Both constructors replace this with a new BlockPreamble: the default one stamps the
            /// magic number on it, and the copy constructor then overwrites it from the source's
            /// bytes.
            /// </summary>
            public BlockPreamble preamble { get; set; }
            /// <summary>
            /// Sixty-four uint masks, image masks 1 to 32 and then transmit masks 1 to 32. They are
            /// separate properties rather than an array, so each one has its own read line and
            /// write line, and the order of those lines is the wire order.
            /// </summary>
            public uint eventImageMask1 { get; set; }
            public uint eventImageMask2 { get; set; }
            public uint eventImageMask3 { get; set; }
            public uint eventImageMask4 { get; set; }
            public uint eventImageMask5 { get; set; }
            public uint eventImageMask6 { get; set; }
            public uint eventImageMask7 { get; set; }
            public uint eventImageMask8 { get; set; }
            public uint eventImageMask9 { get; set; }
            public uint eventImageMask10 { get; set; }
            public uint eventImageMask11 { get; set; }
            public uint eventImageMask12 { get; set; }
            public uint eventImageMask13 { get; set; }
            public uint eventImageMask14 { get; set; }
            public uint eventImageMask15 { get; set; }
            public uint eventImageMask16 { get; set; }
            public uint eventImageMask17 { get; set; }
            public uint eventImageMask18 { get; set; }
            public uint eventImageMask19 { get; set; }
            public uint eventImageMask20 { get; set; }
            public uint eventImageMask21 { get; set; }
            public uint eventImageMask22 { get; set; }
            public uint eventImageMask23 { get; set; }
            public uint eventImageMask24 { get; set; }
            public uint eventImageMask25 { get; set; }
            public uint eventImageMask26 { get; set; }
            public uint eventImageMask27 { get; set; }
            public uint eventImageMask28 { get; set; }
            public uint eventImageMask29 { get; set; }
            public uint eventImageMask30 { get; set; }
            public uint eventImageMask31 { get; set; }
            public uint eventImageMask32 { get; set; }
            public uint eventTransmitMask1 { get; set; }
            public uint eventTransmitMask2 { get; set; }
            public uint eventTransmitMask3 { get; set; }
            public uint eventTransmitMask4 { get; set; }
            public uint eventTransmitMask5 { get; set; }
            public uint eventTransmitMask6 { get; set; }
            public uint eventTransmitMask7 { get; set; }
            public uint eventTransmitMask8 { get; set; }
            public uint eventTransmitMask9 { get; set; }
            public uint eventTransmitMask10 { get; set; }
            public uint eventTransmitMask11 { get; set; }
            public uint eventTransmitMask12 { get; set; }
            public uint eventTransmitMask13 { get; set; }
            public uint eventTransmitMask14 { get; set; }
            public uint eventTransmitMask15 { get; set; }
            public uint eventTransmitMask16 { get; set; }
            public uint eventTransmitMask17 { get; set; }
            public uint eventTransmitMask18 { get; set; }
            public uint eventTransmitMask19 { get; set; }
            public uint eventTransmitMask20 { get; set; }
            public uint eventTransmitMask21 { get; set; }
            public uint eventTransmitMask22 { get; set; }
            public uint eventTransmitMask23 { get; set; }
            public uint eventTransmitMask24 { get; set; }
            public uint eventTransmitMask25 { get; set; }
            public uint eventTransmitMask26 { get; set; }
            public uint eventTransmitMask27 { get; set; }
            public uint eventTransmitMask28 { get; set; }
            public uint eventTransmitMask29 { get; set; }
            public uint eventTransmitMask30 { get; set; }
            public uint eventTransmitMask31 { get; set; }
            public uint eventTransmitMask32 { get; set; }
            public uint dailyServerPingMinutes { get; set; }
            public uint failedServerPingMinutes { get; set; }
            public uint statusUpdateSeconds { get; set; }
            public ushort serverPort { get; set; }
            public bool gpsEnabled { get; set; }
            public bool cellularEnabled { get; set; }
            public bool wdmsDebug { get; set; }
            public bool filesysDebug { get; set; }
            public bool serialDebug { get; set; }
            public bool storeGps { get; set; }
            /// <summary>
            /// In the MmuOptions block this enum travels through a (byte) cast, so only values up
            /// to 255 come back unchanged after a write and a read.
            /// </summary>
            public ImageCompression jpegCompressionRatio { get; set; }
            public bool ledHeartbeatEnabled { get; set; }
            public ImageSize imageSize { get; set; }
            public bool imageFooterEnabled { get; set; }
            public bool systemLogEnabled { get; set; }
            public bool roamingEnabled { get; set; }
            /// <summary>
            /// The default constructor fills this with 24 entries, and the number of entries is
            /// what decides how many bytes the table takes when written entry by entry.
            /// </summary>
            public ProgramTestTime[] programTests { get; set; }
            /// <summary>
            /// Also 24 entries by default, and the MmuOptions reader never resizes its own copy of
            /// this table, so the length set up front is the length read and written.
            /// </summary>
            public RandomTestTime[] randomTests { get; set; }
            public bool humanFaceDetection { get; set; }
            public bool clientFaceRecognition { get; set; }
            public byte imageConfirmationAttempts { get; set; }
            public bool enableManualAlcoholTest { get; set; }
            public ushort imageConfirmationTimeout { get; set; }
            /// <summary>
            /// Plain uints with no range or ordering check in this class; whatever value is
            /// assigned is what gets stored.
            /// </summary>
            public uint warnLevel { get; set; }
            public uint failLevel { get; set; }
            public uint highBacLevel { get; set; }
            public bool highBracEnabled { get; set; }
            public byte maxAborts { get; set; }
            public byte maxVio { get; set; }
            /// <summary>
            /// Every DateTime250 property in this class is given its own new instance by the
            /// default constructor: these six, the four test grace periods, the bypass grace period
            /// and the four daylight-saving dates. None of them starts null.
            /// </summary>
            public DateTime250 gracePeriodFailure { get; set; }
            public DateTime250 gracePeriodServiceDate { get; set; }
            public DateTime250 gracePeriodEventLogFull { get; set; }
            public DateTime250 gracePeriodViolation { get; set; }
            public DateTime250 maxAttemptsResetSetting { get; set; }
            public DateTime250 periodServiceReminder { get; set; }
            public HumMethod humEnabled { get; set; }
            public byte audioLevel { get; set; }
            public LanguageSetting languageSelect { get; set; }
            public DateFormat L250_dateFormat { get; set; }
            public TimeFormat L250_timeFormat { get; set; }
            public byte timeZone { get; set; }
            public bool enableBreathTempAbort { get; set; }
            public bool dstEnabled { get; set; }
            public bool highCellTempAbort { get; set; }
            public bool logBreathTempData { get; set; }
            public bool fcBreathSignatureAbortEnable { get; set; }
            public bool humOverrideBreathSignatureAbort { get; set; }
            public bool oneValidBreathSignatureAcceptsSample { get; set; }
            public bool dispPassBrac { get; set; }
            public bool dispWarnBrac { get; set; }
            public bool dispFailBrac { get; set; }
            public BracDisplayFormat bracDisplayType { get; set; }
            public uint mabtWaitAbortsTimeSec { get; set; }
            public uint blowWaitSec { get; set; }
            public ushort initialFailWaitSec { get; set; }
            public ushort abortIntervalSec { get; set; }
            public float minBreathSampleVolume { get; set; }
            public OverrideSetting overrideBypassSetting { get; set; }
            public ulong vehicleId { get; set; }
            public ushort jurisdictionId { get; set; }
            public DateTime250 gracePeriodProgramTestFailed { get; set; }
            public DateTime250 gracePeriodProgramTestRefused { get; set; }
            public DateTime250 gracePeriodRandomTestFailed { get; set; }
            public DateTime250 gracePeriodRandomTestRefused { get; set; }
            public bool vioProgramTestFailedCountToOverall { get; set; }
            public bool vioProgramTestRefusedCountToOverall { get; set; }
            public bool vioRandomTestFailedCountToOverall { get; set; }
            public bool vioRandomTestRefusedCountToOverall { get; set; }
            public byte maxVioProgramTestFailed { get; set; }
            public byte maxVioProgramTestRefused { get; set; }
            public byte maxVioRandomTestFailed { get; set; }
            public byte maxVioRandomTestRefused { get; set; }
            public bool alertRecordedViolation { get; set; }
            public bool alertRecordedProgramTestFailed { get; set; }
            public bool alertRecordedProgramTestRefused { get; set; }
            public bool alertRecordedRandomTestFailed { get; set; }
            public bool alertRecordedRandomTestRefused { get; set; }
            public bool quickTestEnabled { get; set; }
            public bool bracCompensationEnabled { get; set; }
            public bool adjustInternalCalOnStability { get; set; }
            public bool abortIfSuckAfterTest { get; set; }
            public bool alwaysPlayVioAlert { get; set; }
            public bool emiCorrectionAbortEnabled { get; set; }
            public bool recallAfterBypass { get; set; }
            public DateTime250 gracePeriodAfterBypass { get; set; }
            public DateTime250 dstStartCurrent { get; set; }
            public DateTime250 dstEndCurrent { get; set; }
            public DateTime250 dstStartNext { get; set; }
            public DateTime250 dstEndNext { get; set; }
            public byte timeZoneMinutes { get; set; }
            /// <summary>
            /// Ten numbered pairs, each a ushort event value followed by a byte count, addressed
            /// only by their numeric suffix.
            /// </summary>
            public ushort repeatedEventRecallEvent1 { get; set; }
            public byte repeatedEventRecallNumPerMin1 { get; set; }
            public ushort repeatedEventRecallEvent2 { get; set; }
            public byte repeatedEventRecallNumPerMin2 { get; set; }
            public ushort repeatedEventRecallEvent3 { get; set; }
            public byte repeatedEventRecallNumPerMin3 { get; set; }
            public ushort repeatedEventRecallEvent4 { get; set; }
            public byte repeatedEventRecallNumPerMin4 { get; set; }
            public ushort repeatedEventRecallEvent5 { get; set; }
            public byte repeatedEventRecallNumPerMin5 { get; set; }
            public ushort repeatedEventRecallEvent6 { get; set; }
            public byte repeatedEventRecallNumPerMin6 { get; set; }
            public ushort repeatedEventRecallEvent7 { get; set; }
            public byte repeatedEventRecallNumPerMin7 { get; set; }
            public ushort repeatedEventRecallEvent8 { get; set; }
            public byte repeatedEventRecallNumPerMin8 { get; set; }
            public ushort repeatedEventRecallEvent9 { get; set; }
            public byte repeatedEventRecallNumPerMin9 { get; set; }
            public ushort repeatedEventRecallEvent10 { get; set; }
            public byte repeatedEventRecallNumPerMin10 { get; set; }
            public bool networkTimeSync { get; set; }
            public bool cellTriangulationEnabled { get; set; }
            public bool warnAsFail { get; set; }

            /// <summary>
            /// Builds a default instance in which every object-valued property shown here already
            /// holds an instance: the preamble, both test tables and all fifteen date settings.
            /// Value-typed properties keep their zero defaults: false for flags, 0 for numbers, and
            /// whatever member 0 maps to for enums.
            /// </summary>
            public PamV3Options()
            {
                preamble = new BlockPreamble();
                // Only the magic number is set here; every other preamble value stays as
                // BlockPreamble's own constructor leaves it.
                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_CAMERA_ENGINEERING;
                // Twenty-four slots in each table, the larger of the two counts the MmuOptions
                // reader uses (layout 4 and above). Each slot is filled with a new instance, so
                // indexed code can call into any entry straight away.
                programTests = new ProgramTestTime[24];
                for (int i = 0; i < programTests.Length; ++i)
                    programTests[i] = new ProgramTestTime();
                randomTests = new RandomTestTime[24];
                for (int i = 0; i < randomTests.Length; ++i)
                    randomTests[i] = new RandomTestTime();
                // Each date setting gets its own instance rather than one shared object.
                gracePeriodFailure = new DateTime250();
                gracePeriodServiceDate = new DateTime250();
                gracePeriodEventLogFull = new DateTime250();
                gracePeriodViolation = new DateTime250();
                maxAttemptsResetSetting = new DateTime250();
                periodServiceReminder = new DateTime250();
                gracePeriodProgramTestFailed = new DateTime250();
                gracePeriodProgramTestRefused = new DateTime250();
                gracePeriodRandomTestFailed = new DateTime250();
                gracePeriodRandomTestRefused = new DateTime250();
                gracePeriodAfterBypass = new DateTime250();
                dstStartCurrent = new DateTime250();
                dstEndCurrent = new DateTime250();
                dstStartNext = new DateTime250();
                dstEndNext = new DateTime250();
            }

            /// <summary>
            /// Copy constructor: the copy is read back from the source's block, so it shares nothing with it.
            /// </summary>
            public PamV3Options(PamV3Options opt) : this()
            {
                // Because this() has already run, the preamble, both 24-entry tables and every
                // date object exist before the parse below overwrites them. A fresh packet is used
                // only to carry the bytes; nothing but its block is set.
                GenericPkt pkt = new GenericPkt();
                // Serialising the source means the copy holds what the source's ToByteArray writes
                // and ParseBlock reads back, not references to the source's own objects.
                pkt.block = opt.ToByteArray();
                // Parses into this instance, replacing the defaults that this() put in place.
                ParseBlock(ref pkt);
            }
        }

        public partial class MmuOptions
        {
            /// <summary>
            /// Reads the PAMv2 block: the same fields, in the same order, as the start of the PAMv3 block.
            /// Layouts below 4 carry 6 program tests, later ones 24, as the copy constructor allocates.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
                // One cursor into pkt.block, passed by ref to every helper so each read starts
                // where the previous one stopped. Reordering, adding or removing a line here
                // shifts every field after it, unless ToByteArray is changed the same way.
                int offset = 0;
                // The preamble has to come first, because the next line reads its layout to size
                // the program-test table.
                preamble.Parse(ref pkt.block, ref offset);
                // Example: a preamble with layout 3 yields a 6-entry table, while layout 4 or any
                // higher value yields 24. The array is replaced on every call, so entries from an
                // earlier parse are dropped.
                programTests = new ProgramTestTime[preamble.layout < 4 ? 6 : 24];
                for (int i = 0; i < programTests.Length; ++i)
                    programTests[i] = new ProgramTestTime();

                // Thirty-two image masks and then thirty-two transmit masks, read as uints in the
                // same order ToByteArray writes them.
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
                // Three uint intervals and then the ushort port, matching the writer's 4, 4, 4 and
                // 2 bytes.
                dailyServerPingMinutes = ParseUInt32(ref pkt.block, ref offset);
                failedServerPingMinutes = ParseUInt32(ref pkt.block, ref offset);
                statusUpdateSeconds = ParseUInt32(ref pkt.block, ref offset);
                serverPort = ParseUInt16(ref pkt.block, ref offset);
                // Each of these flags matches a single byte written by the writer.
                gpsEnabled = ParseBool(ref pkt.block, ref offset);
                cellularEnabled = ParseBool(ref pkt.block, ref offset);
                wdmsDebug = ParseBool(ref pkt.block, ref offset);
                filesysDebug = ParseBool(ref pkt.block, ref offset);
                serialDebug = ParseBool(ref pkt.block, ref offset);
                storeGps = ParseBool(ref pkt.block, ref offset);
                // The byte is cast to the nested PamV3Options enum without checking that it names
                // a defined member; a cast to an enum never throws, so an unknown byte simply
                // becomes an unnamed value.
                jpegCompressionRatio = (PamV3Options.ImageCompression)ParseByte(ref pkt.block, ref offset);
                ledHeartbeatEnabled = ParseBool(ref pkt.block, ref offset);
                imageSize = (PamV3Options.ImageSize)ParseByte(ref pkt.block, ref offset);
                imageFooterEnabled = ParseBool(ref pkt.block, ref offset);
                systemLogEnabled = ParseBool(ref pkt.block, ref offset);
                roamingEnabled = ParseBool(ref pkt.block, ref offset);
                // Reads as many entries as the table just sized from the layout holds, for example
                // 6 when the layout is below 4.
                for (int i = 0; i < programTests.Length; i++)
                    programTests[i].Parse(ref pkt.block, ref offset);
                // randomTests is not reallocated here. The number of entries read is the length of
                // the array already in place, so before this call it must already hold the right
                // number of entries, each one ready to parse.
                for (int i = 0; i < randomTests.Length; i++)
                    randomTests[i].Parse(ref pkt.block, ref offset);
                // The closing settings are four one-byte values and a ushort timeout. Any padding
                // after them is left unread, and nothing here checks that the offset reached the
                // end of the block.
                humanFaceDetection = ParseBool(ref pkt.block, ref offset);
                clientFaceRecognition = ParseBool(ref pkt.block, ref offset);
                imageConfirmationAttempts = ParseByte(ref pkt.block, ref offset);
                enableManualAlcoholTest = ParseBool(ref pkt.block, ref offset);
                imageConfirmationTimeout = ParseUInt16(ref pkt.block, ref offset);
            }

            /// <summary>
            /// Writes the block in ParseBlock's order, zero-padded to preamble.length (layout 8 is 32 bytes
            /// longer than the fields).
            /// </summary>
            public byte[] ToByteArray()
            {
                // BinaryWriter writes multi-byte values little-endian and each bool as a single
                // byte (1 or 0). Those rules fix every size counted in the comments below.
                var stm = new System.IO.MemoryStream();
                var bw = new System.IO.BinaryWriter(stm);
                // The preamble bytes come first and count toward the padded length checked at the
                // end.
                bw.Write(preamble.ToByteArray());
                // Masks take 64 × 4 = 256 bytes, so the first field after them starts 256 bytes
                // past the preamble.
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
                // Three uints (12 bytes) and the ushort port (2 bytes) bring the running total
                // after the preamble to 270.
                bw.Write(dailyServerPingMinutes);
                bw.Write(failedServerPingMinutes);
                bw.Write(statusUpdateSeconds);
                bw.Write(serverPort);
                // Six flags at one byte each bring the total to 276.
                bw.Write(gpsEnabled);
                bw.Write(cellularEnabled);
                bw.Write(wdmsDebug);
                bw.Write(filesysDebug);
                bw.Write(serialDebug);
                bw.Write(storeGps);
                // The enums go out as one byte each through the casts. With the four flags around
                // them, the running total after roamingEnabled is 282.
                bw.Write((byte)jpegCompressionRatio);
                bw.Write(ledHeartbeatEnabled);
                bw.Write((byte)imageSize);
                bw.Write(imageFooterEnabled);
                bw.Write(systemLogEnabled);
                bw.Write(roamingEnabled);
                // Every entry of each table is written, so the array lengths decide how many
                // entries go out, not the preamble layout. A block read with a layout below 4
                // therefore holds 6 program tests and is written back with 6.
                foreach (ProgramTestTime t in programTests)
                    bw.Write(t.ToByteArray());
                foreach (RandomTestTime t in randomTests)
                    bw.Write(t.ToByteArray());
                // Four one-byte values and a ushort add 6 bytes, so the fields come to 288 bytes
                // after the preamble, plus the test entries.
                bw.Write(humanFaceDetection);
                bw.Write(clientFaceRecognition);
                bw.Write(imageConfirmationAttempts);
                bw.Write(enableManualAlcoholTest);
                bw.Write(imageConfirmationTimeout);
                // Compares the whole stream, preamble included, with preamble.length. Example: if
                // the preamble and fields come to 400 bytes and the length is 432, 32 zero bytes
                // are appended. If the content already reaches or passes the length, nothing is
                // appended and nothing is cut.
                while (stm.Length < preamble.length)
                    bw.Write((byte)0);
                // MemoryStream.ToArray returns the whole contents no matter where the stream's
                // position is.
                return stm.ToArray();
            }
        }
    }
}
