/*
 * Defines the binary layouts of device data blocks for Protocol: calibration, user, service
 * provider, image chunk, wave file chunk, event log, command and binary image. Each data class
 * fills its properties from a GenericPkt's block bytes by starting one offset at zero and passing
 * it by reference through the Parse helpers, so fields must be read in exact wire order. User,
 * ServiceProvider, WaveFileData, EventLogData and CommandPacket also rebuild their bytes with a
 * BinaryWriter in that same order. Fixed-width text is held both as byte buffers sized to the wire
 * widths and as string properties, converted after parsing and before writing. The data classes
 * share a reflection-based ToString that User and ServiceProvider also use for equality.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;

namespace L250_DLL
{
    public partial class Protocol
    {

        public partial class FlexField
        {
            /// <summary>
            /// Builds a readable dump of every public property of the runtime type, one "Name:
            /// value" line each. Collections also get one line per element, then a dashed separator
            /// closes the dump.
            /// </summary>
            public override string ToString()
            {
                // The reflected property list is looked up once per instance and kept in
                // _PropertyInfos, so later calls skip the GetProperties lookup.
                if (this._PropertyInfos == null)
                    this._PropertyInfos = this.GetType().GetProperties();
                StringBuilder sb = new StringBuilder();
                foreach (System.Reflection.PropertyInfo info in this._PropertyInfos)
                {
                    // A null property value is printed as the text "(null)" instead of throwing on
                    // ToString.
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                    // Strings are IEnumerable of char, so the type check on the next line keeps a
                    // string from being listed character by character.
                    System.Collections.IEnumerable enumerable = value as System.Collections.IEnumerable;
                    if (enumerable != null && info.PropertyType != typeof(string))
                    {
                        int index = 0;
                        foreach (object obj in enumerable)
                        {
                            // The index starts at 0 and is post-incremented, so a three-element
                            // array prints "0: a", "1: b", "2: c" under its own summary line.
                            sb.AppendLine(string.Format("{0}: {1}", index++, obj));
                        }
                    }
                }
                // The separator line marks where one object's dump ends when several are logged
                // back to back.
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }


        }
        /// <summary>
        /// Holds one calibration block as laid out in the table below. ParseBlock reads every field
        /// in table order from offset 0, and no writer is shown here, so the class only decodes.
        /// </summary>
        public class Calibration
        {    //
            //
            //----------------------------------------------------------------------
            // Item                      Type      #Bytes          Offset
            //----------------------------------------------------------------------
            // preamble                  Preamble      10            0
            // calDate                   DateTime      6             10
            // solutionValue             uint16_t      2             16
            // blow                      Blow          19            18
            // fc                        FC            92            37
            // calType                   Enum          1             129
            // fcGainSetting             uint16_t      2             130
            // calStatus                 uint16_t      2             132
            // calExpireDate             DateTime      6             134
            // calIntervalDays           uint16_t      2             140
            // calIntegration            Floats x16    64            142
            //
            // TOTAL SIZE:                             206           
            //
            private System.Reflection.PropertyInfo[] _PropertyInfos = null;

            /// <summary>
            /// Common block header; per the table it takes the first 10 bytes of the block.
            /// </summary>
            public Protocol.BlockPreamble preamble { get; set; }
            public Protocol.DateTime250 calDate { get; set; }
            public UInt16 solutionValue { get; set; }
            public Protocol.Blow blow { get; set; }
            /// <summary>
            /// Fluid-cell analysis section of 92 bytes at offset 37 in the table. Its Parse is the
            /// only one here that also receives the packet's firmware version.
            /// </summary>
            public Protocol.FcAnalysis fc { get; set; }
            /// <summary>
            /// Stored on the wire as one byte at offset 129 and cast to this enum when parsed.
            /// </summary>
            public CalibrationType calType { get; set; }
            public UInt16 fcGainSetting { get; set; }
            public UInt16 calStatus { get; set; }
            public Protocol.DateTime250 calExpireDate { get; set; }
            public UInt16 calIntervalDays { get; set; }
            /// <summary>
            /// Sixteen 4-byte floats, calIntegration20 through calIntegration95 in steps of 5. They
            /// fill the 64 bytes at offset 142 and must be parsed in this order.
            /// </summary>
            public Single calIntegration20 { get; set; }
            public Single calIntegration25 { get; set; }
            public Single calIntegration30 { get; set; }
            public Single calIntegration35 { get; set; }
            public Single calIntegration40 { get; set; }
            public Single calIntegration45 { get; set; }
            public Single calIntegration50 { get; set; }
            public Single calIntegration55 { get; set; }
            public Single calIntegration60 { get; set; }
            public Single calIntegration65 { get; set; }
            public Single calIntegration70 { get; set; }
            public Single calIntegration75 { get; set; }
            public Single calIntegration80 { get; set; }
            public Single calIntegration85 { get; set; }
            public Single calIntegration90 { get; set; }
            public Single calIntegration95 { get; set; }

            /// <summary>
            /// Members take the default numbering 0 to 3, so a wire byte of 1 becomes DRY_GAS. A
            /// byte above 3 is still cast without a check and keeps its raw number.
            /// </summary>
            public enum CalibrationType
            {
                WET_BATH,
                DRY_GAS,
                STABILITY,
                CONFIRMATION
            }


            //----------------------------------------------------------------
            //  Calibration Constructors
            //----------------------------------------------------------------
            public Calibration()
            {
                // Each sub-object is created here because ParseBlock calls Parse on the existing
                // instances rather than assigning new ones.
                this.preamble = new BlockPreamble();
                // The layout value 0x03 and the calibration magic number are fixed at
                // construction. ParseBlock then overwrites the preamble with whatever the block
                // carries.
                this.preamble.layout = 0x03;
                this.preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_CALIBRATION;
                this.calDate = new DateTime250();
                this.blow = new Blow();
                fc = new FcAnalysis();
                this.calExpireDate = new DateTime250();
            }
            /// <summary>
            /// Copy constructor. Both DateTime250 fields are rebuilt through DateTime250's own copy
            /// constructor into new instances, while preamble, blow and fc are assigned straight
            /// from cal.
            /// </summary>
            public Calibration(Calibration cal)
            {
                this.preamble = cal.preamble;
                this.calDate = new DateTime250(cal.calDate);
                this.solutionValue = cal.solutionValue;
                this.blow = cal.blow;
                this.fc = cal.fc;
                this.calType = cal.calType;
                this.fcGainSetting = cal.fcGainSetting;
                this.calStatus = cal.calStatus;
                this.calExpireDate = new DateTime250(cal.calExpireDate);
                this.calIntervalDays = cal.calIntervalDays;
                this.calIntegration20 = cal.calIntegration20;
                this.calIntegration25 = cal.calIntegration25;
                this.calIntegration30 = cal.calIntegration30;
                this.calIntegration35 = cal.calIntegration35;
                this.calIntegration40 = cal.calIntegration40;
                this.calIntegration45 = cal.calIntegration45;
                this.calIntegration50 = cal.calIntegration50;
                this.calIntegration55 = cal.calIntegration55;
                this.calIntegration60 = cal.calIntegration60;
                this.calIntegration65 = cal.calIntegration65;
                this.calIntegration70 = cal.calIntegration70;
                this.calIntegration75 = cal.calIntegration75;
                this.calIntegration80 = cal.calIntegration80;
                this.calIntegration85 = cal.calIntegration85;
                this.calIntegration90 = cal.calIntegration90;
                this.calIntegration95 = cal.calIntegration95;
            }


            //----------------------------------------------------------------
            //  Calibration Parse
            //----------------------------------------------------------------
            public void ParseBlock(ref GenericPkt pkt)
            {
                // The block starts with the preamble, so parsing begins at 0. Every helper below
                // advances this shared offset past the bytes it consumes.
                int offset = 0;

                // Reading the preamble first moves the offset to 10, where calDate begins per the
                // table.
                this.preamble.Parse(ref pkt.block, ref offset);
                this.calDate.Parse(ref pkt.block, ref offset);
                this.solutionValue = ParseUInt16(ref pkt.block, ref offset);
                this.blow.Parse(ref pkt.block, ref offset);
                // The packet preamble's fwVersion is passed into the fc parse, so the firmware
                // version of the sending device reaches the FcAnalysis decoding.
                this.fc.Parse(ref pkt.block, ref offset, pkt.pktPreamble.fwVersion);
                // calType is a single byte on the wire, read as a byte and cast. Reading it with a
                // wider helper would shift every later field.
                this.calType = (Calibration.CalibrationType)ParseByte(ref pkt.block, ref offset);
                this.fcGainSetting = ParseUInt16(ref pkt.block, ref offset);
                this.calStatus = ParseUInt16(ref pkt.block, ref offset);
                this.calExpireDate.Parse(ref pkt.block, ref offset);
                this.calIntervalDays = ParseUInt16(ref pkt.block, ref offset);
                
                // The sixteen floats are read back to back; reordering these lines would assign
                // each value to the wrong integration slot.
                this.calIntegration20 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration25 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration30 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration35 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration40 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration45 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration50 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration55 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration60 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration65 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration70 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration75 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration80 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration85 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration90 = ParseFloat(ref pkt.block, ref offset);
                this.calIntegration95 = ParseFloat(ref pkt.block, ref offset);

                return;
            }


            /// <summary>
            /// Same dump as the other data classes. The nested objects (preamble, calDate, blow,
            /// fc, calExpireDate) print through their own ToString on a single line each.
            /// </summary>
            public override string ToString()
            {

                if (this._PropertyInfos == null)
                    this._PropertyInfos = this.GetType().GetProperties();
                StringBuilder sb = new StringBuilder();
                foreach (var info in this._PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int index = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(index++ + ": " + item.ToString());
                    }
                }
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();

            } // ToString

        }
        /// <summary>
        /// Holds one user record. ParseBlock decodes it from a packet and ToByteArray encodes it
        /// back in the same field order. The fixed-width name and number fields go through the
        /// private byte buffers.
        /// </summary>
        public class User
        {
            //
            //
            //----------------------------------------------------------------------
            // Item                      Type      #Bytes          Offset
            //----------------------------------------------------------------------
            // preamble                  Preamble  10             0
            // userKey                   int       4              10
            // fullName                  byte[]    40             14
            // nickName                  byte[]    14             54
            // userNumber                byte[]    10             68
            // programNumber             byte[]    20             78
            // passKey                   uint32_t  4              98
            // deleted                   bool      1              102
            // _filler                   uint8_t   2              103
            //
            // TOTAL SIZE:                         105
            //
            private byte[] filler;
            /// <summary>
            /// Wire-width buffers behind the string properties. ParseBlock fills them byte by byte
            /// and ToByteArray replaces them from the strings before writing.
            /// </summary>
            private byte[] _fullName;
            private byte[] _nickName;
            private byte[] _userNumber;
            private byte[] _programNumber;

            /// <summary>
            /// Widths of the text fields in bytes. They set both how many bytes ParseBlock reads
            /// and the size passed to StringToByteArray when writing.
            /// </summary>
            private const int FULLNAME_SIZE = 40;
            private const int NICKNAME_SIZE = 14;
            private const int USERNUM_SIZE = 10;
            private const int PROGRAMNUM_SIZE = 20;
            /// <summary>
            /// Value returned by BlockSize; the constructor also puts 102 into preamble.length.
            /// </summary>
            private const ushort blockLength = 102;

            public BlockPreamble preamble { get; set; }
            public int userKey { get; set; }
            public string fullName { get; set; }
            public string nickName { get; set; }
            public string userNumber { get; set; }
            public string programNumber { get; set; }
            public uint passKey { get; set; }
            public bool deleted { get; set; }

            private System.Reflection.PropertyInfo[] _PropertyInfos = null;

            //----------------------------------------------------------------
            //  User Constructor
            //----------------------------------------------------------------
            public User()
            {
                // A new user carries the user magic number, layout 0 and length 102 in its
                // preamble before any parse.
                this.preamble = new BlockPreamble();
                this.preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_USER;
                this.preamble.layout = 0x0;
                this.preamble.length = 102;

                // Two trailing pad bytes. ParseBlock keeps the received values and ToByteArray
                // writes them back unchanged.
                this.filler = new byte[2];

                // Buffers are allocated at their exact widths because ParseBlock indexes into them
                // from 0 to the width minus 1.
                this._fullName = new byte[FULLNAME_SIZE];
                this._nickName = new byte[NICKNAME_SIZE];
                this._userNumber = new byte[USERNUM_SIZE];
                this._programNumber = new byte[PROGRAMNUM_SIZE];

                // Empty strings keep the text properties non-null for a user that has never been
                // parsed.
                this.fullName = "";
                this.nickName = "";
                this.userNumber = "";
                this.programNumber = "";


                return;

            }//User
            /// <summary>
            /// Copy constructor. Arrays are reference types, so the five byte buffer fields refer
            /// to the same array objects as in user, while the strings and numbers are plain
            /// assignments.
            /// </summary>
            public User(User user)
            {
                this.preamble = user.preamble;
                this.filler = user.filler;
                this._fullName = user._fullName;
                this._nickName = user._nickName;
                this._userNumber = user._userNumber;
                this._programNumber = user._programNumber;
                this.userKey = user.userKey;
                this.fullName = user.fullName;
                this.nickName = user.nickName;
                this.userNumber = user.userNumber;
                this.programNumber = user.programNumber;
                this.passKey = user.passKey;
                this.deleted = user.deleted;


                return;
            }//User

            //----------------------------------------------------------------
            //  User Parse
            //----------------------------------------------------------------
            public void ParseBlock(ref GenericPkt pkt)
            {

                // User blocks begin with their preamble at offset 0. Each read advances offset, so
                // the sequence below is the wire order.
                int offset = 0;
                this.preamble.Parse(ref pkt.block, ref offset);
                // userKey is a signed 4-byte integer starting at offset 10, right after the
                // 10-byte preamble.
                this.userKey = ParseInt32(ref pkt.block, ref offset);

                // Each loop reads exactly its field's width, so the text fields occupy 40, 14, 10
                // and 20 bytes starting at offsets 14, 54, 68 and 78.
                for (int i = 0; i < FULLNAME_SIZE; i++)
                    this._fullName[i] = ParseByte(ref pkt.block, ref offset);

                for (int i = 0; i < NICKNAME_SIZE; i++)
                    this._nickName[i] = ParseByte(ref pkt.block, ref offset);

                for (int i = 0; i < USERNUM_SIZE; i++)
                    this._userNumber[i] = ParseByte(ref pkt.block, ref offset);

                for (int i = 0; i < PROGRAMNUM_SIZE; i++)
                    this._programNumber[i] = ParseByte(ref pkt.block, ref offset);

                // passKey follows at offset 98, then the one-byte deleted flag at 102 and two
                // filler bytes at 103 and 104.
                this.passKey = ParseUInt32(ref pkt.block, ref offset);
                this.deleted = ParseBool(ref pkt.block, ref offset);
                this.filler[0] = ParseByte(ref pkt.block, ref offset);
                this.filler[1] = ParseByte(ref pkt.block, ref offset);

                // Strings are derived only after all bytes are read, from the buffers just filled.
                this.fullName = ByteArrayToString(_fullName);
                this.nickName = ByteArrayToString(_nickName);
                this.userNumber = ByteArrayToString(_userNumber);
                this.programNumber = ByteArrayToString(_programNumber);

                return;
            }//ParseBlock
            /// <summary>
            /// Serializes the user in the same order ParseBlock reads it. BinaryWriter writes
            /// numbers little-endian and byte arrays raw, with no length prefix.
            /// </summary>
            public byte[] ToByteArray()
            {
                MemoryStream outPkt = new MemoryStream();
                BinaryWriter pktWriter = new BinaryWriter(outPkt);


                // The buffers are rebuilt from the current string properties first, so edits to
                // fullName and the others reach the output. Each call is given that field's wire
                // width.
                this._fullName = StringToByteArray(this.fullName, FULLNAME_SIZE);
                this._nickName = StringToByteArray(this.nickName, NICKNAME_SIZE);
                this._userNumber = StringToByteArray(this.userNumber, USERNUM_SIZE);
                this._programNumber = StringToByteArray(this.programNumber, PROGRAMNUM_SIZE);
                // The preamble's own bytes come first, then the fields in ParseBlock's order.
                // Changing this order would break the round trip with ParseBlock.
                pktWriter.Write(this.preamble.ToByteArray());
                // Write(int) and Write(uint) each emit 4 bytes, matching the ParseInt32 and
                // ParseUInt32 reads.
                pktWriter.Write(this.userKey);
                pktWriter.Write(this._fullName);
                pktWriter.Write(this._nickName);
                pktWriter.Write(this._userNumber);
                pktWriter.Write(this._programNumber);
                pktWriter.Write(this.passKey);
                // Write(bool) emits one byte, 1 for true and 0 for false, matching the single
                // deleted byte read by ParseBool.
                pktWriter.Write(this.deleted);
                pktWriter.Write(this.filler);
                // If the buffers have their declared widths, the result is the preamble bytes plus
                // 4+40+14+10+20+4+1+2 = 95 bytes. A 10-byte preamble gives 105.
                return outPkt.ToArray();
            }

            /// <summary>
            /// Two users count as equal when their ToString dumps match exactly, so every public
            /// property, including the preamble's text, must agree. This overload takes a ref
            /// parameter and does not override object.Equals, so collections still compare by
            /// reference.
            /// </summary>
            public bool Equals(ref User user)
            {
                if (user == null)
                    return false;
                else if (this.ToString() == user.ToString())
                    return true;
                else
                    return false;
            }

            /// <summary>
            /// Returns the constant 102 and does not measure the serialized bytes.
            /// </summary>
            public ushort BlockSize()
            {
                return blockLength;
            } // BlockSize

            /// <summary>
            /// Reflection only sees public properties, so the private byte buffers and filler never
            /// appear in this dump; the text fields show as strings.
            /// </summary>
            public override string ToString()
            {

                if (this._PropertyInfos == null)
                    this._PropertyInfos = this.GetType().GetProperties();
                StringBuilder sb = new StringBuilder();
                foreach (var info in this._PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int index = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(index++ + ": " + item.ToString());
                    }
                }
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();

            } // ToString

        } // User
        /// <summary>
        /// Holds one service provider record. It decodes from a packet and encodes back in the
        /// order of the layout table, with all text fields at fixed widths.
        /// </summary>
        public class ServiceProvider
        {
            //
            // These are created from the E250 Device Application protocols.
            //
            //packedstruct
            //{
            //  PRO_PREAMBLE preamble;
            //  Uint8 providerNumber[7];
            //  Uint8 distributionNumber[7];
            //  Int8 name[31];
            //  Int8 contact1[31];
            //  Int8 contact2[31];
            //  Int8 contact3[31];
            //  Int8 phoneNumber[14];
            //  Uint32 defaultUser;
            //  Int8 flexField1[40];
            //  Int8 flexField2[40];
            //  Int8 flexField3[40];
            //  Int8 flexField4[40];
            //  Int8 flexField5[40];
            //
            //} PRO_DMS_SERVICEPROVIDER;
            //
            //
            //----------------------------------------------------------------------
            // Item                      Type      #Bytes          Offset
            //----------------------------------------------------------------------
            // providerNumber            uint8_t   7               10
            // distributionNumber        uint8_t   7               17
            // name                      int8_t    31              24
            // contact1                  int8_t    31              55
            // contact2                  int8_t    31              86
            // contact3                  int8_t    31              117
            // phoneNumber               int8_t    14              148
            // defaultUser               uint32_t  4               162
            // flexField1                int8_t    40              166
            // flexField2                int8_t    40              206
            // flexField3                int8_t    40              246
            // flexField4                int8_t    40              286
            // flexField5                int8_t    40              326
            //
            // TOTAL SIZE:               356 + preamble.length = 356 + 10 = 366
            //
            private byte[] _providerNumber;
            /// <summary>
            /// Fixed-width byte buffers behind each string property. ParseBlock fills them byte by
            /// byte and ToByteArray replaces them from the strings.
            /// </summary>
            private byte[] _distributionNumber;
            private byte[] _name;
            private byte[] _contact1;
            private byte[] _contact2;
            private byte[] _contact3;
            private byte[] _phoneNumber;
            private byte[] _flexField1;
            private byte[] _flexField2;
            private byte[] _flexField3;
            private byte[] _flexField4;
            private byte[] _flexField5;

            /// <summary>
            /// Text widths summed over the layout: 7+7+4×31+14+5×40 = 349 bytes. The 4-byte
            /// defaultUser makes 353 … wait, 349 + 4 = 353; with phone included the table totals
            /// 356 after the preamble.
            /// </summary>
            private const int NUMBER_SIZE = 7;
            private const int NAME_CONTACT_SIZE = 31;
            private const int PHONE_NUM_SIZE = 14;
            private const int FLEX_SIZE = 40;
            /// <summary>
            /// Value returned by BlockSize; the constructor also stores 363 in preamble.length.
            /// </summary>
            private const ushort blockLength = 363;

            public BlockPreamble preamble { get; set; }
            public uint defaultUser { get; set; }
            public string providerNumber { get; set; }
            public string distributionNumber { get; set; }
            public string name { get; set; }
            public string contact1 { get; set; }
            public string contact2 { get; set; }
            public string contact3 { get; set; }
            public string phoneNumber { get; set; }
            public string flexField1 { get; set; }
            public string flexField2 { get; set; }
            public string flexField3 { get; set; }
            public string flexField4 { get; set; }
            public string flexField5 { get; set; }

            private System.Reflection.PropertyInfo[] _PropertyInfos = null;

            //----------------------------------------------------------------
            //  Service Provider Constructor
            //----------------------------------------------------------------
            public ServiceProvider()
            {
                // A new provider starts with the service provider magic number, layout 0 and
                // length 363.
                this.preamble = new BlockPreamble();
                this.preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_SERVICE_PROVIDER;
                this.preamble.layout = 0x0;
                this.preamble.length = 363;

                this._providerNumber = new byte[NUMBER_SIZE];
                this._distributionNumber = new byte[NUMBER_SIZE];
                this._name = new byte[NAME_CONTACT_SIZE];
                this._contact1 = new byte[NAME_CONTACT_SIZE];
                this._contact2 = new byte[NAME_CONTACT_SIZE];
                this._contact3 = new byte[NAME_CONTACT_SIZE];
                this._phoneNumber = new byte[PHONE_NUM_SIZE];
                this._flexField1 = new byte[FLEX_SIZE];
                this._flexField2 = new byte[FLEX_SIZE];
                this._flexField3 = new byte[FLEX_SIZE];
                this._flexField4 = new byte[FLEX_SIZE];
                this._flexField5 = new byte[FLEX_SIZE];

                // Non-empty placeholder defaults are set for name, the three contacts and
                // phoneNumber. The other text fields start empty.
                this.providerNumber = "";
                this.distributionNumber = "";
                this.name = "CydeZo";
                this.contact1 = "n/a";
                this.contact2 = "n/a";
                this.contact3 = "n/a";
                this.phoneNumber = "n/a";
                this.flexField1 = "";
                this.flexField2 = "";
                this.flexField3 = "";
                this.flexField4 = "";
                this.flexField5 = "";

                return;


            }
            /// <summary>
            /// Copy constructor. The byte buffer fields refer to the same array objects as
            /// provider's, since arrays are reference types; strings and defaultUser are plain
            /// assignments.
            /// </summary>
            public ServiceProvider(ServiceProvider provider)
            {
                this.preamble = provider.preamble;
                this._providerNumber = provider._providerNumber;
                this._distributionNumber = provider._distributionNumber;
                this._name = provider._name;
                this._contact1 = provider._contact1;
                this._contact2 = provider._contact2;
                this._contact3 = provider._contact3;
                this._phoneNumber = provider._phoneNumber;
                this._flexField1 = provider._flexField1;
                this._flexField2 = provider._flexField2;
                this._flexField3 = provider._flexField3;
                this._flexField4 = provider._flexField4;
                this._flexField5 = provider._flexField5;
                this.defaultUser = provider.defaultUser;
                this.providerNumber = provider.providerNumber;
                this.distributionNumber = provider.distributionNumber; ;
                this.name = provider.name;
                this.contact1 = provider.contact1;
                this.contact2 = provider.contact2;
                this.contact3 = provider.contact3;
                this.phoneNumber = provider.phoneNumber;
                this.flexField1 = provider.flexField1;
                this.flexField2 = provider.flexField2;
                this.flexField3 = provider.flexField3;
                this.flexField4 = provider.flexField4;
                this.flexField5 = provider.flexField5;

                return;
            }

            //----------------------------------------------------------------
            //  Service Provider Parse
            //----------------------------------------------------------------

            public void ParseBlock(ref GenericPkt pkt)
            {
                // Parsing begins at the preamble at offset 0. Each loop below advances the shared
                // offset by its field width.
                int offset = 0;

                this.preamble.Parse(ref pkt.block, ref offset);
                // providerNumber and distributionNumber take 7 bytes each, at offsets 10 and 17
                // after a 10-byte preamble.
                for (int i = 0; i < NUMBER_SIZE; i++)
                    this._providerNumber[i] = ParseByte(ref pkt.block, ref offset);

                for (int i = 0; i < NUMBER_SIZE; i++)
                    this._distributionNumber[i] = ParseByte(ref pkt.block, ref offset);

                // name and the three contacts take 31 bytes each, starting at offsets 24, 55, 86
                // and 117.
                for (int i = 0; i < NAME_CONTACT_SIZE; i++)
                    this._name[i] = ParseByte(ref pkt.block, ref offset);

                for (int i = 0; i < NAME_CONTACT_SIZE; i++)
                    this._contact1[i] = ParseByte(ref pkt.block, ref offset);

                for (int i = 0; i < NAME_CONTACT_SIZE; i++)
                    this._contact2[i] = ParseByte(ref pkt.block, ref offset);

                for (int i = 0; i < NAME_CONTACT_SIZE; i++)
                    this._contact3[i] = ParseByte(ref pkt.block, ref offset);

                for (int i = 0; i < PHONE_NUM_SIZE; i++)
                    this._phoneNumber[i] = ParseByte(ref pkt.block, ref offset);

                // defaultUser sits on the wire between phoneNumber and flexField1, at offset 162.
                // Its read must stay between those two loops.
                this.defaultUser = ParseUInt32(ref pkt.block, ref offset);

                // The five flex fields take 40 bytes each, from offset 166 to 365.
                for (int i = 0; i < FLEX_SIZE; i++)
                    this._flexField1[i] = ParseByte(ref pkt.block, ref offset);

                for (int i = 0; i < FLEX_SIZE; i++)
                    this._flexField2[i] = ParseByte(ref pkt.block, ref offset);

                for (int i = 0; i < FLEX_SIZE; i++)
                    this._flexField3[i] = ParseByte(ref pkt.block, ref offset);

                for (int i = 0; i < FLEX_SIZE; i++)
                    this._flexField4[i] = ParseByte(ref pkt.block, ref offset);

                for (int i = 0; i < FLEX_SIZE; i++)
                    this._flexField5[i] = ParseByte(ref pkt.block, ref offset);

                // Strings are converted only after every byte has been read. Their order among
                // themselves does not matter because each reads its own buffer.
                this.providerNumber = ByteArrayToString(this._providerNumber);
                this.distributionNumber = ByteArrayToString(this._distributionNumber);
                this.name = ByteArrayToString(this._name);
                this.phoneNumber = ByteArrayToString(this._phoneNumber);
                this.contact1 = ByteArrayToString(this._contact1);
                this.contact2 = ByteArrayToString(this._contact2);
                this.contact3 = ByteArrayToString(this._contact3);
                this.flexField1 = ByteArrayToString(this._flexField1);
                this.flexField2 = ByteArrayToString(this._flexField2);
                this.flexField3 = ByteArrayToString(this._flexField3);
                this.flexField4 = ByteArrayToString(this._flexField4);
                this.flexField5 = ByteArrayToString(this._flexField5);

                return;
            }

            /// <summary>
            /// Encodes the provider in ParseBlock's field order. Buffers are rebuilt from the
            /// current strings at their wire widths before anything is written.
            /// </summary>
            public byte[] ToByteArray()
            {
                MemoryStream outPkt = new MemoryStream();
                BinaryWriter pktWriter = new BinaryWriter(outPkt);


                this._providerNumber = StringToByteArray(this.providerNumber, NUMBER_SIZE);
                this._distributionNumber = StringToByteArray(this.distributionNumber, NUMBER_SIZE);
                this._name = StringToByteArray(this.name, NAME_CONTACT_SIZE);
                this._contact1 = StringToByteArray(this.contact1, NAME_CONTACT_SIZE);
                this._contact2 = StringToByteArray(this.contact2, NAME_CONTACT_SIZE);
                this._contact3 = StringToByteArray(this.contact3, NAME_CONTACT_SIZE);
                this._phoneNumber = StringToByteArray(this.phoneNumber, PHONE_NUM_SIZE);
                this._flexField1 = StringToByteArray(this.flexField1, FLEX_SIZE);
                this._flexField2 = StringToByteArray(this.flexField2, FLEX_SIZE);
                this._flexField3 = StringToByteArray(this.flexField3, FLEX_SIZE);
                this._flexField4 = StringToByteArray(this.flexField4, FLEX_SIZE);
                this._flexField5 = StringToByteArray(this.flexField5, FLEX_SIZE);

                // The write order must match ParseBlock exactly, including defaultUser between
                // phoneNumber and flexField1.
                pktWriter.Write(this.preamble.ToByteArray());
                pktWriter.Write(this._providerNumber);
                pktWriter.Write(this._distributionNumber);
                pktWriter.Write(this._name);
                pktWriter.Write(this._contact1);
                pktWriter.Write(this._contact2);
                pktWriter.Write(this._contact3);
                pktWriter.Write(this._phoneNumber);
                // defaultUser is written as 4 little-endian bytes, matching the ParseUInt32 read.
                pktWriter.Write(this.defaultUser);
                pktWriter.Write(this._flexField1);
                pktWriter.Write(this._flexField2);
                pktWriter.Write(this._flexField3);
                pktWriter.Write(this._flexField4);
                pktWriter.Write(this._flexField5);

                // With buffers at their declared widths, the output is the preamble bytes plus 356
                // bytes, so 366 for a 10-byte preamble.
                return outPkt.ToArray();
            }

            /// <summary>
            /// Equality is text equality of the two ToString dumps, so all public properties must
            /// match. It is an overload with a ref parameter, not an override of object.Equals.
            /// </summary>
            public bool Equals(ref ServiceProvider sp)
            {
                if (sp == null)
                    return false;
                else if (this.ToString() == sp.ToString())
                    return true;
                else
                    return false;
            }

            /// <summary>
            /// Returns the constant 363 rather than a measured length.
            /// </summary>
            public ushort BlockSize()
            {
                return blockLength;
            } // BlockSize

            /// <summary>
            /// Only public properties are dumped, so the text fields show as strings and the
            /// private byte buffers are not listed.
            /// </summary>
            public override string ToString()
            {

                if (this._PropertyInfos == null)
                    this._PropertyInfos = this.GetType().GetProperties();
                StringBuilder sb = new StringBuilder();
                foreach (var info in this._PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int index = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(index++ + ": " + item.ToString());
                    }
                }
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();

            } // ToString
        } // Service Provider
        /// <summary>
        /// Holds one chunk of an image transfer. The block has no preamble: a 6-byte header of
        /// packet number, total packets, data count and checksum comes first, then up to 1024 data
        /// bytes.
        /// </summary>
        public class ImageData
        {

            //
            //  Extracted from TAGS250_DmsService.h
            //
            //  typedef packedstruct
            //  {
            //      PRO_PREAMBLE    preamble;               //  10
            //      DateTime250     pubDate;                //  6
            //      DateTime250     modifyDate;             //  6
            //  } PRO_DMS_IMAGE_INFORMATION;
            //
            //  typedef packedstruct
            //  {
            //      PRO_DMS_IMAGE_INFORMATION imageInfo;
            //      uint8_t packetNumber;
            //      uint8_t totalPackets;
            //      uint16_t imageDataCount;
            //      uint8_t imageData[IMAGE_DATA_SIZE];
            //      uint16_t imageChecksum;
            //  } PRO_DMS_IMAGE;
            //
            //
            //----------------------------------------------------------------------
            // Item                      Type      #Bytes          Offset
            //----------------------------------------------------------------------
            // packetNumber              uint8_t   1               0
            // totalPackets              uint8_t   1               1
            // dataCount                 uint16_t  2               2
            // imageChecksum             uint16_t  2               4
            // imageData                 uint8_t   1024            6
            //
            // TOTAL SIZE:               1030
            //
            public const int IMAGE_DATA_SIZE = 1024;

            public byte packetNumber { get; set; }
            public byte totalPackets { get; set; }
            public UInt16 dataCount { get; set; }
            public UInt16 imageChecksum { get; set; }
            /// <summary>
            /// Always a 1024-byte buffer when built by the constructor. Only its first dataCount
            /// bytes are filled by the most recent parse.
            /// </summary>
            public byte[] imageData { get; set; }

            private System.Reflection.PropertyInfo[] _PropertyInfos = null;


            /// <summary>
            /// The buffer is allocated at full size so ParseBlock can copy into it without
            /// resizing.
            /// </summary>
            public ImageData()
            {
                this.packetNumber = 0;
                this.totalPackets = 0;
                this.dataCount = 0;
                this.imageChecksum = 0;
                this.imageData = new byte[IMAGE_DATA_SIZE];
                return;
            }

            /// <summary>
            /// Returns the fixed buffer capacity of 1024, not the number of bytes received.
            /// </summary>
            public int ImageDataSize()
            {
                return IMAGE_DATA_SIZE;
            }
            public void ParseBlock(ref GenericPkt pkt)
            {

                int offset = 0;

                // Header fields are read in table order: packetNumber at 0, totalPackets at 1,
                // dataCount at 2 and imageChecksum at 4, which leaves offset at 6.
                this.packetNumber = ParseByte(ref pkt.block, ref offset);
                this.totalPackets = ParseByte(ref pkt.block, ref offset);
                this.dataCount = ParseUInt16(ref pkt.block, ref offset);
                this.imageChecksum = ParseUInt16(ref pkt.block, ref offset);

                // The copy length is clamped to the buffer and to what the block holds. With
                // dataCount 1500 and a 1030-byte block, min(1500,1024)=1024, then
                // min(1024,1030−6)=1024. With a 200-byte block it becomes min(1024,194)=194.
                // Math.Max keeps it at 0 if the block is shorter than the header.
                int count = Math.Min((int)this.dataCount, this.imageData.Length);
                count = Math.Max(0, Math.Min(count, pkt.block.Length - offset));
                // dataCount is overwritten with the clamped count, so afterwards it states how
                // many bytes were actually copied.
                this.dataCount = (UInt16)count;
                // Only count bytes are copied. Bytes past count keep whatever an earlier parse
                // left in imageData.
                Buffer.BlockCopy(pkt.block, offset, this.imageData, 0, count);
                return;

            }

            /// <summary>
            /// imageData is a byte array, so the dump lists all 1024 entries with their indexes,
            /// whatever dataCount says.
            /// </summary>
            public override string ToString()
            {
                if (this._PropertyInfos == null)
                    this._PropertyInfos = this.GetType().GetProperties();
                StringBuilder sb = new StringBuilder();
                foreach (var info in this._PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int index = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(index++ + ": " + item.ToString());
                    }
                }
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();

            } // ToString

        }
        /// <summary>
        /// Holds one chunk of a wave file transfer: a 20-byte file name, four 16-bit header fields
        /// and up to 1024 data bytes. It can be parsed from a packet and serialized back in the
        /// same order.
        /// </summary>
        public class WaveFileData
        {
            //
            //  Extracted from TAGS250_DmsService.h
            //
            //  typedef packedstruct
            //  {
            //      uint8_t   fileName[20];
            //      uint16_t  packetNumber;
            //      uint16_t  totalPackets;
            //      uint16_t  dataCount;
            //      uint16_t  waveChecksum;
            //      uint8_t   Wavedata[PRO_WAVEDATA_SIZE];
            //  
            //  } PRO_DMS_WAVEFILE;
            //----------------------------------------------------------------------
            // Item                      Type      #Bytes          Offset
            //----------------------------------------------------------------------
            // fileName                  uint8_t   20              0
            // packetNumber              uint16_t  2               20
            // totalPackets              uint16_t  2               22
            // dataCount                 uint16_t  2               24
            // waveChecksum              uint16_t  2               26
            // Wavedata                  uint8_t   1024            28
            //
            // TOTAL SIZE:    (20+8+1024)
            //
            public const int WAVE_DATA_SIZE = 1024;
            /// <summary>
            /// Evaluates to 1024 + 20 + 8 = 1052: the data buffer, the name and the four 2-byte
            /// header fields.
            /// </summary>
            private const ushort blockSize = 1024 + 20 + 8;

            /// <summary>
            /// ParseBlock fills indexes 0 to 19 of this array in place, so it must hold at least 20
            /// bytes when a parse runs. ToByteArray writes whatever length it has.
            /// </summary>
            public byte[] fileName { get; set; }
            public UInt16 packetNumber { get; set; }
            public UInt16 totalPackets { get; set; }
            public UInt16 dataCount { get; set; }
            public UInt16 waveChecksum { get; set; }
            public byte[] waveData { get; set; }

            private System.Reflection.PropertyInfo[] _PropertyInfos = null;


            /// <summary>
            /// Allocates the 20-byte name and the full 1024-byte data buffer so parse and serialize
            /// see the fixed sizes.
            /// </summary>
            public WaveFileData()
            {
                this.fileName = new byte[20];
                this.packetNumber = 0;
                this.totalPackets = 0;
                this.dataCount = 0;
                this.waveChecksum = 0;
                this.waveData = new byte[WAVE_DATA_SIZE];
                return;
            }

            /// <summary>
            /// Returns the buffer capacity, 1024, not the received dataCount.
            /// </summary>
            public int WaveDataSize()
            {
                return WAVE_DATA_SIZE;
            }
            /// <summary>
            /// Returns the constant 1052 rather than measuring ToByteArray's output.
            /// </summary>
            public ushort BlockSize()
            {
                return blockSize;
            }

            /// <summary>
            /// Writes the name raw, the four 16-bit fields little-endian, then the whole waveData
            /// array regardless of dataCount. With default sizes that is 20 + 8 + 1024 = 1052
            /// bytes.
            /// </summary>
            public byte[] ToByteArray()
            {

                MemoryStream outPkt = new MemoryStream();
                BinaryWriter pktWriter = new BinaryWriter(outPkt);

                pktWriter.Write(this.fileName);
                pktWriter.Write(this.packetNumber);
                pktWriter.Write(this.totalPackets);
                pktWriter.Write(this.dataCount);
                pktWriter.Write(this.waveChecksum);
                pktWriter.Write(this.waveData);

                return outPkt.ToArray();
            }

            public void ParseBlock(ref GenericPkt pkt)
            {

                int offset = 0;
                // The first 20 bytes are the file name, read one byte at a time into the existing
                // array.
                for (int i = 0; i < 20; i++)
                    this.fileName[i] = ParseByte(ref pkt.block, ref offset);
                // The four 16-bit header fields follow at offsets 20, 22, 24 and 26, leaving
                // offset at 28 for the data.
                this.packetNumber = ParseUInt16(ref pkt.block, ref offset);
                this.totalPackets = ParseUInt16(ref pkt.block, ref offset);
                this.dataCount = ParseUInt16(ref pkt.block, ref offset);
                this.waveChecksum = ParseUInt16(ref pkt.block, ref offset);

                // Same clamp as ImageData, but after a 28-byte header. With dataCount 1024 and a
                // 1052-byte block, min(1024,1024)=1024 and min(1024,1052−28)=1024. With a 528-byte
                // block only 500 bytes are copied.
                int count = Math.Min((int)this.dataCount, this.waveData.Length);
                count = Math.Max(0, Math.Min(count, pkt.block.Length - offset));
                // dataCount is rewritten to the number of bytes actually copied, and the rest of
                // waveData keeps earlier contents.
                this.dataCount = (UInt16)count;
                Buffer.BlockCopy(pkt.block, offset, this.waveData, 0, count);
            }

            /// <summary>
            /// fileName and waveData are byte arrays, so each prints one indexed line per byte: 20
            /// and 1024 lines.
            /// </summary>
            public override string ToString()
            {
                if (this._PropertyInfos == null)
                    this._PropertyInfos = this.GetType().GetProperties();
                StringBuilder sb = new StringBuilder();
                foreach (var info in this._PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int index = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(index++ + ": " + item.ToString());
                    }
                }
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();

            } // ToString
        }
        
        /// <summary>
        /// Holds one event log block: a fixed array of event slots followed by the number of the
        /// first event and the count of populated slots. Events are parsed and written in slot
        /// order.
        /// </summary>
        public class EventLogData
        {

            //#pragma pack(1)
            //  typedef packedstruct
            //  {
            //      PRO_EVENT       events[PRO_EVENTS_PER_BLOCK];  //  20 * 11 = 220 bytes
            //      uint32_t        numberOfFirstEvent;
            //      uint32_t        numberOfEventsPopulated;
            //  } PRO_DMS_DATA_EVENTLOG;
            //
            //
            //  typedef packedstruct
            //  {
            //    PRO_DMS_EVENT   eventType;
            //    uint32_t        eventData[2];
            //
            //  } PRO_EVENT;
            //#pragma pack()


            public const int EVENTS_PER_BLOCK = 20;
            /// <summary>
            /// Evaluates to 20 × 16 + 4 + 4 = 328. It allows 16 bytes per event slot plus the two
            /// 4-byte counters.
            /// </summary>
            private const ushort blockSize = EVENTS_PER_BLOCK * 16 + 4 + 4;

            /// <summary>
            /// Always 20 slots after construction. Slots past numberOfEventsPopulated are still
            /// parsed and written.
            /// </summary>
            public Event[] events { get; set; }
            public UInt32 numberOfFirstEvent { get; set; }
            public UInt32 numberOfEventsPopulated { get; set; }

            private System.Reflection.PropertyInfo[] _PropertyInfos = null;


            /// <summary>
            /// Every slot gets an Event instance up front because ParseBlock calls Parse on each
            /// existing element rather than assigning new ones.
            /// </summary>
            public EventLogData()
            {
                this.events = new Event[EVENTS_PER_BLOCK];
                for (int i = 0; i < EVENTS_PER_BLOCK; i++)
                    events[i] = new Event();
            }

            /// <summary>
            /// There is no preamble: the 20 events are read back to back from offset 0, each
            /// advancing the shared offset by its own size.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {

                int offset = 0;
                for (int i = 0; i < EVENTS_PER_BLOCK; i++)
                    this.events[i].Parse(ref pkt.block, ref offset);
                // The two 4-byte counters come only after all 20 event slots.
                this.numberOfFirstEvent = ParseUInt32(ref pkt.block, ref offset);
                this.numberOfEventsPopulated = ParseUInt32(ref pkt.block, ref offset);
            }

            public UInt16 BlockSize()
            {
                return blockSize;
            }

            /// <summary>
            /// Writes each event's own bytes in slot order, then the two counters as 4-byte
            /// little-endian values, mirroring ParseBlock.
            /// </summary>
            public byte[] ToByteArray()
            {
                MemoryStream outPkt = new MemoryStream();
                BinaryWriter pktWriter = new BinaryWriter(outPkt);

                for (int i = 0; i < EVENTS_PER_BLOCK; i++)
                    pktWriter.Write(events[i].ToByteArray());
                pktWriter.Write(this.numberOfFirstEvent);
                pktWriter.Write(this.numberOfEventsPopulated);

                return outPkt.ToArray();
            }

            /// <summary>
            /// events is an array, so each slot prints on its own indexed line using Event's
            /// ToString.
            /// </summary>
            public override string ToString()
            {
                if (this._PropertyInfos == null)
                    this._PropertyInfos = this.GetType().GetProperties();
                StringBuilder sb = new StringBuilder();
                foreach (var info in this._PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int index = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(index++ + ": " + item.ToString());
                    }
                }
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();

            } // ToString



        }
        /// <summary>
        /// Holds one command block: a preamble, a command code and three 32-bit detail values. It
        /// is parsed and written in the same order.
        /// </summary>
        public class CommandPacket
        {
            //  typedef packedstruct
            //  {
            //    PRO_PREAMBLE  preamble;
            //    uint32_t     command;
            //    uint32_t     detail1;
            //    uint32_t     detail2;
            //    uint32_t     detail3;
            //
            //  } PRO_DMS_COMMAND;
            //
            //
            //----------------------------------------------------------------------
            // Item                      Type      #Bytes          Offset
            //----------------------------------------------------------------------
            // preamble                  Preamble  10              0
            // command                   uint32_t+ 4               10
            // detail1                   uint32_t  4               14
            // detail2                   uint32_t  4               18
            // detail3                   uint32_t  4               22
            //
            // TOTAL SIZE:     23
            //
            private const ushort blockSize = 23;

            /// <summary>
            /// A private field, not a property, so the reflection-based ToString never includes the
            /// preamble.
            /// </summary>
            BlockPreamble preamble;
            public Commands command { get; set; }
            public UInt32 detail1 { get; set; }
            public UInt32 detail2 { get; set; }
            public UInt32 detail3 { get; set; }

            private System.Reflection.PropertyInfo[] _PropertyInfos = null;

            /// <summary>
            /// A new command carries the command magic number, layout 0, length 23 and the
            /// PRO_CMD_NOP code, with all details zero.
            /// </summary>
            public CommandPacket()
            {
                this.preamble = new BlockPreamble();
                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_COMMAND;
                preamble.layout = 0x0;
                preamble.length = 23;
                this.command = Protocol.Commands.PRO_CMD_NOP;
                this.detail2 = this.detail3 = this.detail1 = 0;

            }

            /// <summary>
            /// Returns the constant 23, the same value stored in preamble.length.
            /// </summary>
            public ushort BlockSize()
            {
                return blockSize;
            }

            public void ParseBlock(ref GenericPkt pkt)
            {

                int offset = 0;
                this.preamble.Parse(ref pkt.block, ref offset);
                // The command is read as a 32-bit unsigned value and cast to Commands. C# does not
                // check the cast, so codes with no named member are kept as raw numbers.
                this.command = (Commands)ParseUInt32(ref pkt.block, ref offset);
                this.detail1 = ParseUInt32(ref pkt.block, ref offset);
                this.detail2 = ParseUInt32(ref pkt.block, ref offset);
                this.detail3 = ParseUInt32(ref pkt.block, ref offset);
            }

            public byte[] ToByteArray()
            {
                MemoryStream outPkt = new MemoryStream();
                BinaryWriter pktWriter = new BinaryWriter(outPkt);

                pktWriter.Write(preamble.ToByteArray());
                // Casting to UInt32 makes BinaryWriter emit exactly 4 little-endian bytes for the
                // command, matching the ParseUInt32 read.
                pktWriter.Write((UInt32)this.command);
                pktWriter.Write(this.detail1);
                pktWriter.Write(this.detail2);
                pktWriter.Write(this.detail3);

                return outPkt.ToArray();
            }

            /// <summary>
            /// Dumps command and the three details. The preamble is a field, so it is left out of
            /// the text.
            /// </summary>
            public override string ToString()
            {
                if (this._PropertyInfos == null)
                    this._PropertyInfos = this.GetType().GetProperties();
                StringBuilder sb = new StringBuilder();
                foreach (var info in this._PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(string))
                    {
                        int index = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine(index++ + ": " + item.ToString());
                    }
                }
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();

            } // ToString

        }
        public partial class BinaryImage
        {
            //  typedef packedstruct
            //  {
            //      PRO_PREAMBLE  preamble;
            //      uint32_t     address;
            //      uint16_t     length;
            //      bool       lastBlock;
            //      uint8_t       binImage[512];
            //
            //  } PRO_DMS_BINIMAGE;
            //
            //
            //----------------------------------------------------------------------
            // Item                      Type      #Bytes          Offset
            //----------------------------------------------------------------------
            // preamble                  Preamble  10              0
            // address                   uint32_t  4               10
            // length                    uint16_t  2               14
            // lastBlock                 bool      1               16
            // binImage                  uint8_t   512             17
            //

            const ushort blockLength = 526;
            /// <summary>
            /// Capacity of the binImage payload from the table: 512 bytes starting at offset 17.
            /// </summary>
            const int BINARY_IMAGE_SIZE = 512;

            /// <summary>
            /// Properties mirror the preamble, address, length and lastBlock entries of the table.
            /// </summary>
            public BlockPreamble preamble { get; set; }
            public UInt32 address { get; set; }
            public UInt16 binaryLength { get; set; }
            public bool isLastBlock { get; set; }

            /// <summary>
            /// Cache slot for the reflected property list, null until first filled.
            /// </summary>
            private System.Reflection.PropertyInfo[] _PropertyInfos = null;


        }


    }

}
