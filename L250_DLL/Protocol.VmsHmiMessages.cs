/*
 * Converts four fixed-layout VMS_HMI message variants between field objects and raw byte arrays,
 * and supplies byte-level helpers for checksums, keyed byte shifting and packed 4-byte
 * configuration words. All four message types write and read the same 20-byte prefix at offsets
 * 0–19, ending with MsgID, and differ only in the payload that follows it. Each ToBytes and each
 * FromBytes handle that payload at fixed offsets. Encryptor changes a buffer in place and reads
 * one static 100-entry table shared by all callers. LCDHMIConfigParam and LCDHMIControlParam are
 * bit-level views over a 4-byte array, while sEEPROMConfigData and sLCDHMIConfig are
 * zero-initialised value holders.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace L250_DLL
{
    public partial class Protocol
    {
        #region VMS_HMI_Type1

        /// <summary>
        /// VMS_HMI Type 1 (64 bytes)
        /// </summary>
        public partial class VMS_HMI_Type1 : VMSMPreambleConfig
        {
            /// <summary>
            /// Copies each argument into its field, replacing null arrays with zero-filled arrays
            /// of the wire sizes (2, 4, 21 and 21 bytes) so ToBytes can index them. Non-null arrays
            /// are stored by reference, so a shorter one makes ToBytes throw, and later caller
            /// changes show up in the message.
            /// </summary>
            public VMS_HMI_Type1(
                byte startByte, byte length, byte encryptionKey, byte idByte,
                byte roadSpeedUnits, byte currentRoadSpeed, byte governingState, byte msoValue,
                byte speedHoldState, byte roadSpeedLimit, byte approachSpeed, byte[] approachDistance,
                byte erslStatusBits, byte paramDataIdx, byte[] paramData, byte msgID, byte[] dataLSB,
                byte[] dataMSB, byte dataChecksum, byte msgChecksum)
            {
                StartByte = startByte;
                Length = length;
                EncryptionKey = encryptionKey;
                IDByte = idByte;
                RoadSpeedUnits = roadSpeedUnits;
                CurrentRoadSpeed = currentRoadSpeed;
                GoverningState = governingState;
                MSOValue = msoValue;
                SpeedHoldState = speedHoldState;
                RoadSpeedLimit = roadSpeedLimit;
                ApproachSpeed = approachSpeed;
                ApproachDistance = approachDistance ?? new byte[2];
                ErslStatusBits = erslStatusBits;
                ParamDataIdx = paramDataIdx;
                ParamData = paramData ?? new byte[4];
                MsgID = msgID;
                DataLSB = dataLSB ?? new byte[21];
                DataMSB = dataMSB ?? new byte[21];
                DataChecksum = dataChecksum;
                MsgChecksum = msgChecksum;
            }

            /// <summary>
            /// Writes the stored checksum bytes as they are; nothing here computes them, so callers
            /// must set DataChecksum and MsgChecksum before serialising.
            /// </summary>
            public byte[] ToBytes()
            {
                List<byte> buffer = new List<byte>
                {
                    StartByte, Length, EncryptionKey, IDByte,
                    RoadSpeedUnits, CurrentRoadSpeed, GoverningState, MSOValue,
                    SpeedHoldState, RoadSpeedLimit, ApproachSpeed,
                    ApproachDistance[0], ApproachDistance[1],
                    ErslStatusBits, ParamDataIdx,
                    ParamData[0], ParamData[1], ParamData[2], ParamData[3],
                    MsgID
                };

                // Pairs are interleaved, not written as two blocks: pair i goes to offsets 20+2i
                // (LSB) and 21+2i (MSB), so i = 20 uses 60 and 61, leaving 62 and 63 for the
                // checksums and giving 64 bytes in all.
                for (int i = 0; i < 21; i++)
                {
                    buffer.Add(DataLSB[i]);
                    buffer.Add(DataMSB[i]);
                }

                buffer.Add(DataChecksum);
                buffer.Add(MsgChecksum);

                return buffer.ToArray();
            }

            public static VMS_HMI_Type1 FromBytes(byte[] bytes)
            {
                // Rejecting every length except 64 before reading guarantees that every offset up
                // to 63 used below exists.
                if (bytes == null || bytes.Length != 64)
                    throw new ArgumentException("Type1 must be 64 bytes");

                // Sub-arrays are built as new arrays, so the returned object shares no storage
                // with the input buffer.
                var dto = new VMS_HMI_Type1
                {
                    StartByte = bytes[0],
                    Length = bytes[1],
                    EncryptionKey = bytes[2],
                    IDByte = bytes[3],
                    RoadSpeedUnits = bytes[4],
                    CurrentRoadSpeed = bytes[5],
                    GoverningState = bytes[6],
                    MSOValue = bytes[7],
                    SpeedHoldState = bytes[8],
                    RoadSpeedLimit = bytes[9],
                    ApproachSpeed = bytes[10],
                    ApproachDistance = new byte[] { bytes[11], bytes[12] },
                    ErslStatusBits = bytes[13],
                    ParamDataIdx = bytes[14],
                    ParamData = new byte[] { bytes[15], bytes[16], bytes[17], bytes[18] },
                    MsgID = bytes[19]
                };

                dto.DataLSB = new byte[21];
                dto.DataMSB = new byte[21];
                // idx walks the pairs in the same order ToBytes wrote them and is 62 after the
                // loop, so the checksums come from offsets 62 and 63.
                int idx = 20;
                for (int i = 0; i < 21; i++)
                {
                    dto.DataLSB[i] = bytes[idx++];
                    dto.DataMSB[i] = bytes[idx++];
                }

                dto.DataChecksum = bytes[idx++];
                dto.MsgChecksum = bytes[idx];

                return dto;
            }
        }

        #endregion

        #region VMS_HMI_Type2

        /// <summary>
        /// VMS_HMI Type 2 - MSO Range (32 bytes)
        /// </summary>
        public class VMS_HMI_Type2 : VMSMPreambleConfig
        {
            public byte MsgID;
            /// <summary>
            /// ToBytes appends this array whole, so any length other than 9 changes the output size
            /// and shifts both checksums.
            /// </summary>
            public byte[] MsoRange = new byte[9];

            public VMS_HMI_Type2() { }

            /// <summary>
            /// Null arrays become zero-filled arrays of 2, 4 and 9 bytes; non-null arrays are kept
            /// by reference.
            /// </summary>
            public VMS_HMI_Type2(
                byte startByte, byte length, byte encryptionKey, byte idByte,
                byte roadSpeedUnits, byte currentRoadSpeed, byte governingState, byte msoValue,
                byte speedHoldState, byte roadSpeedLimit, byte approachSpeed, byte[] approachDistance,
                byte erslStatusBits, byte paramDataIdx, byte[] paramData,
                byte msgID, byte[] msoRange,
                byte dataChecksum, byte msgChecksum)
            {
                StartByte = startByte;
                Length = length;
                EncryptionKey = encryptionKey;
                IDByte = idByte;
                RoadSpeedUnits = roadSpeedUnits;
                CurrentRoadSpeed = currentRoadSpeed;
                GoverningState = governingState;
                MSOValue = msoValue;
                SpeedHoldState = speedHoldState;
                RoadSpeedLimit = roadSpeedLimit;
                ApproachSpeed = approachSpeed;
                ApproachDistance = approachDistance ?? new byte[2];
                ErslStatusBits = erslStatusBits;
                ParamDataIdx = paramDataIdx;
                ParamData = paramData ?? new byte[4];
                MsgID = msgID;
                MsoRange = msoRange ?? new byte[9];
                DataChecksum = dataChecksum;
                MsgChecksum = msgChecksum;
            }

            /// <summary>
            /// With a 9-entry MsoRange the output is 20 + 9 + 2 = 31 bytes: MsoRange at offsets
            /// 20–28, DataChecksum at 29 and MsgChecksum at 30.
            /// </summary>
            public byte[] ToBytes()
            {
                List<byte> buffer = new List<byte>
                {
                    StartByte, Length, EncryptionKey, IDByte,
                    RoadSpeedUnits, CurrentRoadSpeed, GoverningState, MSOValue,
                    SpeedHoldState, RoadSpeedLimit, ApproachSpeed,
                    ApproachDistance[0], ApproachDistance[1],
                    ErslStatusBits, ParamDataIdx,
                    ParamData[0], ParamData[1], ParamData[2], ParamData[3],
                    MsgID
                };

                buffer.AddRange(MsoRange);
                buffer.Add(DataChecksum);
                buffer.Add(MsgChecksum);

                return buffer.ToArray();
            }

            /// <summary>
            /// Requires 31 or 32 bytes and throws otherwise. The fields are read from fixed
            /// offsets 0–30.
            /// </summary>
            public static VMS_HMI_Type2 FromBytes(byte[] bytes)
            {
                if (bytes == null || (bytes.Length != 31 && bytes.Length != 32))
                    throw new ArgumentException("Type2 must be 31 or 32 bytes");

                var dto = new VMS_HMI_Type2();

                dto.StartByte = bytes[0];
                dto.Length = bytes[1];
                dto.EncryptionKey = bytes[2];
                dto.IDByte = bytes[3];
                dto.RoadSpeedUnits = bytes[4];
                dto.CurrentRoadSpeed = bytes[5];
                dto.GoverningState = bytes[6];
                dto.MSOValue = bytes[7];
                dto.SpeedHoldState = bytes[8];
                dto.RoadSpeedLimit = bytes[9];
                dto.ApproachSpeed = bytes[10];
                dto.ApproachDistance = new byte[] { bytes[11], bytes[12] };
                dto.ErslStatusBits = bytes[13];
                dto.ParamDataIdx = bytes[14];
                dto.ParamData = new byte[] { bytes[15], bytes[16], bytes[17], bytes[18] };
                dto.MsgID = bytes[19];
                // Skip/Take copies offsets 20–28 into a new 9-byte array; the length check above
                // ensures all nine exist.
                dto.MsoRange = bytes.Skip(20).Take(9).ToArray();
                dto.DataChecksum = bytes[29];
                dto.MsgChecksum = bytes[30];

                return dto;
            }
        }

        #endregion

        #region VMS_HMI_Type3

        /// <summary>
        /// VMS_HMI Type 3 - Override Source Discretes (25 bytes)
        /// </summary>
        public class VMS_HMI_Type3 : VMSMPreambleConfig
        {
            public byte MsgID;
            public byte OvrSrcBitmap;
            /// <summary>
            /// The countdown travels as two separate bytes, and this class never combines them into
            /// one number.
            /// </summary>
            public byte OvrSrcCntDnLow;
            public byte OvrSrcCntDnHigh;

            public VMS_HMI_Type3() { }

            /// <summary>
            /// Null arrays become zero-filled arrays of 2 and 4 bytes; the three payload values are
            /// single bytes copied as given.
            /// </summary>
            public VMS_HMI_Type3(
                byte startByte, byte length, byte encryptionKey, byte idByte,
                byte roadSpeedUnits, byte currentRoadSpeed, byte governingState, byte msoValue,
                byte speedHoldState, byte roadSpeedLimit, byte approachSpeed, byte[] approachDistance,
                byte erslStatusBits, byte paramDataIdx, byte[] paramData,
                byte msgID, byte ovrSrcBitmap, byte ovrSrcCntDnLow, byte ovrSrcCntDnHigh,
                byte dataChecksum, byte msgChecksum)
            {
                StartByte = startByte;
                Length = length;
                EncryptionKey = encryptionKey;
                IDByte = idByte;
                RoadSpeedUnits = roadSpeedUnits;
                CurrentRoadSpeed = currentRoadSpeed;
                GoverningState = governingState;
                MSOValue = msoValue;
                SpeedHoldState = speedHoldState;
                RoadSpeedLimit = roadSpeedLimit;
                ApproachSpeed = approachSpeed;
                ApproachDistance = approachDistance ?? new byte[2];
                ErslStatusBits = erslStatusBits;
                ParamDataIdx = paramDataIdx;
                ParamData = paramData ?? new byte[4];
                MsgID = msgID;
                OvrSrcBitmap = ovrSrcBitmap;
                OvrSrcCntDnLow = ovrSrcCntDnLow;
                OvrSrcCntDnHigh = ovrSrcCntDnHigh;
                DataChecksum = dataChecksum;
                MsgChecksum = msgChecksum;
            }

            /// <summary>
            /// 20 prefix bytes plus the bitmap, two countdown bytes and two checksums give 25
            /// bytes, the exact length FromBytes requires.
            /// </summary>
            public byte[] ToBytes()
            {
                return new List<byte>
                {
                    StartByte, Length, EncryptionKey, IDByte,
                    RoadSpeedUnits, CurrentRoadSpeed, GoverningState, MSOValue,
                    SpeedHoldState, RoadSpeedLimit, ApproachSpeed,
                    ApproachDistance[0], ApproachDistance[1],
                    ErslStatusBits, ParamDataIdx,
                    ParamData[0], ParamData[1], ParamData[2], ParamData[3],
                    MsgID, OvrSrcBitmap, OvrSrcCntDnLow, OvrSrcCntDnHigh,
                    DataChecksum, MsgChecksum
                }.ToArray();
            }

            public static VMS_HMI_Type3 FromBytes(byte[] bytes)
            {
                if (bytes == null || bytes.Length != 25)
                    throw new ArgumentException("Type3 must be 25 bytes");

                return new VMS_HMI_Type3
                {
                    StartByte = bytes[0],
                    Length = bytes[1],
                    EncryptionKey = bytes[2],
                    IDByte = bytes[3],
                    RoadSpeedUnits = bytes[4],
                    CurrentRoadSpeed = bytes[5],
                    GoverningState = bytes[6],
                    MSOValue = bytes[7],
                    SpeedHoldState = bytes[8],
                    RoadSpeedLimit = bytes[9],
                    ApproachSpeed = bytes[10],
                    ApproachDistance = new byte[] { bytes[11], bytes[12] },
                    ErslStatusBits = bytes[13],
                    ParamDataIdx = bytes[14],
                    ParamData = new byte[] { bytes[15], bytes[16], bytes[17], bytes[18] },
                    MsgID = bytes[19],
                    OvrSrcBitmap = bytes[20],
                    OvrSrcCntDnLow = bytes[21],
                    OvrSrcCntDnHigh = bytes[22],
                    DataChecksum = bytes[23],
                    MsgChecksum = bytes[24]
                };
            }
        }

        #endregion

        #region VMS_HMI_Type4

        /// <summary>
        /// VMS_HMI Type 4 - Version & GPS Info (38 bytes)
        /// </summary>
        public class VMS_HMI_Type4 : VMSMPreambleConfig
        {
            public byte MsgID;
            /// <summary>
            /// ToBytes appends these four arrays whole and FromBytes reads them back as 3, 4, 4 and
            /// 4 bytes, so any other size would shift every later field.
            /// </summary>
            public byte[] RtuVersion = new byte[3];
            public byte[] MapVersion = new byte[4];
            public byte[] Latitude = new byte[4];
            public byte[] Longitude = new byte[4];
            public byte GpsSpeed;

            public VMS_HMI_Type4() { }

            /// <summary>
            /// Null arrays become zero-filled arrays of their wire sizes (2, 4, 3, 4, 4, 4);
            /// non-null arrays are kept by reference.
            /// </summary>
            public VMS_HMI_Type4(
                byte startByte, byte length, byte encryptionKey, byte idByte,
                byte roadSpeedUnits, byte currentRoadSpeed, byte governingState, byte msoValue,
                byte speedHoldState, byte roadSpeedLimit, byte approachSpeed, byte[] approachDistance,
                byte erslStatusBits, byte paramDataIdx, byte[] paramData,
                byte msgID, byte[] rtuVersion, byte[] mapVersion, byte[] latitude, byte[] longitude,
                byte gpsSpeed, byte dataChecksum, byte msgChecksum)
            {
                StartByte = startByte;
                Length = length;
                EncryptionKey = encryptionKey;
                IDByte = idByte;
                RoadSpeedUnits = roadSpeedUnits;
                CurrentRoadSpeed = currentRoadSpeed;
                GoverningState = governingState;
                MSOValue = msoValue;
                SpeedHoldState = speedHoldState;
                RoadSpeedLimit = roadSpeedLimit;
                ApproachSpeed = approachSpeed;
                ApproachDistance = approachDistance ?? new byte[2];
                ErslStatusBits = erslStatusBits;
                ParamDataIdx = paramDataIdx;
                ParamData = paramData ?? new byte[4];
                MsgID = msgID;
                RtuVersion = rtuVersion ?? new byte[3];
                MapVersion = mapVersion ?? new byte[4];
                Latitude = latitude ?? new byte[4];
                Longitude = longitude ?? new byte[4];
                GpsSpeed = gpsSpeed;
                DataChecksum = dataChecksum;
                MsgChecksum = msgChecksum;
            }

            /// <summary>
            /// After the prefix: RtuVersion at 20–22, MapVersion 23–26, Latitude 27–30, Longitude
            /// 31–34, GpsSpeed 35, DataChecksum 36 and MsgChecksum 37, for 38 bytes.
            /// </summary>
            public byte[] ToBytes()
            {
                List<byte> buffer = new List<byte>
                {
                    StartByte, Length, EncryptionKey, IDByte,
                    RoadSpeedUnits, CurrentRoadSpeed, GoverningState, MSOValue,
                    SpeedHoldState, RoadSpeedLimit, ApproachSpeed,
                    ApproachDistance[0], ApproachDistance[1],
                    ErslStatusBits, ParamDataIdx,
                    ParamData[0], ParamData[1], ParamData[2], ParamData[3],
                    MsgID
                };

                buffer.AddRange(RtuVersion);
                buffer.AddRange(MapVersion);
                buffer.AddRange(Latitude);
                buffer.AddRange(Longitude);
                buffer.Add(GpsSpeed);
                buffer.Add(DataChecksum);
                buffer.Add(MsgChecksum);

                return buffer.ToArray();
            }

            public static VMS_HMI_Type4 FromBytes(byte[] bytes)
            {
                if (bytes == null || bytes.Length != 38)
                    throw new ArgumentException("Type4 must be 38 bytes");

                var dto = new VMS_HMI_Type4
                {
                    StartByte = bytes[0],
                    Length = bytes[1],
                    EncryptionKey = bytes[2],
                    IDByte = bytes[3],
                    RoadSpeedUnits = bytes[4],
                    CurrentRoadSpeed = bytes[5],
                    GoverningState = bytes[6],
                    MSOValue = bytes[7],
                    SpeedHoldState = bytes[8],
                    RoadSpeedLimit = bytes[9],
                    ApproachSpeed = bytes[10],
                    ApproachDistance = new byte[] { bytes[11], bytes[12] },
                    ErslStatusBits = bytes[13],
                    ParamDataIdx = bytes[14],
                    ParamData = new byte[] { bytes[15], bytes[16], bytes[17], bytes[18] },
                    MsgID = bytes[19]
                };

                // idx advances by each block's size so the offsets match ToBytes; it reaches 35
                // after Longitude, where GpsSpeed is read.
                int idx = 20;
                dto.RtuVersion = bytes.Skip(idx).Take(3).ToArray(); idx += 3;
                dto.MapVersion = bytes.Skip(idx).Take(4).ToArray(); idx += 4;
                dto.Latitude = bytes.Skip(idx).Take(4).ToArray(); idx += 4;
                dto.Longitude = bytes.Skip(idx).Take(4).ToArray(); idx += 4;
                dto.GpsSpeed = bytes[idx++];
                dto.DataChecksum = bytes[idx++];
                dto.MsgChecksum = bytes[idx];

                return dto;
            }
        }

        #endregion

        #region Encryptor

        /// <summary>
        /// Every method reads the single static EncryptionTable; readonly fixes only the reference,
        /// so its 100 entries can still be changed, and any change affects every later call.
        /// </summary>
        public class Encryptor
        {
            /// <summary>
            /// Indexed directly by baseKey and by GetEncryptionVal without a modulo, so those keys
            /// must be below 100 or an IndexOutOfRangeException is thrown.
            /// </summary>
            public static readonly byte[] EncryptionTable = new byte[100];

            /// <summary>
            /// Subtracts each byte from startIndex to endIndex inclusive from zero, so adding the
            /// result to the sum of those bytes gives 0 modulo 256. Example: 0x10 and 0x20 give sum
            /// -48, and -48 &amp; 0xFF is 0xD0; 0x30 + 0xD0 = 0x100. If startIndex exceeds endIndex
            /// the result is 0.
            /// </summary>
            public static byte CalculateChecksum(IList<byte> data, int startIndex, int endIndex)
            {
                int sum = 0;
                for (int i = startIndex; i <= endIndex; i++)
                    sum -= data[i];
                // Masking the negative int with 0xFF keeps its two's-complement low byte, which
                // equals -sum modulo 256.
                return (byte)(sum & 0xFF);
            }

            /// <summary>
            /// Works in place and needs at least three entries; offsets 0 and 1 are never changed.
            /// Every byte from offset 3 to the end, including any checksum bytes already present,
            /// is raised by the same key with 8-bit wrap-around.
            /// </summary>
            public static void EncryptMessage(List<byte> buffer, byte baseKey)
            {
                int tableSize = EncryptionTable.Length;
                // The key offset comes from index 2 before that byte is changed below;
                // DecryptMessage restores index 2 first so it can compute the same offset.
                // Example: baseKey 30 and buffer[2] 90 give 120 % 100 = 20.
                int offset = baseKey + buffer[2];
                offset %= tableSize;
                byte key = EncryptionTable[offset];

                // Index 2 is shifted by an entry chosen by baseKey alone, so the receiver can undo
                // it before it knows the message value.
                buffer[2] = (byte)(buffer[2] + EncryptionTable[baseKey]);

                for (int i = 3; i < buffer.Count; i++)
                    buffer[i] = (byte)(buffer[i] + key);
            }

            /// <summary>
            /// Reverses EncryptMessage's steps in the opposite order: restore index 2, recompute
            /// the offset from the restored value, then subtract the key. The loop stops two bytes
            /// before the end, so the last two bytes stay as received.
            /// </summary>
            public static void DecryptMessage(byte[] buffer, byte baseKey)
            {
                buffer[2] -= EncryptionTable[baseKey];

                int offset = baseKey + buffer[2];
                // 100 equals the table length, the same divisor EncryptMessage takes from
                // EncryptionTable.Length.
                offset %= 100;

                byte key = EncryptionTable[offset];

                for (int i = 3; i < buffer.Length - 2; i++)
                    buffer[i] -= key;
            }

            /// <summary>
            /// Returns the raw table entry with no modulo, so a key of 100 or more throws.
            /// </summary>
            public static byte GetEncryptionVal(byte key)
            {
                return EncryptionTable[key];
            }
        }

        #endregion

        #region LCDHMIConfigParam

        /// <summary>
        /// Byte 0 is MSO, byte 1 is a bit field, byte 2 is SpeedBias and byte 3 is Unused2. The
        /// properties read and write bvalue directly, so a caller holding bvalue sees every change.
        /// </summary>
        public class LCDHMIConfigParam
        {
            /// <summary>
            /// The private setter fixes the array reference, not its contents: callers can still
            /// write its elements, and it always has 4 entries.
            /// </summary>
            public byte[] bvalue { get; private set; } = new byte[4];

            public byte MSO
            {
                get => bvalue[0];
                set => bvalue[0] = value;
            }

            /// <summary>
            /// Bit 0 of byte 1; the setter clears that bit and writes only the lowest bit of value,
            /// so the other bits keep their values.
            /// </summary>
            public byte SpeedUnits
            {
                get => (byte)(bvalue[1] & 1);
                set => bvalue[1] = (byte)((bvalue[1] & ~1) | (value & 1));
            }

            /// <summary>
            /// Bit 1 of byte 1. Example: with bvalue[1] = 0x05, setting 1 gives (0x05 &amp; ~0x02)
            /// | 0x02 = 0x07.
            /// </summary>
            public byte DistanceUnits
            {
                get => (byte)((bvalue[1] >> 1) & 1);
                set => bvalue[1] = (byte)((bvalue[1] & ~(1 << 1)) | ((value & 1) << 1));
            }

            /// <summary>
            /// Bit 2 of byte 1; a value of 2 writes 0 because only its lowest bit is used.
            /// </summary>
            public byte DisplayStyle
            {
                get => (byte)((bvalue[1] >> 2) & 1);
                set => bvalue[1] = (byte)((bvalue[1] & ~(1 << 2)) | ((value & 1) << 2));
            }

            /// <summary>
            /// Bits 3–7 of byte 1: the setter keeps the low three flag bits via the 0x07 mask and
            /// writes the low five bits of value, so a value of 0x20 or more loses its upper bits.
            /// </summary>
            public byte Unused1
            {
                get => (byte)((bvalue[1] >> 3) & 0x1F);
                set => bvalue[1] = (byte)((bvalue[1] & 0x07) | ((value & 0x1F) << 3));
            }

            public byte SpeedBias
            {
                get => bvalue[2];
                set => bvalue[2] = value;
            }

            public byte Unused2
            {
                get => bvalue[3];
                set => bvalue[3] = value;
            }

            public LCDHMIConfigParam() { }

            /// <summary>
            /// Copies exactly 4 bytes into its own array, so later changes to the caller's array do
            /// not reach this object; null or any other length throws.
            /// </summary>
            public LCDHMIConfigParam(byte[] bytes)
            {
                if (bytes == null || bytes.Length != 4)
                    throw new ArgumentException("Array must be 4 bytes");

                Array.Copy(bytes, bvalue, 4);
            }
        }

        #endregion

        #region LCDHMIControlParam

        /// <summary>
        /// Treats the 4 bytes as one 32-bit word; each flag setter reads LValue, changes one bit
        /// and writes the whole word back to bvalue.
        /// </summary>
        public class LCDHMIControlParam
        {
            public byte[] bvalue { get; private set; } = new byte[4];

            /// <summary>
            /// BitConverter uses the host's byte order, so on a little-endian host bvalue[0] holds
            /// bits 0–7 and the four flag bits below all sit in bvalue[0].
            /// </summary>
            public uint LValue
            {
                get => BitConverter.ToUInt32(bvalue, 0);
                set => Array.Copy(BitConverter.GetBytes(value), bvalue, 4);
            }

            public byte OverrideControl
            {
                get => (byte)(LValue & 0x1);
                set
                {
                    uint mask = 0x1;
                    // value & 0x1 keeps only the lowest bit, so any odd value sets the flag and
                    // any even value clears it.
                    LValue = (LValue & ~mask) | ((uint)(value & 0x1));
                }
            }

            public byte ConfigChangesControl
            {
                // Bit 1 of the word; setting it leaves bits 0 and 2–31 unchanged.
                get => (byte)((LValue >> 1) & 0x1);
                set
                {
                    uint mask = 0x1 << 1;
                    LValue = (LValue & ~mask) | (((uint)(value & 0x1)) << 1);
                }
            }

            public byte UseUERSLData
            {
                // Bit 2 of the word, with the same read-modify-write as the other flags.
                get => (byte)((LValue >> 2) & 0x1);
                set
                {
                    uint mask = 0x1 << 2;
                    LValue = (LValue & ~mask) | (((uint)(value & 0x1)) << 2);
                }
            }

            public byte SpeedHoldControl
            {
                // Bit 3 of the word, the highest flag bit below the Unused field.
                get => (byte)((LValue >> 3) & 0x1);
                set
                {
                    uint mask = 0x1 << 3;
                    LValue = (LValue & ~mask) | (((uint)(value & 0x1)) << 3);
                }
            }

            /// <summary>
            /// Bits 4–31 as a 28-bit number. The setter keeps the four flag bits through the
            /// 0x0000000F mask and drops value bits above bit 27. Example: setting 1 on LValue
            /// 0x0000000B gives 0x0000001B.
            /// </summary>
            public uint Unused
            {
                get => (LValue >> 4) & 0x0FFFFFFF;
                set
                {
                    uint mask = (value & 0x0FFFFFFF);
                    LValue = (LValue & 0x0000000F) | (mask << 4);
                }
            }

            public LCDHMIControlParam() { }

            /// <summary>
            /// Copies the 4 bytes into its own array; null or any other length throws before
            /// anything is written.
            /// </summary>
            public LCDHMIControlParam(byte[] bytes)
            {
                if (bytes == null || bytes.Length != 4)
                    throw new ArgumentException("Array must be exactly 4 bytes.");

                Array.Copy(bytes, bvalue, 4);
            }
        }

        #endregion

        #region sEEPROMConfigData & sLCDHMIConfig

        /// <summary>
        /// Holds configuration values in public fields. The constructor leaves every scalar at 0
        /// and creates fresh arrays and a fresh sLCDHMIConfig, so two instances never share those
        /// objects.
        /// </summary>
        public class sEEPROMConfigData
        {
            public byte limitState;
            public byte roadSpeedHoldInput;
            public byte roadSpeedLimit;
            public byte roadSpeedPoles;
            public byte engineSpeedLimit;
            public byte engineSpeedPulses;
            public byte accelControlEnabled;
            public byte accelCurve;
            public byte pedalPumpEnabled;
            public byte pedalPumpReleaseTime;
            public byte rslThrottle;
            public byte msoValue;
            public byte approachInfoEnabled;
            public byte limpThrottleLoss;
            public byte vehicleClass;
            public byte maxGoverningPercentage;
            public byte inputSwitch1Mode;
            public byte ISAMode;
            public byte EngSpeedRange1Limit;
            public byte EngSpeedRange2Limit;
            public byte EngSpeedRange1Offset;
            public byte EngSpeedRange2Offset;
            public sLCDHMIConfig LCDHMIConfig;
            public byte speedBias;
            public byte secondarySpeedLimit;
            public byte flooredPedalOverride;
            /// <summary>
            /// Nine entries, the same count as MsoRange in VMS_HMI_Type2.
            /// </summary>
            public byte[] msoRangeValue = new byte[9];

            public byte inputSwitch2Function;
            public byte gpsSpeedLossSpeedLimit;
            public byte limitedOverrideSpeedAdder;
            public byte flooredPedalTimeout;
            /// <summary>
            /// Five entries each, held as 32-bit values rather than bytes.
            /// </summary>
            public uint[] overrideEventsLimit = new uint[5];
            public uint[] overrideDurationLimit = new uint[5];

            public byte hmiOvrTimeout;

            public sEEPROMConfigData()
            {
                limitState = 0;
                roadSpeedLimit = 0;
                roadSpeedPoles = 0;
                engineSpeedLimit = 0;
                engineSpeedPulses = 0;
                accelControlEnabled = 0;
                accelCurve = 0;
                pedalPumpEnabled = 0;
                pedalPumpReleaseTime = 0;
                rslThrottle = 0;
                msoValue = 0;
                approachInfoEnabled = 0;
                limpThrottleLoss = 0;
                vehicleClass = 0;
                maxGoverningPercentage = 0;
                inputSwitch1Mode = 0;
                ISAMode = 0;
                EngSpeedRange1Limit = 0;
                EngSpeedRange2Limit = 0;
                EngSpeedRange1Offset = 0;
                EngSpeedRange2Offset = 0;
                LCDHMIConfig = new sLCDHMIConfig();
                speedBias = 0;
                secondarySpeedLimit = 0;
                flooredPedalOverride = 0;
                msoRangeValue = new byte[9];

                inputSwitch2Function = 0;
                gpsSpeedLossSpeedLimit = 0;
                limitedOverrideSpeedAdder = 0;
                flooredPedalTimeout = 0;
                overrideEventsLimit = new uint[5];
                overrideDurationLimit = new uint[5];

                hmiOvrTimeout = 0;
            }
        }

        /// <summary>
        /// Keeps each flag in its own byte instead of a single bit, unlike the packed
        /// LCDHMIConfigParam and LCDHMIControlParam; the constructor sets all of them to 0.
        /// </summary>
        public class sLCDHMIConfig
        {
            public byte overrideControl;
            public byte configChangesControl;
            public byte speedHoldControl;
            public byte SpeedUnits;
            public byte DistanceUnits;
            public byte DisplayStyle;
            public byte Unused;

            public sLCDHMIConfig()
            {
                overrideControl = 0;
                configChangesControl = 0;
                speedHoldControl = 0;
                SpeedUnits = 0;
                DistanceUnits = 0;
                DisplayStyle = 0;
                Unused = 0;
            }
        }

        #endregion

        #region Others

        /// <summary>
        /// Only OFF has an explicit value, so the rest follow as 1 through 4 in declaration order.
        /// </summary>
        public enum BracDisplayFormat : int
        {
            OFF = 0,
            G_PER_210L,
            MG_PER_L,
            UG_PER_100ML,
            UG_PER_L
        }

        /// <summary>
        /// Explicit values 26–29 with no member for 0, so a default or zero value has no name.
        /// </summary>
        public enum CameraClst : int
        {
            UART_LOOPBACK = 26,
            SD_CARD = 27,
            SRAM = 28,
            IMAGE_GRAYSCALE = 29
        }

        /// <summary>
        /// Backed by ushort with values 1–12; there is no member for 0, so
        /// default(CameraAudioPhrases) has no name.
        /// </summary>
        public enum CameraAudioPhrases : ushort
        {
            TIME_UNTIL_VIO_PHRASE = 1,
            BLOW_PHRASE = 2,
            TEST_PASSED_PHRASE = 3,
            TEST_FAILED_PHRASE = 4,
            TEST_ABORTED_PHRASE = 5,
            BRAC_WARNING_PHRASE = 6,
            BATTERY_LIFE_8_HR_PHRASE = 7,
            BATTERY_LIFE_1_HR_PHRASE = 8,
            CELL_SIGNAL_LOW_PHRASE = 9,
            SERVICE_APPOINTMENT_PHRASE = 10,
            VIO_RECORDED_PHRASE = 11,
            NY_AUDIO_ALERT = 12
        }

        #endregion
    }
}
