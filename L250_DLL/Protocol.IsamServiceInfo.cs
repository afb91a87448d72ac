/*
 * Converts device protocol blocks and short serial frames between objects and fixed-layout byte
 * arrays. The service-info and server-config blocks are parsed from a packet's block buffer by
 * moving one index forward through a preamble, packed date/time words and fixed-width zero-padded
 * ASCII fields. They are serialized by writing the same fields in the same order to a
 * BinaryWriter, so ParseBlock and ToByteArray in each class must change together. Dates travel as
 * a date word plus a time word, built by PackDate and PackTime and decoded by ParseDateTime250,
 * which keep two year digits and drop seconds. The HMI/VMS message classes map each frame byte to
 * a public field, with FromBytes and ToBytes mirroring one byte order, and the two hello classes
 * compute checksums over their ToBytes output: by addition in one class and by subtraction in the
 * other.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.Contracts;
using System.Diagnostics.SymbolStore;
using System.Linq;
using System.Reflection;
using System.Runtime.Remoting.Messaging;
using System.Text;
using System.Runtime.CompilerServices;
using System.Security.AccessControl;
using System.IO;

namespace L250_DLL
{
    public partial class Protocol
    {
        #region Responses

        #region IsamServiceInfo Block

        /// <summary>
        /// IsamServiceInfo Response
        /// </summary>
        public partial class IsamServiceInfo
        {
            #region client methods

            /// <summary>
            /// Copy constructor
            /// </summary>
            /// <param name="info"></param>
            public IsamServiceInfo(IsamServiceInfo info)
            {
                // Assigns every field this class serializes, so a copy or clone produces the same
                // block as its source; a field added to the wire layout has to be copied here too.
                // A null info throws NullReferenceException at this first member access.
                this.preamble = info.preamble;
                this.lockoutDateUtc = info.lockoutDateUtc;
                this.serviceDateUtc = info.serviceDateUtc;
                this.serviceName = info.serviceName;
                this.serviceContact = info.serviceContact;
                this.curDSTStartDate = info.curDSTStartDate;
                this.curDSTEndDate = info.curDSTEndDate;
                this.nextDSTStartDate = info.nextDSTStartDate;
                this.nextDSTEndDate = info.nextDSTEndDate;
                this.tzHour = info.tzHour;
                this.tzMinutes = info.tzMinutes;
            }
            /// <summary>
            /// Builds the copy through the copy constructor and returns it typed as object, so
            /// callers cast back to IsamServiceInfo.
            /// </summary>
            public object Clone()
            {
                return new IsamServiceInfo(this);
            }
            /// <summary>
            /// Equal when both serialize to the same block.
            /// </summary>
            public bool Equals(IsamServiceInfo other)
            {
                // Compares only what the packing keeps: seconds are never written and the year is
                // reduced modulo 100, so two instances differing only in seconds, or in year by
                // exactly 100, compare equal. A null other returns false before anything is
                // serialized.
                return other != null && ToByteArray().SequenceEqual(other.ToByteArray());
            }
            /// <summary>
            /// parse from byte array
            /// </summary>
            /// <param name="pkt"></param>
            public void ParseBlock(ref GenericPkt pkt)
            {
                // One cursor is shared by every helper call below, and each call advances it past
                // what it consumed, so the statement order is the wire order and must match
                // ToByteArray.
                int index = 0;

                // The preamble is read first and leaves index on the first byte after it, where
                // the lockout date word begins.
                this.preamble.Parse(ref pkt.block, ref index);
                // Each timestamp is two consecutive 16-bit words, date first and time second,
                // matching the PackDate-then-PackTime order in ToByteArray.
                ushort rawLockoutDate = ParseUInt16(ref pkt.block, ref index);
                ushort rawLockoutTime = ParseUInt16(ref pkt.block, ref index);
                this.lockoutDateUtc = ParseDateTime250(rawLockoutDate, rawLockoutTime);
                ushort rawServiceDate = ParseUInt16(ref pkt.block, ref index);
                ushort rawServiceTime = ParseUInt16(ref pkt.block, ref index);
                this.serviceDateUtc = ParseDateTime250(rawServiceDate, rawServiceTime);
                // Contact comes before name, and each read moves the cursor by the full field
                // width wherever the string's terminating zero falls, so later offsets stay fixed.
                this.serviceContact = ParseFixedNullTerminatedString(ref pkt.block, ref index, CONTACT_PHONE_LEN);
                this.serviceName = ParseFixedNullTerminatedString(ref pkt.block, ref index, SERVICE_CENTER_LEN);

                // DST parameters
                ushort rawCurDSTStartDate = ParseUInt16(ref pkt.block, ref index);
                // Start and end of the current DST window, then of the next one, are read as four
                // more date/time word pairs in that order.
                ushort rawCurDSTStarTime = ParseUInt16(ref pkt.block, ref index);
                this.curDSTStartDate = ParseDateTime250(rawCurDSTStartDate, rawCurDSTStarTime);
                ushort rawCurDSTEndDate = ParseUInt16(ref pkt.block, ref index);
                ushort rawCurDSTEndTime = ParseUInt16(ref pkt.block, ref index);
                this.curDSTEndDate = ParseDateTime250(rawCurDSTEndDate, rawCurDSTEndTime);
                ushort rawNextDSTStartDate = ParseUInt16(ref pkt.block, ref index);
                ushort rawNextDSTStartTime = ParseUInt16(ref pkt.block, ref index);
                this.nextDSTStartDate = ParseDateTime250(rawNextDSTStartDate, rawNextDSTStartTime);
                ushort rawNextDSTEndDate = ParseUInt16(ref pkt.block, ref index);
                ushort rawNextDSTEndTime = ParseUInt16(ref pkt.block, ref index);
                this.nextDSTEndDate = ParseDateTime250(rawNextDSTEndDate, rawNextDSTEndTime);
                // The hour offset byte is reinterpreted as signed, so a raw 251 becomes -5, while
                // the minutes byte stays unsigned. Reading stops here, and any trailing bytes in
                // the block are left unread.
                this.tzHour = (sbyte)pkt.block[index++];
                this.tzMinutes = (byte)pkt.block[index++];
            }
            /// <summary>
            /// pack to byte array
            /// </summary>
            /// <returns></returns>
            public byte[] ToByteArray()
            {
                // The memory stream grows as needed, and its contents are returned as a new array,
                // so each call yields a separate buffer.
                System.IO.MemoryStream memoryStream = new System.IO.MemoryStream();
                System.IO.BinaryWriter writer = new System.IO.BinaryWriter(memoryStream);

                // Fields go out in exactly the order ParseBlock reads them; BinaryWriter writes
                // each ushort as two little-endian bytes.
                writer.Write(preamble.ToByteArray());
                writer.Write(PackDate(lockoutDateUtc));
                writer.Write(PackTime(lockoutDateUtc));
                writer.Write(PackDate(serviceDateUtc));
                writer.Write(PackTime(serviceDateUtc));
                // Each string takes its full fixed width even when null or empty, which keeps the
                // DST words at constant offsets.
                WriteFixedNullTerminatedString(writer, serviceContact, CONTACT_PHONE_LEN);
                WriteFixedNullTerminatedString(writer, serviceName, SERVICE_CENTER_LEN);

                // DST parameters
                writer.Write(PackDate(curDSTStartDate));
                // Each DST boundary is written as a date word followed by a time word, current
                // window before next, start before end.
                writer.Write(PackTime(curDSTStartDate));
                writer.Write(PackDate(curDSTEndDate));
                writer.Write(PackTime(curDSTEndDate));
                writer.Write(PackDate(nextDSTStartDate));
                writer.Write(PackTime(nextDSTStartDate));
                writer.Write(PackDate(nextDSTEndDate));
                writer.Write(PackTime(nextDSTEndDate));
                // The signed hour is written back as its raw byte, so -5 goes out as 251 and the
                // sbyte cast in ParseBlock restores -5.
                writer.Write((byte)this.tzHour);
                writer.Write(this.tzMinutes);

                // A zero-filled tail of FUTURE_GROWTH_LEN bytes ends the block; ParseBlock does
                // not read it, so its contents never reach the fields.
                byte[] extra = new byte[FUTURE_GROWTH_LEN]; // adjusted for new fields
                writer.Write(extra);


                return memoryStream.ToArray();
            }
            /// <summary>
            /// Packs the two-digit year into bits 0-6, the day into bits 7-11 and the month into
            /// bits 12-15. Example: year 7, day 20, month 11 gives 7 | (20 &lt;&lt; 7 = 2560) | (11
            /// &lt;&lt; 12 = 45056) = 47623, or 0xBA07.
            /// </summary>
            private static ushort PackDate(DateTime250 dt)
            {
                // The modulo keeps the last two digits, so the year always fits its 7 bits; the
                // masks below clip a day above 31 or a month above 15 rather than letting either
                // spill into a neighbouring field.
                ushort year = (ushort)(dt.year % 100);
                ushort month = (ushort)dt.month;
                ushort day = (ushort)dt.day;

                return (ushort)((0 | (year & 0x7F)) |              // 7 bits
                                ((day & 0x1F) << 7) |               // 5 bits
                                ((month & 0x0F) << 12));            // 4 bits
            }
            /// <summary>
            /// Packs minutes into bits 5-10 and the hour into bits 11-15, leaving bits 0-4 zero and
            /// storing no seconds. Example: hour 13, minute 45 gives (45 &lt;&lt; 5 = 1440) | (13
            /// &lt;&lt; 11 = 26624) = 28064, or 0x6DA0.
            /// </summary>
            private static ushort PackTime(DateTime250 dt)
            {
                ushort hour = (ushort)dt.hour;
                ushort minute = (ushort)dt.minute;

                return (ushort)((0 | ((minute & 0x3F) << 5)) |     // 6 bits
                                  ((hour & 0x1F) << 11));           // 5 bits
            }
            /// <summary>
            /// Reverses PackDate and PackTime field by field: a time word of 28064 gives minute
            /// (28064 &gt;&gt; 5) &amp; 0x3F = 45 and hour 28064 &gt;&gt; 11 = 13. The year comes
            /// back as the stored two-digit value, and second is always zero.
            /// </summary>
            private static DateTime250 ParseDateTime250(ushort dateWord, ushort timeWord)
            {
                DateTime250 dt = new DateTime250();

                dt.year = (byte)(dateWord & 0x7F);
                dt.day = (byte)((dateWord >> 7) & 0x1F);
                dt.month = (byte)((dateWord >> 12) & 0x0F);
                dt.second = 0;

                dt.minute = (byte)((timeWord >> 5) & 0x3F);
                dt.hour = (byte)((timeWord >> 11) & 0x1F);
                return dt;
            }
            /// <summary>
            /// Reads one fixed-width field of fieldLength bytes. The scan stops at the first zero
            /// byte or at the field's end, then the cursor jumps to the field's end either way.
            /// Example: a 13-byte field holding three characters and ten zeros returns those three
            /// characters and advances index by 13; a field with no zero byte returns all 13. If
            /// block ends before the scan stops, indexing throws IndexOutOfRangeException.
            /// </summary>
            private static string ParseFixedNullTerminatedString(ref byte[] block, ref int index, int fieldLength)
            {
                int start = index;
                int end = index + fieldLength;

                while (index < end && block[index] != 0x00) index++;
                // ASCII decoding turns any byte above 0x7F into '?'.
                string result = Encoding.ASCII.GetString(block, start, index - start);
                index = start + fieldLength;
                return result;
            }
            /// <summary>
            /// Always writes exactly fieldLength bytes: at most fieldLength - 1 ASCII bytes
            /// followed by zeros, so a stored string always ends in a zero. Example: with
            /// fieldLength 13, a 15-character value keeps its first 12 characters and byte 13 is
            /// zero, while null or empty writes 13 zero bytes. Characters outside ASCII are encoded
            /// as '?'.
            /// </summary>
            private static void WriteFixedNullTerminatedString(BinaryWriter writer, string value, int fieldLength)
            {
                byte[] data = new byte[fieldLength];
                if (!string.IsNullOrEmpty(value))
                {
                    byte[] ascii = Encoding.ASCII.GetBytes(value);
                    int copyLen = Math.Min(ascii.Length, fieldLength - 1); // leave room for null
                    Array.Copy(ascii, 0, data, 0, copyLen);
                }
                // unused space stays 0x00 filled
                writer.Write(data);
            }
            /// <summary>
            /// display all properties in  in readable format
            /// </summary>
            /// <returns></returns>
            public override string ToString()
            {
                // The property list is fetched by reflection on the first call and reused by later
                // calls on the same instance.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                StringBuilder buffer = new StringBuilder();
                foreach (var prop in _PropertyInfos)
                {
                    var pType = prop.PropertyType;
                    var pName = prop.Name;
                    // A null property prints as "(null)", so the ToString call below never runs on
                    // null.
                    object value = prop.GetValue(this, null) ?? "(null)";
                    buffer.AppendLine(pName + ": " + value.ToString());
                    // A non-string collection gets one extra line per element, numbered from 0,
                    // after the line carrying the collection's own ToString.
                    if (value is System.Collections.IEnumerable && !(pType == typeof(string))) // If is IEnumerable
                    {
                        int i = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            buffer.AppendLine((i++).ToString() + ": " + item.ToString());
                    }
                }
                buffer.AppendLine("----------------------------------------------------------------------");
                return buffer.ToString();
            }
            #endregion client methods
        }

        /// <summary>
        /// IsamServiceInfo_Legacy Response
        /// </summary>
        public class IsamServiceInfo_Legacy
        {
            #region properties

            /// <summary>
            /// The legacy block carries both a UTC and a local lockout time plus a local service
            /// date, and has no DST or time-zone fields.
            /// </summary>
            public BlockPreamble preamble { get; set; }                     // identification
            public DateTime250 lockoutDateLocal { get; set; }               // header local time in dateTime250 format
            public DateTime250 serviceDateLocal { get; set; }               // service date local time in dateTime250 format
            public DateTime250 lockoutDateUtc { get; set; }                 // header utc time in dateTime250 format
            public string serviceContact { get; set; }                      // Service contact phone number, max 12 digits, ASCII, null termination
            public string serviceName { get; set; }                         // service center name, max 40 chars, ASCII, null termination

            #endregion properties

            #region client methods

            /// <summary>
            /// Both widths include the terminating zero, so the contact holds at most 12 characters
            /// and the name at most 40.
            /// </summary>
            private const int CONTACT_PHONE_LEN = 13;
            private const int SERVICE_CENTER_LEN = 41;
            /// <summary>
            /// Filled on the first ToString call and reused afterwards.
            /// </summary>
            private PropertyInfo[] _PropertyInfos = null;

            /// <summary>
            /// Constructor
            /// </summary>
            public IsamServiceInfo_Legacy()
            {
                // A new instance gets its own preamble tagged with the service-info magic number
                // and layout 0, a new DateTime250 for each timestamp, and default strings that fit
                // their fields without truncation.
                preamble = new Protocol.BlockPreamble();
                preamble.magicNumber = Protocol.MagicNumber.PRO_MAGIC_NUMBER_VMS_ISAM_SERVICE_INFO;
                preamble.layout = 0;
                preamble.length = 173;
                lockoutDateUtc = new Protocol.DateTime250();
                lockoutDateLocal = new Protocol.DateTime250();
                serviceDateLocal = new Protocol.DateTime250();
                serviceName = "Customer Support";
                serviceContact = "800-555-0100";
            }
            /// <summary>
            /// Copy constructor
            /// </summary>
            /// <param name="info"></param>
            public IsamServiceInfo_Legacy(IsamServiceInfo_Legacy info)
            {
                // Copies the same six properties that ToByteArray writes; a null info throws
                // NullReferenceException here.
                this.preamble = info.preamble;
                this.lockoutDateLocal = info.lockoutDateLocal;
                this.serviceDateLocal = info.serviceDateLocal;
                this.lockoutDateUtc = info.lockoutDateUtc;
                this.serviceName = info.serviceName;
                this.serviceContact = info.serviceContact;
            }
            /// <summary>
            /// parse from byte array
            /// </summary>
            /// <param name="pkt"></param>
            public void ParseBlock(ref GenericPkt pkt)
            {
                // Wire order is preamble, UTC lockout, local lockout, local service date, contact,
                // then name, with each timestamp stored as a date word followed by a time word.
                int index = 0;

                this.preamble.Parse(ref pkt.block, ref index);
                // The UTC pair comes before the local pair, matching ToByteArray; both pairs have
                // the same width, so reordering one side would swap the values without any error.
                ushort rawLockoutDateUTC = ParseUInt16(ref pkt.block, ref index);
                ushort rawLockoutTimeUTC = ParseUInt16(ref pkt.block, ref index);
                this.lockoutDateUtc = ParseDateTime250(rawLockoutDateUTC, rawLockoutTimeUTC);
                ushort rawLockoutDateLocal = ParseUInt16(ref pkt.block, ref index);
                ushort rawLockoutTimeLocal = ParseUInt16(ref pkt.block, ref index);
                this.lockoutDateLocal = ParseDateTime250(rawLockoutDateLocal, rawLockoutTimeLocal);
                ushort rawServiceDate = ParseUInt16(ref pkt.block, ref index);
                ushort rawServiceTime = ParseUInt16(ref pkt.block, ref index);
                this.serviceDateLocal = ParseDateTime250(rawServiceDate, rawServiceTime);
                this.serviceContact = ParseFixedNullTerminatedString(ref pkt.block, ref index, CONTACT_PHONE_LEN);
                // The 100 padding bytes that ToByteArray appends are not read.
                this.serviceName = ParseFixedNullTerminatedString(ref pkt.block, ref index, SERVICE_CENTER_LEN);
            }
            /// <summary>
            /// pack to byte array
            /// </summary>
            /// <returns></returns>
            public byte[] ToByteArray()
            {
                // After the preamble the output holds 12 bytes of timestamps, 13 and 41 bytes of
                // strings, then 100 zero bytes, 166 bytes in all.
                System.IO.MemoryStream memoryStream = new System.IO.MemoryStream();
                System.IO.BinaryWriter writer = new System.IO.BinaryWriter(memoryStream);

                writer.Write(preamble.ToByteArray());
                writer.Write(PackDate(lockoutDateUtc));
                writer.Write(PackTime(lockoutDateUtc));
                writer.Write(PackDate(lockoutDateLocal));
                writer.Write(PackTime(lockoutDateLocal));
                writer.Write(PackDate(serviceDateLocal));
                writer.Write(PackTime(serviceDateLocal));
                WriteFixedNullTerminatedString(writer, serviceContact, CONTACT_PHONE_LEN);
                WriteFixedNullTerminatedString(writer, serviceName, SERVICE_CENTER_LEN);
                // future growth
                byte[] extra = new byte[100]; // adjust size as needed
                // The 100 zero bytes come last, so they do not shift any field offset that
                // ParseBlock depends on.
                writer.Write(extra);
                return memoryStream.ToArray();
            }
            /// <summary>
            /// Same bit layout as the service-info PackDate: year bits 0-6, day 7-11, month 12-15,
            /// so both blocks encode dates the same way.
            /// </summary>
            private static ushort PackDate(DateTime250 dt)
            {
                ushort year = (ushort)(dt.year % 100);
                ushort month = (ushort)dt.month;
                ushort day = (ushort)dt.day;

                return (ushort)((0 | (year & 0x7F)) |              // 7 bits
                                ((day & 0x1F) << 7) |               // 5 bits
                                ((month & 0x0F) << 12));            // 4 bits
            }
            /// <summary>
            /// Same layout as the service-info PackTime: minutes in bits 5-10, hour in 11-15, no
            /// seconds.
            /// </summary>
            private static ushort PackTime(DateTime250 dt)
            {
                ushort hour = (ushort)dt.hour;
                ushort minute = (ushort)dt.minute;

                return (ushort)((0 | ((minute & 0x3F) << 5)) |     // 6 bits
                                  ((hour & 0x1F) << 11));           // 5 bits
            }
            /// <summary>
            /// Decodes with the same masks and shifts that PackDate and PackTime use, so a packed
            /// value round-trips apart from the dropped seconds.
            /// </summary>
            private static DateTime250 ParseDateTime250(ushort dateWord, ushort timeWord)
            {
                DateTime250 dt = new DateTime250();

                dt.year = (byte)(dateWord & 0x7F);
                dt.day = (byte)((dateWord >> 7) & 0x1F);
                dt.month = (byte)((dateWord >> 12) & 0x0F);
                dt.second = 0;

                dt.minute = (byte)((timeWord >> 5) & 0x3F);
                dt.hour = (byte)((timeWord >> 11) & 0x1F);
                return dt;
            }
            /// <summary>
            /// Always advances the cursor by the full fieldLength and stops the string at the first
            /// zero byte, exactly as in the service-info block.
            /// </summary>
            private static string ParseFixedNullTerminatedString(ref byte[] block, ref int index, int fieldLength)
            {
                int start = index;
                int end = index + fieldLength;

                while (index < end && block[index] != 0x00) index++;
                string result = Encoding.ASCII.GetString(block, start, index - start);
                index = start + fieldLength;
                return result;
            }
            /// <summary>
            /// Writes fieldLength bytes holding at most fieldLength - 1 characters, so the 13- and
            /// 41-byte fields store up to 12 and 40 characters.
            /// </summary>
            private static void WriteFixedNullTerminatedString(BinaryWriter writer, string value, int fieldLength)
            {
                byte[] data = new byte[fieldLength];
                if (!string.IsNullOrEmpty(value))
                {
                    byte[] ascii = Encoding.ASCII.GetBytes(value);
                    int copyLen = Math.Min(ascii.Length, fieldLength - 1); // leave room for null
                    Array.Copy(ascii, 0, data, 0, copyLen);
                }
                // unused space stays 0x00 filled
                writer.Write(data);
            }
            /// <summary>
            /// display all properties in  in readable format
            /// </summary>
            /// <returns></returns>
            public override string ToString()
            {
                // Reflection results are cached per instance, as in the other blocks.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                StringBuilder buffer = new StringBuilder();
                foreach (var prop in _PropertyInfos)
                {
                    var pType = prop.PropertyType;
                    var pName = prop.Name;
                    object value = prop.GetValue(this, null) ?? "(null)";
                    buffer.AppendLine(pName + ": " + value.ToString());
                    if (value is System.Collections.IEnumerable && !(pType == typeof(string))) // If is IEnumerable
                    {
                        int i = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            buffer.AppendLine((i++).ToString() + ": " + item.ToString());
                    }
                }
                buffer.AppendLine("----------------------------------------------------------------------");
                return buffer.ToString();
            }
            #endregion client methods
        }

        #endregion IsamServiceInfo Block

        #region IsamServerConfig Block

        /// <summary>
        /// Configure ISAM Server Url and IP address
        /// </summary>
        public class IsamServerConfig
        {
            #region properties
            /// <summary>
            /// Serialized as preamble, one target byte, then 100-, 50- and 50-byte ASCII fields:
            /// 201 bytes after the preamble, with no trailing padding.
            /// </summary>
            public BlockPreamble preamble { get; set; }                     // identification
            public IsamServerTargetConfig targetUrl { get; set; }           // target url or cloud
            public string urlIp { get; set; }                               // max 100 ASCII ch 
            public string userName { get; set; }                            // max 50 ASCII ch 
            public string password { get; set; }                            // max 50 ASCII ch
            #endregion

            #region client methods

            /// <summary>
            /// Each MAX_CHARS value below equals the longest string WriteFixedNullTerminatedString
            /// stores without truncation in the matching field.
            /// </summary>
            private const int URL_IP_LEN = 100;
            private const int USER_NAME_LEN = 50;                           // max length of the User name field
            private const int PASSWORD_LEN = 50;                            // max length of the Password field
            private const int URL_IP_MAX_CHARS = URL_IP_LEN - 1;            // max allowable chars for config - Null include so minus one
            private const int USER_NAME_MAX_CHARS = USER_NAME_LEN - 1;      //  Null include so minus one
            private const int PASSWORD_MAX_CHARS = PASSWORD_LEN - 1;        //  Null include so minus one
            /// <summary>
            /// Filled on the first ToString call and reused afterwards.
            /// </summary>
            private PropertyInfo[] _PropertyInfos = null;
            /// <summary>
            /// Constructor
            /// </summary>
            public IsamServerConfig()
            {
                // A new instance gets its own preamble tagged with the server-config magic number
                // and layout 0.
                preamble = new Protocol.BlockPreamble();
                preamble.magicNumber = Protocol.MagicNumber.PRO_MAGIC_NUMBER_VMS_ISAM_SERVER_CONFIG;
                preamble.layout = 0;
                preamble.length = 211;

                // Each default string is shorter than its field limit, so serializing a fresh
                // instance truncates nothing.
                targetUrl = IsamServerTargetConfig.LS_MQTT_SERVER_BROKER; // default to LS MQTT server broker
                urlIp = "mqtt-broker.example";
                userName = "<mqtt-user>";
                password = "<mqtt-password>";
            }
            /// <summary>
            /// Copy constructor
            /// </summary>
            /// <param name="config"></param>
            public IsamServerConfig(IsamServerConfig config)
            {
                // Copies all five properties that ToByteArray writes; a null config throws
                // NullReferenceException.
                this.preamble = config.preamble;
                this.targetUrl = config.targetUrl;
                this.urlIp = config.urlIp;
                this.userName= config.userName;
                this.password = config.password;
            }
            /// <summary>
            /// parse from byte array
            /// </summary>
            /// <param name="pkt"></param>
            public void ParseBlock(ref GenericPkt pkt)
            {
                // Uses the same single-cursor pattern as the service-info blocks, so the reads
                // below must stay in ToByteArray's order.
                int index = 0;

                this.preamble.Parse(ref pkt.block, ref index);
                // An enum cast does not validate, so any byte value is accepted, including one
                // with no named IsamServerTargetConfig member; such a value round-trips unchanged.
                this.targetUrl = (IsamServerTargetConfig)ParseByte(ref pkt.block, ref index);
                // The strings are read in the order urlIp, userName, password, each taking its
                // full width whatever its length.
                this.urlIp = ParseFixedNullTerminatedString(ref pkt.block, ref index, URL_IP_LEN);
                this.userName = ParseFixedNullTerminatedString(ref pkt.block, ref index, USER_NAME_LEN);
                this.password = ParseFixedNullTerminatedString(ref pkt.block, ref index, PASSWORD_LEN);
            }
            /// <summary>
            /// pack to byte array
            /// </summary>
            /// <returns></returns>
            public byte[] ToByteArray()
            {
                System.IO.MemoryStream memoryStream = new System.IO.MemoryStream();
                System.IO.BinaryWriter writer = new System.IO.BinaryWriter(memoryStream);

                writer.Write(preamble.ToByteArray());
                // The enum goes out as a single byte, so its underlying values must stay within
                // 0-255 to survive a round trip.
                writer.Write((byte)targetUrl);
                WriteFixedNullTerminatedString(writer, urlIp, URL_IP_LEN);
                WriteFixedNullTerminatedString(writer, userName, USER_NAME_LEN);
                WriteFixedNullTerminatedString(writer, password, PASSWORD_LEN);
                // Nothing follows the password field, unlike the service-info blocks, which end in
                // zero padding.
                return memoryStream.ToArray();
            }
            /// <summary>
            /// Stops the string at the first zero byte and always moves the cursor by fieldLength,
            /// so a 100-byte urlIp field consumes 100 bytes even when the string is short.
            /// </summary>
            private static string ParseFixedNullTerminatedString(ref byte[] block, ref int index, int fieldLength)
            {
                int start = index;
                int end = index + fieldLength;

                while (index < end && block[index] != 0x00) index++;
                string result = Encoding.ASCII.GetString(block, start, index - start);
                index = start + fieldLength;
                return result;
            }
            /// <summary>
            /// Stores up to 99, 49 and 49 characters in the three fields, with zeros after them.
            /// </summary>
            private static void WriteFixedNullTerminatedString(BinaryWriter writer, string value, int fieldLength)
            {
                byte[] data = new byte[fieldLength];
                if (!string.IsNullOrEmpty(value))
                {
                    byte[] ascii = Encoding.ASCII.GetBytes(value);
                    int copyLen = Math.Min(ascii.Length, fieldLength - 1); // leave room for null
                    Array.Copy(ascii, 0, data, 0, copyLen);
                }
                // unused space stays 0x00 filled
                writer.Write(data);
            }
            /// <summary>
            /// display all properties in  in readable format
            /// </summary>
            /// <returns></returns>
            public override string ToString()
            {
                // Lists every public property with its current value, caching the reflection
                // lookup per instance.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                StringBuilder buffer = new StringBuilder();
                foreach (var prop in _PropertyInfos)
                {
                    var pType = prop.PropertyType;
                    var pName = prop.Name;
                    object value = prop.GetValue(this, null) ?? "(null)";
                    buffer.AppendLine(pName + ": " + value.ToString());
                    if (value is System.Collections.IEnumerable && !(pType == typeof(string))) // If is IEnumerable
                    {
                        int i = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            buffer.AppendLine((i++).ToString() + ": " + item.ToString());
                    }
                }
                buffer.AppendLine("----------------------------------------------------------------------");
                return buffer.ToString();
            }
            #endregion client methods
        }

        #endregion IsamServerConfig Block
        #endregion Responses

        #region MAG IF

        /// <summary>
        /// A 12-byte hello frame whose fields map one to one, in declaration order, onto offsets
        /// 0-11, with both checksums computed by addition.
        /// </summary>
        public class HmiHelloMessage
        {
            public byte StartByte;       // was StartByte = 0xAA
            public byte Length;
            public byte EncryptionKey;
            public byte IDByte;
            public byte MsgLevel;
            public byte DeviceID;
            public byte SWMajor;
            public byte SWMinor;
            public byte SWBuild;
            public byte NeedHello;
            public byte DataChecksum;
            public byte MsgChecksum;

            /// <summary>
            /// Length and order must stay aligned with FromBytes, and ComputeMsgChecksum relies on
            /// MsgChecksum being the last byte of this array.
            /// </summary>
            public byte[] ToBytes()
            {
                return new byte[]
                {
            StartByte, Length, EncryptionKey, IDByte,
            MsgLevel, DeviceID, SWMajor, SWMinor,
            SWBuild, NeedHello, DataChecksum, MsgChecksum
                };
            }

            /// <summary>
            /// Reads the first 12 bytes and ignores any beyond them; a null or shorter buffer
            /// throws ArgumentException. The checksums are stored as received and not checked here.
            /// </summary>
            public static HmiHelloMessage FromBytes(byte[] buffer)
            {
                if (buffer == null || buffer.Length < 12)
                    throw new ArgumentException("Invalid Hello message length.");

                return new HmiHelloMessage
                {
                    StartByte = buffer[0],
                    Length = buffer[1],
                    EncryptionKey = buffer[2],
                    IDByte = buffer[3],
                    MsgLevel = buffer[4],
                    DeviceID = buffer[5],
                    SWMajor = buffer[6],
                    SWMinor = buffer[7],
                    SWBuild = buffer[8],
                    NeedHello = buffer[9],
                    DataChecksum = buffer[10],
                    MsgChecksum = buffer[11]
                };
            }

            /// <summary>
            /// Adds EncryptionKey through NeedHello (offsets 2-9) and keeps the low 8 bits; bytes
            /// totalling 300 give 300 &amp; 0xFF = 44. Eight bytes sum to at most 2040, so the int
            /// cannot overflow.
            /// </summary>
            public byte ComputeDataChecksum()
            {
                // Change to match MAG (sum, not subtract)
                return (byte)((EncryptionKey + IDByte + MsgLevel + DeviceID +
                               SWMajor + SWMinor + SWBuild + NeedHello) & 0xFF);
            }

            public byte ComputeMsgChecksum()
            {
                // The sum runs over the serialized frame, so it sees the current field values,
                // DataChecksum at offset 10 included; DataChecksum therefore has to be set before
                // this method is called.
                var all = ToBytes();
                int sum = 0;
                // Offsets 0 through 10 are summed, and the MsgChecksum byte at offset 11 is left
                // out, so its stale value does not affect the result.
                for (int i = 0; i < all.Length - 1; i++)  // exclude final checksum byte
                    sum += all[i];
                return (byte)(sum & 0xFF);
            }
        }

        /// <summary>
        /// A 12-byte frame read and written in declaration order; this class computes no checksums,
        /// so DataChecksum and MsgChecksum hold whatever was received or assigned.
        /// </summary>
        public class HMI_VMS_Type0
        {
            public byte StartByte;    // was 0xAA for HMI
            public byte Length;
            public byte EncryptionKey;
            public byte IDByte;
            public byte MsgType;

            public byte RoadSpeedUnits; // 0 = Km/Hr, 1 = MPH
            public byte GoverningCmd; // 0 = Off, 1 = On
            public byte MSOValueCmd; // 0 = Clear, 1 = Set
            public byte SpeedHoldCmd; // 0 = Off, 1 = On
            public byte Spare;
            public byte DataChecksum;
            public byte MsgChecksum;

            /// <summary>
            /// Output matches FromBytes offset for offset: the four command bytes sit at 5-8, Spare
            /// at 9 and the checksums at 10 and 11.
            /// </summary>
            public byte[] ToBytes()
            {
                return new byte[]
                {
            StartByte, Length, EncryptionKey, IDByte, MsgType,
            RoadSpeedUnits,GoverningCmd,MSOValueCmd, SpeedHoldCmd,Spare,
            DataChecksum, MsgChecksum
                };
            }

            /// <summary>
            /// Reads the first 12 bytes, ignoring the rest; a null or shorter buffer throws
            /// ArgumentException.
            /// </summary>
            public static HMI_VMS_Type0 FromBytes(byte[] buffer)
            {
                if (buffer == null || buffer.Length < 12)
                    throw new ArgumentException("Invalid Type0 message length.");
                return new HMI_VMS_Type0
                {
                    StartByte = buffer[0],
                    Length = buffer[1],
                    EncryptionKey = buffer[2],
                    IDByte = buffer[3],
                    MsgType = buffer[4],
                    RoadSpeedUnits = buffer[5],
                    GoverningCmd = buffer[6],
                    MSOValueCmd = buffer[7],
                    SpeedHoldCmd = buffer[8],
                    Spare = buffer[9],
                    DataChecksum = buffer[10],
                    MsgChecksum = buffer[11]

                };
            }
        }

        /// <summary>
        /// A 12-byte frame in which ParamDataIdx sits at offset 5, ahead of the four ParamData
        /// bytes at 6-9, even though it is declared after them.
        /// </summary>
        public class HMI_VMS_Type1
        {
            public byte StartByte;    // was 0xAA
            public byte Length;
            public byte EncryptionKey;
            public byte IDByte;
            public byte MsgType;

            /// <summary>
            /// ToBytes reads indices 0-3, so a replacement array needs at least four elements or
            /// serialization throws IndexOutOfRangeException.
            /// </summary>
            public byte[] ParamData = new byte[4];
            public byte ParamDataIdx;
            public byte DataChecksum;
            public byte MsgChecksum;

            /// <summary>
            /// Wire order differs from declaration order here: the index byte is emitted before the
            /// four parameter bytes.
            /// </summary>
            public byte[] ToBytes()
            {
                return new byte[]
                {
            StartByte, Length, EncryptionKey, IDByte, MsgType,
            ParamDataIdx, ParamData[0], ParamData[1], ParamData[2], ParamData[3],
            DataChecksum, MsgChecksum
                };
            }

            /// <summary>
            /// Reads the first 12 bytes and throws ArgumentException for a null or shorter buffer.
            /// </summary>
            public static HMI_VMS_Type1 FromBytes(byte[] buffer)
            {
                if (buffer == null || buffer.Length < 12)
                    throw new ArgumentException("Invalid Type1 message length.");
                // ParamData is built as a new four-byte array from offsets 6-9, so the result
                // shares no storage with buffer.
                return new HMI_VMS_Type1
                {
                    StartByte = buffer[0],
                    Length = buffer[1],
                    EncryptionKey = buffer[2],
                    IDByte = buffer[3],
                    MsgType = buffer[4],
                    ParamDataIdx = buffer[5],
                    ParamData = new byte[] { buffer[6], buffer[7], buffer[8], buffer[9] },
                    DataChecksum = buffer[10],
                    MsgChecksum = buffer[11]
                };
            }
        }

        /// <summary>
        /// An 8-byte frame carrying a single parameter index byte at offset 5, with checksums at 6
        /// and 7.
        /// </summary>
        public class HMI_VMS_Type2
        {
            public byte StartByte;    // was 0xAA
            public byte Length;
            public byte EncryptionKey;
            public byte IDByte;
            public byte MsgType;

            public byte ParamDataIdx;
            public byte DataChecksum;
            public byte MsgChecksum;

            public byte[] ToBytes()
            {
                return new byte[]
                {
            StartByte, Length, EncryptionKey, IDByte, MsgType,
            ParamDataIdx, DataChecksum, MsgChecksum
                };
            }

            /// <summary>
            /// Accepts any buffer of 8 or more bytes and reads only the first 8.
            /// </summary>
            public static HMI_VMS_Type2 FromBytes(byte[] buffer)
            {
                if (buffer == null || buffer.Length < 8)
                    throw new ArgumentException("Invalid Type2 message length.");
                return new HMI_VMS_Type2
                {
                    StartByte = buffer[0],
                    Length = buffer[1],
                    EncryptionKey = buffer[2],
                    IDByte = buffer[3],
                    MsgType = buffer[4],
                    ParamDataIdx = buffer[5],
                    DataChecksum = buffer[6],
                    MsgChecksum = buffer[7],

                };
            }
        }

        /// <summary>
        /// Same 8-byte shape as HMI_VMS_Type2, with ExtendedMode in place of the parameter index at
        /// offset 5.
        /// </summary>
        public class HMI_VMS_Type3
        {
            public byte StartByte;    // was 0xAA
            public byte Length;
            public byte EncryptionKey;
            public byte IDByte;
            public byte MsgType;

            public byte ExtendedMode;
            public byte DataChecksum;
            public byte MsgChecksum;

            public byte[] ToBytes()
            {
                // This array has 8 bytes, matching what FromBytes reads.
                return new byte[]
                {
            StartByte, Length, EncryptionKey, IDByte, MsgType,
            ExtendedMode, DataChecksum, MsgChecksum
                };
            }

            /// <summary>
            /// Reads offsets 0-7 and throws ArgumentException for a null or shorter buffer.
            /// </summary>
            public static HMI_VMS_Type3 FromBytes(byte[] buffer)
            {
                if (buffer == null || buffer.Length < 8)
                    throw new ArgumentException("Invalid Type3 message length.");
                return new HMI_VMS_Type3
                {
                    StartByte = buffer[0],
                    Length = buffer[1],
                    EncryptionKey = buffer[2],
                    IDByte = buffer[3],
                    MsgType = buffer[4],
                    ExtendedMode = buffer[5],
                    DataChecksum = buffer[6],
                    MsgChecksum = buffer[7],
                };
            }
        }

        /// <summary>
        /// A 16-byte frame: five header bytes, nine MsoRangeValue bytes at offsets 5-13, and
        /// checksums at 14 and 15.
        /// </summary>
        public class HMI_VMS_Type4
        {
            public byte StartByte;    // was 0xAA
            public byte Length;
            public byte EncryptionKey;
            public byte IDByte;
            public byte MsgType;

            /// <summary>
            /// ToBytes indexes elements 0-8, so a replacement array must hold at least nine bytes.
            /// </summary>
            public byte[] MsoRangeValue = new byte[9];
            public byte DataChecksum;
            public byte MsgChecksum;

            public byte[] ToBytes()
            {
                return new byte[]
                {
            StartByte, Length, EncryptionKey, IDByte, MsgType,
            MsoRangeValue[0], MsoRangeValue[1], MsoRangeValue[2], MsoRangeValue[3], MsoRangeValue[4], MsoRangeValue[5], MsoRangeValue[6], MsoRangeValue[7], MsoRangeValue[8],
            DataChecksum, MsgChecksum
                };
            }

            /// <summary>
            /// Reads the first 16 bytes and copies offsets 5-13 into a new nine-byte array; a null
            /// or shorter buffer throws ArgumentException.
            /// </summary>
            public static HMI_VMS_Type4 FromBytes(byte[] buffer)
            {
                if (buffer == null || buffer.Length < 16)
                    throw new ArgumentException("Invalid Type4 message length.");
                return new HMI_VMS_Type4
                {
                    StartByte = buffer[0],
                    Length = buffer[1],
                    EncryptionKey = buffer[2],
                    IDByte = buffer[3],
                    MsgType = buffer[4],
                    MsoRangeValue = new byte[] {
                        buffer[5], buffer[6],
                        buffer[7], buffer[8],buffer[9],
                        buffer[10], buffer[11],buffer[12],
                        buffer[13], },
                    DataChecksum = buffer[14],
                    MsgChecksum = buffer[15],
                };
            }
        }

        /// <summary>
        /// Same 12-byte layout as HmiHelloMessage, but both checksums are computed by subtraction
        /// rather than addition.
        /// </summary>
        public class VmsHelloMessage
        {
            public byte StartByte;       // was StartByte = 0xAA
            public byte Length;
            public byte EncryptionKey;
            public byte IDByte;
            public byte MsgLevel;
            public byte DeviceID;
            public byte SWMajor;
            public byte SWMinor;
            public byte SWBuild;
            public byte NeedHello;
            public byte DataChecksum;
            public byte MsgChecksum;

            public byte[] ToBytes()
            {
                return new byte[]
                {
            StartByte, Length, EncryptionKey, IDByte,
            MsgLevel, DeviceID, SWMajor, SWMinor,
            SWBuild, NeedHello, DataChecksum, MsgChecksum
                };
            }

            /// <summary>
            /// Leaves every byte zero; the object initializer in FromBytes goes through this
            /// constructor.
            /// </summary>
            public VmsHelloMessage()
            {

            }

            /// <summary>
            /// Builds a complete frame: Length 6 equals the six bytes at offsets 4-9 between IDByte
            /// and DataChecksum, and both checksums are filled from the other fields.
            /// </summary>
            public VmsHelloMessage(byte encryptionKey, byte idByte, byte msgLevel, byte deviceId,
                byte swMajor, byte swMinor, byte swBuild, byte needHello)
            {
                StartByte = 0xFD;
                Length = 6;
                EncryptionKey = encryptionKey;
                IDByte = idByte;
                MsgLevel = msgLevel;
                DeviceID = deviceId;
                SWMajor = swMajor;
                SWMinor = swMinor;
                SWBuild = swBuild;
                NeedHello = needHello;

                // compute partial
                this.DataChecksum = ComputeDataChecksum();
                // Has to run after DataChecksum is set because the message sum covers offset 10.
                // Because DataChecksum cancels offsets 2-9 modulo 256, the result here depends
                // only on StartByte and Length: -(253 + 6) = -259, and -259 & 0xFF = 253.
                this.MsgChecksum = ComputeMsgChecksum();
            }

            /// <summary>
            /// Reads the first 12 bytes without verifying either checksum; a null or shorter buffer
            /// throws ArgumentException.
            /// </summary>
            public static VmsHelloMessage FromBytes(byte[] buffer)
            {
                if (buffer == null || buffer.Length < 12)
                    throw new ArgumentException("Invalid Hello message length.");

                return new VmsHelloMessage
                {
                    StartByte = buffer[0],
                    Length = buffer[1],
                    EncryptionKey = buffer[2],
                    IDByte = buffer[3],
                    MsgLevel = buffer[4],
                    DeviceID = buffer[5],
                    SWMajor = buffer[6],
                    SWMinor = buffer[7],
                    SWBuild = buffer[8],
                    NeedHello = buffer[9],
                    DataChecksum = buffer[10],
                    MsgChecksum = buffer[11]
                };
            }

            public byte ComputeDataChecksum()
            {
                // subtract each byte from encryption key up to the data checksum
                byte sum = 0;
                // Works on a serialized snapshot, so the sum reflects the current field values.
                var all = ToBytes();
                // i runs from 2 to 9, EncryptionKey through NeedHello, because the loop stops two
                // short of the 12-byte length.
                for (int i = 2; i < all.Length - 2; i++) // from key to data byte
                {
                    // Byte subtraction wraps, so subtracting bytes totalling 10 from 0 leaves 246;
                    // adding the result to those bytes gives 0 modulo 256.
                    sum -= all[i];
                }
                return (byte)(sum & 0xFF);
            }

            public byte ComputeMsgChecksum()
            {
                // The snapshot includes the DataChecksum already stored in the object.
                var all = ToBytes();
                // Running negative totals are held in an int; the final & 0xFF keeps the low 8
                // bits of the two's-complement value.
                int sum = 0;
                for (int i = 0; i < all.Length - 1; i++)  // exclude final checksum byte
                    sum -= all[i];
                return (byte)(sum & 0xFF);
            }
        }

        /// <summary>
        /// An abstract holder for the 21-byte frame, declared in the same field order that
        /// VMS_HMI_Type0.ToBytes emits; derived classes supply construction and serialization.
        /// </summary>
        public abstract class VMSMPreambleConfig
        {
            public byte StartByte;          // always 0xFE (sent by MAG)
            public byte Length;             // always 15 (sent by MAG)
            public byte EncryptionKey;      // always 0x3F (sent by MAG)
            public byte IDByte;             // always 0x13 (sent by MAG)

            public byte RoadSpeedUnits;     // written by IF (0 = kph, 1 = mph)
            public byte CurrentRoadSpeed;   // 0..120 
            public byte GoverningState;     // 0 = OFF, 1 Active, 2 ? (from MAG)
            public byte MSOValue;           // 0 = CLEAR, 1 = SET
            public byte SpeedHoldState;     // 0 = OFF, 1 = ON
            public byte RoadSpeedLimit;     // 0..155 with 123 = OFF, 124,= NOT ISSUED 
            public byte ApproachSpeed;      // 0..155 with 123 = OFF, 124,= NOT ISSUED.  (typically write same as road speed limit)
            /// <summary>
            /// Created at the sizes ToBytes indexes, so a derived object that never reassigns the
            /// arrays still serializes.
            /// </summary>
            public byte[] ApproachDistance = new byte[2]; // 16-bit (LSB, MSB) distance in ft/km
            public byte ErslStatusBits;         // bit7 ERSL display, bit4 & bit3 for eu/intl invalid road speed limit
            public byte ParamDataIdx;           // 0x00 for LCD HMI Type1, provided in type1 message from MAG
            public byte[] ParamData = new byte[4]; // data provided in type1 message from MAG
            public byte DataChecksum;
            public byte MsgChecksum;
            /// <summary>
            /// A protected constructor means only derived types can create instances.
            /// </summary>
            protected VMSMPreambleConfig()
            {
            }
        }

        // Outbound (IF/VMS -> MAG) LCD/HMI Type0 message
        public class VMS_HMI_Type0 : VMSMPreambleConfig
        {
            // Constructor with required fields and optional different initialization values (default used in IF software).
            public VMS_HMI_Type0()
            {
                // Defaults for a frame built locally; Length 15 equals the bytes at offsets 4-18
                // that lie between IDByte and DataChecksum in ToBytes output.
                StartByte = 0xFE;
                Length = 15;
                EncryptionKey = 0x3F;      // arbitrary 0..255 can be awhatever IF wants   
                IDByte = 0x13;             // fits into LS_LCD_MSGID_HMI_TYPE_0_OUTBOUND             
                RoadSpeedUnits = 1;        // 0=kph, 1=mph
                CurrentRoadSpeed = 0;      // keep it between 0-120                             
                GoverningState = 1;        // 0 or 1                                         
                MSOValue = 0;              // 0 or 1                               
                SpeedHoldState = 0;        // 0 or 1 
                RoadSpeedLimit = 0;        // keep it as 0       
                ApproachSpeed = 0;         // keep it as 0
                ApproachDistance = new byte[2];
                // Only bit 7 is set, so the value is 128.
                ErslStatusBits = 0b10000000;          // living heartbeat          
                ParamDataIdx = 0;          // 0x00 for LCD HMI Type1 - type2 skip it
                ParamData = new byte[4];
                // Nothing in this class computes a checksum, so both remain zero until a caller
                // assigns them.
                DataChecksum = 0;          // Vm calculate and override, stub 0 
                MsgChecksum = 0;           // Vm calculate and override, stub 0 
            }

            // Constructor with all fields (optional explicit control).
            public VMS_HMI_Type0(
                byte startByte,
                byte length,
                byte encryptionKey,
                byte idByte,
                byte roadSpeedUnits,
                byte currentRoadSpeed,
                byte governingState,
                byte msoValue,
                byte speedHoldState,
                byte roadSpeedLimit,
                byte approachSpeed,
                byte[] approachDistance,
                byte erslStatusBits,
                byte paramDataIdx,
                byte[] paramData,
                byte dataChecksum,
                byte msgChecksum)
            {
                // Each field is assigned exactly as passed, with no range checks.
                this.StartByte = startByte;
                this.Length = length;
                this.EncryptionKey = encryptionKey;
                this.IDByte = idByte;
                this.RoadSpeedUnits = roadSpeedUnits;
                this.CurrentRoadSpeed = currentRoadSpeed;
                this.GoverningState = governingState;
                this.MSOValue = msoValue;
                this.SpeedHoldState = speedHoldState;
                this.RoadSpeedLimit = roadSpeedLimit;
                this.ApproachSpeed = approachSpeed;
                // A null array becomes a zeroed array of the size ToBytes indexes; a non-null
                // array is kept as passed, so a shorter one throws in ToBytes and extra elements
                // are ignored.
                this.ApproachDistance = approachDistance ?? new byte[2];
                this.ErslStatusBits = erslStatusBits;
                this.ParamDataIdx = paramDataIdx;
                this.ParamData = paramData ?? new byte[4];
                this.DataChecksum = dataChecksum;
                this.MsgChecksum = msgChecksum;
            }

            /// <summary>
            /// Returns 21 bytes when checksums are included and 19 without; the shorter result is
            /// exactly the first 19 bytes of the longer.
            /// </summary>
            public byte[] ToBytes(bool includeChecksums = true)
            {
                // Order MUST match the MAG struct
                var list = new List<byte>
        {
            StartByte,
            Length,
            EncryptionKey,
            IDByte,
            RoadSpeedUnits,
            CurrentRoadSpeed,
            GoverningState,
            MSOValue,
            SpeedHoldState,
            RoadSpeedLimit,
            ApproachSpeed,
            ApproachDistance[0],
            ApproachDistance[1],
            ErslStatusBits,
            ParamDataIdx,
            ParamData[0],
            ParamData[1],
            ParamData[2],
            ParamData[3],
        };
                // The checksums are appended last, so leaving them out shifts no other offset.
                if (includeChecksums)
                {
                    list.Add(DataChecksum);
                    list.Add(MsgChecksum);
                }

                // Each call returns a new array.
                return list.ToArray();
            }

            /// <summary>Parse a 21-byte LCD/HMI Type0 outbound payload into a struct.</summary>
            public static VMS_HMI_Type0 FromBytes(byte[] bytes)
            {
                // Requires exactly 21 bytes, unlike the other FromBytes methods, which accept
                // longer buffers.
                if (bytes == null || bytes.Length != 21)
                    throw new ArgumentException("Invalid LcdHmiType0 message length (expected 21 bytes).");

                // Starts from the default constructor, but every field is overwritten below, so no
                // default value survives parsing.
                var m = new VMS_HMI_Type0();
                m.StartByte = bytes[0];  // 0xFE per MAG
                m.Length = bytes[1];  // 15   per MAG
                m.EncryptionKey = bytes[2];  // MAG uses 0x3F on.
                m.IDByte = bytes[3];  // 0x13 (LS_LCD_MSGID_HMI_TYPE_0_OUTBOUND)

                m.RoadSpeedUnits = bytes[4];  // VMSM_ROAD_SPEED_UNITS_KPH / MPH
                m.CurrentRoadSpeed = bytes[5];  // vm gets 0 or keeps it as is
                m.GoverningState = bytes[6];  // OFF / ACTIVE / NOT ISSUED, NEVER SEEN ON VM
                m.MSOValue = bytes[7];  // VMSM_TYPE0_MSO_VALUE_CLEAR / SET
                m.SpeedHoldState = bytes[8];  // OFF / ON, never seen vm
                m.RoadSpeedLimit = bytes[9];  // vm will about 94, but on vm terminal 121  
                m.ApproachSpeed = bytes[10]; // vm will about 94 but on vm terminal 121
                // Copied into a new array with the low byte at offset 11 and the high byte at 12;
                // bytes 0x10 and 0x01 mean 16 + 256 × 1 = 272.
                m.ApproachDistance = new byte[] { bytes[11], bytes[12] };
                m.ErslStatusBits = bytes[13]; // bit7 = ERSL display on on vm
                m.ParamDataIdx = bytes[14];  // 0x00 for LCD HMI Type0
                // A new four-byte array is taken from offsets 15-18, so the result shares no
                // storage with bytes.
                m.ParamData = new byte[] { bytes[15], bytes[16], bytes[17], bytes[18] };
                m.DataChecksum = bytes[19];
                m.MsgChecksum = bytes[20];

                return m;
            }
        }

        public partial class VMS_HMI_Type1 : VMSMPreambleConfig
        {
            /// <summary>
            /// Adds a message ID and two 21-element arrays to the base fields; the parameterless
            /// constructor leaves every byte zero, with the base arrays at sizes 2 and 4.
            /// </summary>
            public byte MsgID;
            public byte[] DataLSB = new byte[21];
            public byte[] DataMSB = new byte[21];
            public VMS_HMI_Type1()
            {
            }
        }

        #endregion
    }
}
