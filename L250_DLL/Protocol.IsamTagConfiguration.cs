/*
 * Keeps one device configuration block (thresholds, Wi-Fi credentials, trip and overspeed
 * settings, tag recording settings, server timing, deployment tier and GNSS accuracy gates) and
 * converts it to and from its fixed binary form. The parameterless constructor fills in defaults
 * for a layout 2 block, the copy constructor duplicates another instance field by field,
 * ParseBlock fills the properties from a received packet's block, and ToByteArray writes them back
 * out. ParseBlock and ToByteArray walk the same sequence: preamble, scaled thresholds, four
 * fixed-width SSID and password pairs, trip and overspeed bytes, twelve packed tag configs with
 * four reserved fields, server timing, the tier byte and a tail. The preamble's layout value, set
 * in the constructor or read by ParseBlock, decides which tail ToByteArray emits. Each of the
 * twelve tag groups carries the same five settings: record enabled, cell transmit, listener
 * transmit, record frequency and transmit frequency.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using PlusCommon;
using PlusDeviceHandler;
using PlusDomain;
using Newtonsoft.Json;

namespace L250_DLL
{
    public partial class Protocol
    {
        public partial class IsamConfiguration
        {


            #region Configuration Block Content

            //-----------------------------------------------------------------
            // ISA VMSQ Server Configuration Section
            // Layout 2 block (503 bytes).

            [UnifiedOption("isaTagConfigEvent2_CellTransmit", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigEvent2_CellTransmit
            {
                get;
                set;
            }

            /// <summary>
            /// Each tag group maps to one PackIsaTagConfig call in ToByteArray, so these five
            /// Event2 values travel together as one packed config rather than as separate fields.
            /// </summary>
            [UnifiedOption("isaTagConfigEvent2_LsListenerTransmit", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigEvent2_LsListenerTransmit
            { get; set; }

            /// <summary>
            /// The option key ends in _mSec while the property name has no unit; the value is
            /// passed to PackIsaTagConfig unconverted, so whatever unit the packer expects applies
            /// here.
            /// </summary>
            [UnifiedOption("isaTagConfigEvent2_RecordFrequency_mSec", typeof(UInt32), DbStorageUnitType.Default, 1)]
            public UInt32 isaTagConfigEvent2_RecordFrequency
            { get; set; }

            /// <summary>
            /// The transmit frequency is a UInt16 while the record frequency is a UInt32; both go
            /// to PackIsaTagConfig unconverted.
            /// </summary>
            [UnifiedOption("isaTagConfigEvent2_LsTxFrequency_Sec", typeof(UInt16), DbStorageUnitType.Default, 1)]
            public UInt16 isaTagConfigEvent2_LsTxFrequency
            { get; set; }

            /// <summary>
            /// The constructor sets no explicit Debug value after SetDefaultIsaTagConfigValues, so
            /// all five Debug settings come from that method alone.
            /// </summary>
            [UnifiedOption("isaTagConfigDebug_RecordEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigDebug_RecordEnabled
            { get; set; }

            [UnifiedOption("isaTagConfigDebug_CellTransmit", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigDebug_CellTransmit
            { get; set; }

            [UnifiedOption("isaTagConfigDebug_LsListenerTransmit", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigDebug_LsListenerTransmit
            { get; set; }

            [UnifiedOption("isaTagConfigDebug_RecordFrequency_mSec", typeof(UInt32), DbStorageUnitType.Default, 1)]
            public UInt32 isaTagConfigDebug_RecordFrequency
            { get; set; }

            [UnifiedOption("isaTagConfigDebug_LsTxFrequency_Sec", typeof(UInt16), DbStorageUnitType.Default, 1)]
            public UInt16 isaTagConfigDebug_LsTxFrequency
            { get; set; }

            /// <summary>
            /// For SwVer only LsListenerTransmit is overridden in the constructor after
            /// SetDefaultIsaTagConfigValues; the other four settings keep whatever that method
            /// gives them.
            /// </summary>
            [UnifiedOption("isaTagConfigSwVer_RecordEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigSwVer_RecordEnabled
            { get; set; }

            [UnifiedOption("isaTagConfigSwVer_CellTransmit", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigSwVer_CellTransmit
            { get; set; }

            [UnifiedOption("isaTagConfigSwVer_LsListenerTransmit", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigSwVer_LsListenerTransmit
            { get; set; }

            [UnifiedOption("isaTagConfigSwVer_RecordFrequency_mSec", typeof(UInt32), DbStorageUnitType.Default, 1)]
            public UInt32 isaTagConfigSwVer_RecordFrequency
            { get; set; }

            [UnifiedOption("isaTagConfigSwVer_LsTxFrequency_Sec", typeof(UInt16), DbStorageUnitType.Default, 1)]
            public UInt16 isaTagConfigSwVer_LsTxFrequency
            { get; set; }

            /// <summary>
            /// VCanD, like Debug and VmsmI, has no explicit constructor override, so its five
            /// values come from SetDefaultIsaTagConfigValues, or from the source instance when the
            /// copy constructor is used.
            /// </summary>
            [UnifiedOption("isaTagConfigVCanD_RecordEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigVCanD_RecordEnabled
            { get; set; }

            [UnifiedOption("isaTagConfigVCanD_CellTransmit", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigVCanD_CellTransmit
            { get; set; }

            [UnifiedOption("isaTagConfigVCanD_LsListenerTransmit", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigVCanD_LsListenerTransmit
            { get; set; }

            [UnifiedOption("isaTagConfigVCanD_RecordFrequency_mSec", typeof(UInt32), DbStorageUnitType.Default, 1)]
            public UInt32 isaTagConfigVCanD_RecordFrequency
            { get; set; }

            [UnifiedOption("isaTagConfigVCanD_LsTxFrequency_Sec", typeof(UInt16), DbStorageUnitType.Default, 1)]
            public UInt16 isaTagConfigVCanD_LsTxFrequency
            { get; set; }

            [UnifiedOption("isaTagConfigVmsmI_RecordEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigVmsmI_RecordEnabled
            { get; set; }

            [UnifiedOption("isaTagConfigVmsmI_CellTransmit", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigVmsmI_CellTransmit
            { get; set; }

            [UnifiedOption("isaTagConfigVmsmI_LsListenerTransmit", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigVmsmI_LsListenerTransmit
            { get; set; }

            [UnifiedOption("isaTagConfigVmsmI_RecordFrequency_mSec", typeof(UInt32), DbStorageUnitType.Default, 1)]
            public UInt32 isaTagConfigVmsmI_RecordFrequency
            { get; set; }

            [UnifiedOption("isaTagConfigVmsmI_LsTxFrequency_Sec", typeof(UInt16), DbStorageUnitType.Default, 1)]
            public UInt16 isaTagConfigVmsmI_LsTxFrequency
            { get; set; }

            /// <summary>
            /// VmsmG is the last of the twelve packed configs in ToByteArray, written directly
            /// before the four reserved fields; the constructor overrides its LsListenerTransmit
            /// and RecordFrequency.
            /// </summary>
            [UnifiedOption("isaTagConfigVmsmG_RecordEnabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigVmsmG_RecordEnabled
            { get; set; }

            [UnifiedOption("isaTagConfigVmsmG_CellTransmit", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigVmsmG_CellTransmit
            { get; set; }

            [UnifiedOption("isaTagConfigVmsmG_LsListenerTransmit", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool isaTagConfigVmsmG_LsListenerTransmit
            { get; set; }

            [UnifiedOption("isaTagConfigVmsmG_RecordFrequency_mSec", typeof(UInt32), DbStorageUnitType.Default, 1)]
            public UInt32 isaTagConfigVmsmG_RecordFrequency
            { get; set; }

            [UnifiedOption("isaTagConfigVmsmG_LsTxFrequency_Sec", typeof(UInt16), DbStorageUnitType.Default, 1)]
            public UInt16 isaTagConfigVmsmG_LsTxFrequency
            { get; set; }

            /// <summary>
            /// Held as a byte, written as one byte by ToByteArray and read back with ParseByte, so
            /// only 0 to 255 fits; the constructor default is 20.
            /// </summary>
            [UnifiedOption("serverAckTimeoutSec", typeof(int), DbStorageUnitType.Default, 1)]
            public byte serverAckTimeoutSec
            { get; set; }

            /// <summary>
            /// Also a single byte on the wire, written right after serverAckTimeoutSec; the
            /// constructor default is 1.
            /// </summary>
            [UnifiedOption("serverRetryMinutes", typeof(int), DbStorageUnitType.Default, 1)]
            public byte serverRetryMinutes
            { get; set; }

            // Deployment tier. Default is ISA_PRODUCTION.
            [UnifiedOption("deploymentTier", typeof(int), DbStorageUnitType.Default, 1)]
            public IsaDeploymentTier deploymentTier
            { get; set; }

            // GNSS accuracy gates: maximum horizontal accuracy (mm)
            // and maximum speed accuracy (mm/s).
            [UnifiedOption("gnssMaxHorizontalAccuracyMm", typeof(UInt32), DbStorageUnitType.Default, 1)]
            public UInt32 gnssMaxHorizontalAccuracyMm
            { get; set; }

            /// <summary>
            /// Four bytes on the wire. ToByteArray writes it only when the preamble layout is 2 or
            /// higher; ParseBlock reads it right after the horizontal gate.
            /// </summary>
            [UnifiedOption("gnssMaxSpeedAccuracyMmS", typeof(UInt32), DbStorageUnitType.Default, 1)]
            public UInt32 gnssMaxSpeedAccuracyMmS
            { get; set; }

            #endregion


            /// <summary>
            /// Builds a block with layout 2 and declared length 503, so ToByteArray writes the
            /// layout 2 tail (GNSS accuracy fields plus 21 padding bytes) unless the preamble is
            /// changed.
            /// </summary>
            public IsamConfiguration()
            {
                // The preamble is set first because ToByteArray picks the trailing section from
                // its layout; a later ParseBlock replaces it with whatever the packet carries.
                preamble = new BlockPreamble
                {
                    magicNumber = MagicNumber.PRO_MAGIC_NUMBER_VMS_ISAM_CONFIG,
                    layout = 2,
                    length = 503
                };

                // Thresholds are stored on the wire in tenths: 4.0 goes out as the byte 40 and
                // comes back as 40 / 10.0 = 4.0.
                hardAccelThreshold = 4.0f;
                hardBrakeThreshold = 4.0f;
                // Unlike the two thresholds above, this value is not scaled; it goes out as the
                // raw number 20 and is read back unchanged.
                overspeedThreshold = 20;

                // SSIDs and passwords must be ASCII, because ToByteArray and ParseBlock encode
                // them with Encoding.ASCII.
                wifiSSID_1 = "FIELD GUEST";
                // An empty string encodes to a field of zeros, so ParseBlock finds the terminator
                // at index 0 and decodes it back to an empty string.
                wifiSSID_2 = String.Empty;
                wifiSSID_3 = String.Empty;
                wifiSSID_4 = String.Empty;
                wifiPassword_1 = "WIFI_PASSWORD_PLACEHOLDER";
                wifiPassword_2 = String.Empty;
                wifiPassword_3 = String.Empty;
                wifiPassword_4 = String.Empty;

                // ParseBlock reads each of the next four values with a single ParseBool or
                // ParseByte call, so each is expected to occupy exactly one byte in the block.
                tripLoggingEnabled = false;
                overspeedDebounceSec = 10;
                tripServerCell = false;
                maxLogDays = 90;
                serverAckTimeoutSec = 20;
                serverRetryMinutes = 1;
                overspeedLockoutHours = 1;
                // ToByteArray casts the tier to Byte before writing, so only the low byte of its
                // value reaches the device.
                deploymentTier = IsaDeploymentTier.ISA_PRODUCTION;
                // GNSS accuracy gates: 10 m horizontal, 0.5 m/s speed.
                gnssMaxHorizontalAccuracyMm = 10000;
                gnssMaxSpeedAccuracyMmS = 500;
                // This must run before the config2 assignments below, so that those few explicit
                // values override the general tag defaults and are not overwritten by them.
                SetDefaultIsaTagConfigValues();

                // Defaults for config2 
                isaTagConfigEvent2_LsListenerTransmit = true;
                // These four assignments are the only tag settings given explicit values here; all
                // other tag settings keep the values SetDefaultIsaTagConfigValues assigned.
                isaTagConfigVmsmG_LsListenerTransmit = true;
                isaTagConfigSwVer_LsListenerTransmit = true;
                // Replaces whatever record frequency SetDefaultIsaTagConfigValues gave VmsmG with
                // 1000.
                isaTagConfigVmsmG_RecordFrequency = 1000;
            }

            /// <summary>
            /// Copies field by field. Any property added to the block must also be added here, or
            /// copies will silently fall back to the property's default value.
            /// </summary>
            public IsamConfiguration(IsamConfiguration config)
            {
                // Taking the source's preamble keeps its layout, so a copy of a layout 1 block
                // still writes the 29-byte padding tail, and a copy of a layout 2 block writes the
                // GNSS fields.
                preamble = config.preamble;
                hardBrakeThreshold = config.hardBrakeThreshold;
                hardAccelThreshold = config.hardAccelThreshold;
                overspeedThreshold = config.overspeedThreshold;
                wifiSSID_1 = config.wifiSSID_1;
                wifiPassword_1 = config.wifiPassword_1;
                wifiSSID_2 = config.wifiSSID_2;
                wifiPassword_2 = config.wifiPassword_2;
                wifiSSID_3 = config.wifiSSID_3;
                wifiPassword_3 = config.wifiPassword_3;
                wifiSSID_4 = config.wifiSSID_4;
                wifiPassword_4 = config.wifiPassword_4;
                tripLoggingEnabled = config.tripLoggingEnabled;
                overspeedDebounceSec = config.overspeedDebounceSec;
                tripServerCell = config.tripServerCell;
                maxLogDays = config.maxLogDays;
                serverAckTimeoutSec = config.serverAckTimeoutSec;
                serverRetryMinutes = config.serverRetryMinutes;
                overspeedLockoutHours = config.overspeedLockoutHours;
                deploymentTier = config.deploymentTier;
                gnssMaxHorizontalAccuracyMm = config.gnssMaxHorizontalAccuracyMm;
                gnssMaxSpeedAccuracyMmS = config.gnssMaxSpeedAccuracyMmS;
                // All five settings of each of the twelve tag groups are copied, in the same group
                // order that ToByteArray packs them.
                isaTagConfigGnss2_RecordEnabled = config.isaTagConfigGnss2_RecordEnabled;
                isaTagConfigGnss2_CellTransmit = config.isaTagConfigGnss2_CellTransmit;
                isaTagConfigGnss2_LsListenerTransmit = config.isaTagConfigGnss2_LsListenerTransmit;
                isaTagConfigGnss2_RecordFrequency = config.isaTagConfigGnss2_RecordFrequency;
                isaTagConfigGnss2_LsTxFrequency = config.isaTagConfigGnss2_LsTxFrequency;
                isaTagConfigGnssST_RecordEnabled = config.isaTagConfigGnssST_RecordEnabled;
                isaTagConfigGnssST_CellTransmit = config.isaTagConfigGnssST_CellTransmit;
                isaTagConfigGnssST_LsListenerTransmit = config.isaTagConfigGnssST_LsListenerTransmit;
                isaTagConfigGnssST_RecordFrequency = config.isaTagConfigGnssST_RecordFrequency;
                isaTagConfigGnssST_LsTxFrequency = config.isaTagConfigGnssST_LsTxFrequency;
                isaTagConfigGnssLT_RecordEnabled = config.isaTagConfigGnssLT_RecordEnabled;
                isaTagConfigGnssLT_CellTransmit = config.isaTagConfigGnssLT_CellTransmit;
                isaTagConfigGnssLT_LsListenerTransmit = config.isaTagConfigGnssLT_LsListenerTransmit;
                isaTagConfigGnssLT_RecordFrequency = config.isaTagConfigGnssLT_RecordFrequency;
                isaTagConfigGnssLT_LsTxFrequency = config.isaTagConfigGnssLT_LsTxFrequency;
                isaTagConfigGnssAN_RecordEnabled = config.isaTagConfigGnssAN_RecordEnabled;
                isaTagConfigGnssAN_CellTransmit = config.isaTagConfigGnssAN_CellTransmit;
                isaTagConfigGnssAN_LsListenerTransmit = config.isaTagConfigGnssAN_LsListenerTransmit;
                isaTagConfigGnssAN_RecordFrequency = config.isaTagConfigGnssAN_RecordFrequency;
                isaTagConfigGnssAN_LsTxFrequency = config.isaTagConfigGnssAN_LsTxFrequency;
                isaTagConfigAdasLC2_RecordEnabled = config.isaTagConfigAdasLC2_RecordEnabled;
                isaTagConfigAdasLC2_CellTransmit = config.isaTagConfigAdasLC2_CellTransmit;
                isaTagConfigAdasLC2_LsListenerTransmit = config.isaTagConfigAdasLC2_LsListenerTransmit;
                isaTagConfigAdasLC2_RecordFrequency = config.isaTagConfigAdasLC2_RecordFrequency;
                isaTagConfigAdasLC2_LsTxFrequency = config.isaTagConfigAdasLC2_LsTxFrequency;
                isaTagConfigAdasLP2_RecordEnabled = config.isaTagConfigAdasLP2_RecordEnabled;
                isaTagConfigAdasLP2_CellTransmit = config.isaTagConfigAdasLP2_CellTransmit;
                isaTagConfigAdasLP2_LsListenerTransmit = config.isaTagConfigAdasLP2_LsListenerTransmit;
                isaTagConfigAdasLP2_RecordFrequency = config.isaTagConfigAdasLP2_RecordFrequency;
                isaTagConfigAdasLP2_LsTxFrequency = config.isaTagConfigAdasLP2_LsTxFrequency;
                isaTagConfigEvent2_RecordEnabled = config.isaTagConfigEvent2_RecordEnabled;
                isaTagConfigEvent2_CellTransmit = config.isaTagConfigEvent2_CellTransmit;
                isaTagConfigEvent2_LsListenerTransmit = config.isaTagConfigEvent2_LsListenerTransmit;
                isaTagConfigEvent2_RecordFrequency = config.isaTagConfigEvent2_RecordFrequency;
                isaTagConfigEvent2_LsTxFrequency = config.isaTagConfigEvent2_LsTxFrequency;
                isaTagConfigDebug_RecordEnabled = config.isaTagConfigDebug_RecordEnabled;
                isaTagConfigDebug_CellTransmit = config.isaTagConfigDebug_CellTransmit;
                isaTagConfigDebug_LsListenerTransmit = config.isaTagConfigDebug_LsListenerTransmit;
                isaTagConfigDebug_RecordFrequency = config.isaTagConfigDebug_RecordFrequency;
                isaTagConfigDebug_LsTxFrequency = config.isaTagConfigDebug_LsTxFrequency;
                isaTagConfigSwVer_RecordEnabled = config.isaTagConfigSwVer_RecordEnabled;
                isaTagConfigSwVer_CellTransmit = config.isaTagConfigSwVer_CellTransmit;
                isaTagConfigSwVer_LsListenerTransmit = config.isaTagConfigSwVer_LsListenerTransmit;
                isaTagConfigSwVer_RecordFrequency = config.isaTagConfigSwVer_RecordFrequency;
                isaTagConfigSwVer_LsTxFrequency = config.isaTagConfigSwVer_LsTxFrequency;
                isaTagConfigVCanD_RecordEnabled = config.isaTagConfigVCanD_RecordEnabled;
                isaTagConfigVCanD_CellTransmit = config.isaTagConfigVCanD_CellTransmit;
                isaTagConfigVCanD_LsListenerTransmit = config.isaTagConfigVCanD_LsListenerTransmit;
                isaTagConfigVCanD_RecordFrequency = config.isaTagConfigVCanD_RecordFrequency;
                isaTagConfigVCanD_LsTxFrequency = config.isaTagConfigVCanD_LsTxFrequency;
                isaTagConfigVmsmI_RecordEnabled = config.isaTagConfigVmsmI_RecordEnabled;
                isaTagConfigVmsmI_CellTransmit = config.isaTagConfigVmsmI_CellTransmit;
                isaTagConfigVmsmI_LsListenerTransmit = config.isaTagConfigVmsmI_LsListenerTransmit;
                isaTagConfigVmsmI_RecordFrequency = config.isaTagConfigVmsmI_RecordFrequency;
                isaTagConfigVmsmI_LsTxFrequency = config.isaTagConfigVmsmI_LsTxFrequency;
                isaTagConfigVmsmG_RecordEnabled = config.isaTagConfigVmsmG_RecordEnabled;
                isaTagConfigVmsmG_CellTransmit = config.isaTagConfigVmsmG_CellTransmit;
                isaTagConfigVmsmG_LsListenerTransmit = config.isaTagConfigVmsmG_LsListenerTransmit;
                isaTagConfigVmsmG_RecordFrequency = config.isaTagConfigVmsmG_RecordFrequency;
                isaTagConfigVmsmG_LsTxFrequency = config.isaTagConfigVmsmG_LsTxFrequency;
                // The reserved fields are copied too, so ToByteArray on the copy emits the same
                // reserved bytes as on the source.
                isaTagReserved1 = config.isaTagReserved1;
                isaTagReserved2 = config.isaTagReserved2;
                isaTagReserved3 = config.isaTagReserved3;
                isaTagReserved4 = config.isaTagReserved4;
            }

            #region Parsing & Encoding
            /// <summary>
            /// Decodes the block in exactly the order ToByteArray writes it. Reordering, adding or
            /// resizing a field on one side without the other shifts every later field.
            /// </summary>
            public void ParseBlock
                  (ref GenericPkt pkt)
            {
                // Running read offset into pkt.block. Each Parse* call advances it past the bytes
                // it consumed.
                Int32 byte_ = 0;

                // The preamble is read first and byte_ moves past it, so every later field is read
                // relative to where the preamble ends.
                preamble
                    .Parse(ref pkt.block, ref byte_);
                // The byte holds tenths, so the resolution is 0.1 and the largest value is 255 /
                // 10.0 = 25.5.
                hardBrakeThreshold
                    = ParseByte(ref pkt.block, ref byte_) / 10.0f;
                // Same tenths scaling as the brake threshold: a byte of 25 becomes 2.5.
                hardAccelThreshold
                    = ParseByte(ref pkt.block, ref byte_) / 10.0f;
                // overspeedThreshold is a single byte here, unlike the two scaled thresholds
                // above.
                overspeedThreshold
                    = ParseByte(ref pkt.block, ref byte_);

                // Special handling of strings since they are null terminated
                Byte[] tmp = new Byte[WIFI_SSID_LEN];
                // Always consumes the full fixed-width field, whatever the string length, so the
                // next field starts at a fixed offset.
                for (Int32 i = 0; i < WIFI_SSID_LEN; i++)
                {
                    // Bytes go into a scratch buffer one at a time, so the terminator can be
                    // searched for only after the whole field is in hand.
                    tmp[i] = ParseByte(ref pkt.block, ref byte_);
                }
                // The text ends at the first zero byte. If the field has no zero, the whole field
                // is used. For example, the bytes "AB",0,"C" decode to "AB".
                wifiSSID_1 = Encoding.ASCII.GetString(tmp, 0, Array.IndexOf(tmp, (Byte)0) >= 0 ? Array.IndexOf(tmp, (Byte)0) : tmp.Length);

                // A fresh buffer for each field means no bytes from the previous field can remain
                // in this one.
                tmp = new Byte[WIFI_SSID_PASSWORD_LEN];
                for (Int32 i = 0; i < WIFI_SSID_PASSWORD_LEN; i++)
                {
                    tmp[i] = ParseByte(ref pkt.block, ref byte_);
                }
                wifiPassword_1 = Encoding.ASCII.GetString(tmp, 0, Array.IndexOf(tmp, (Byte)0) >= 0 ? Array.IndexOf(tmp, (Byte)0) : tmp.Length);

                tmp = new Byte[WIFI_SSID_LEN];
                for (Int32 i = 0; i < WIFI_SSID_LEN; i++)
                {
                    tmp[i] = ParseByte(ref pkt.block, ref byte_);
                }
                // The SSID and password fields alternate, SSID first, four times over, matching
                // the write order in ToByteArray.
                wifiSSID_2 = Encoding.ASCII.GetString(tmp, 0, Array.IndexOf(tmp, (Byte)0) >= 0 ? Array.IndexOf(tmp, (Byte)0) : tmp.Length);

                tmp = new Byte[WIFI_SSID_PASSWORD_LEN];
                for (Int32 i = 0; i < WIFI_SSID_PASSWORD_LEN; i++)
                {
                    tmp[i] = ParseByte(ref pkt.block, ref byte_);
                }
                wifiPassword_2 = Encoding.ASCII.GetString(tmp, 0, Array.IndexOf(tmp, (Byte)0) >= 0 ? Array.IndexOf(tmp, (Byte)0) : tmp.Length);

                tmp = new Byte[WIFI_SSID_LEN];
                for (Int32 i = 0; i < WIFI_SSID_LEN; i++)
                {
                    tmp[i] = ParseByte(ref pkt.block, ref byte_);
                }
                wifiSSID_3 = Encoding.ASCII.GetString(tmp, 0, Array.IndexOf(tmp, (Byte)0) >= 0 ? Array.IndexOf(tmp, (Byte)0) : tmp.Length);

                tmp = new Byte[WIFI_SSID_PASSWORD_LEN];
                for (Int32 i = 0; i < WIFI_SSID_PASSWORD_LEN; i++)
                {
                    tmp[i] = ParseByte(ref pkt.block, ref byte_);
                }
                wifiPassword_3 = Encoding.ASCII.GetString(tmp, 0, Array.IndexOf(tmp, (Byte)0) >= 0 ? Array.IndexOf(tmp, (Byte)0) : tmp.Length);

                tmp = new Byte[WIFI_SSID_LEN];
                for (Int32 i = 0; i < WIFI_SSID_LEN; i++)
                {
                    tmp[i] = ParseByte(ref pkt.block, ref byte_);
                }
                wifiSSID_4 = Encoding.ASCII.GetString(tmp, 0, Array.IndexOf(tmp, (Byte)0) >= 0 ? Array.IndexOf(tmp, (Byte)0) : tmp.Length);

                tmp = new Byte[WIFI_SSID_PASSWORD_LEN];
                for (Int32 i = 0; i < WIFI_SSID_PASSWORD_LEN; i++)
                {
                    tmp[i] = ParseByte(ref pkt.block, ref byte_);
                }
                wifiPassword_4 = Encoding.ASCII.GetString(tmp, 0, Array.IndexOf(tmp, (Byte)0) >= 0 ? Array.IndexOf(tmp, (Byte)0) : tmp.Length);

                tripLoggingEnabled
                    = ParseBool(ref pkt.block, ref byte_);
                // Raw seconds value, read without scaling.
                overspeedDebounceSec = ParseByte(ref pkt.block, ref byte_);
                tripServerCell
                    = ParseBool(ref pkt.block, ref byte_);
                // overspeedDebounceSec and tripServerCell sit between tripLoggingEnabled and
                // maxLogDays, then overspeedLockoutHours follows; this is the same sequence
                // ToByteArray writes.
                maxLogDays
                    = ParseByte(ref pkt.block, ref byte_);

                overspeedLockoutHours
                    = ParseByte(ref pkt.block, ref byte_);

                // ParseTagConfigs must consume the same bytes that ToByteArray writes between
                // overspeedLockoutHours and serverAckTimeoutSec. On the write side these are the
                // twelve packed tag configs followed by the four reserved fields.
                ParseTagConfigs(ref pkt.block, ref byte_);

                // After the tag configs and reserved fields come two single bytes, the
                // acknowledgement timeout and then the retry minutes, followed by the tier byte.
                // The enum cast accepts any byte, including one that matches no IsaDeploymentTier
                // member.
                serverAckTimeoutSec = ParseByte(ref pkt.block, ref byte_);
                serverRetryMinutes = ParseByte(ref pkt.block, ref byte_);

                // Deployment tier
                deploymentTier = (IsaDeploymentTier)ParseByte(ref pkt.block, ref byte_);

                // GNSS accuracy gates
                gnssMaxHorizontalAccuracyMm = ParseUInt32(ref pkt.block, ref byte_);
                // Both GNSS gates are read after the tier byte without checking the layout. Any
                // bytes after them, such as the 21 layout 2 padding bytes, are left unread.
                gnssMaxSpeedAccuracyMmS = ParseUInt32(ref pkt.block, ref byte_);

            }
            /// <summary>
            /// Serializes the block. The write order here is the wire layout and must match
            /// ParseBlock field for field.
            /// </summary>
            public Byte[] ToByteArray()
            {
                // The BinaryWriter appends to a growable MemoryStream that ToArray copies out at
                // the end, so the block's size is simply the sum of the writes below.
                MemoryStream packetBytes = new MemoryStream();
                BinaryWriter packetWriter
                    = new BinaryWriter(packetBytes);

                // The preamble goes first, so its layout value decides which trailing section is
                // emitted at the end.
                packetWriter.Write(preamble.ToByteArray());
                // Scales to tenths and caps at 255 so the value fits in one byte. For example,
                // 30.0 would be 300, which is sent as 255 (25.5 after parsing).
                packetWriter.Write((byte)Math.Min(hardBrakeThreshold * 10.0f, 255.0f));
                // Same scaling and cap for acceleration. The cast truncates, so 2.37 becomes 23.7,
                // is sent as 23 and parses back as 2.3.
                packetWriter.Write((byte)Math.Min(hardAccelThreshold * 10.0f, 255.0f));
                // BinaryWriter writes as many bytes as overspeedThreshold's declared type has, so
                // that type fixes this field's width on the wire.
                packetWriter.Write(overspeedThreshold);

                // Strings need to be null terminated
                Byte[] tmpArray = new Byte[WIFI_SSID_LEN];
                // Encoding.ASCII replaces characters outside ASCII with '?'. The byte count
                // therefore equals the character count.
                Byte[] tmpArray1 = Encoding.ASCII.GetBytes(wifiSSID_1);
                // Strings longer than 32 bytes are cut to 32. Bytes after the copied text stay
                // zero from the new array.
                Array.Copy(tmpArray1, 0, tmpArray, 0, Math.Min(tmpArray1.Length, 32));
                // The terminator goes at index min(length, 32), so WIFI_SSID_LEN must be larger
                // than 32 for that index to exist.
                tmpArray[Math.Min(tmpArray1.Length, 32)] = 0;
                // The whole WIFI_SSID_LEN buffer is written, padding included, so every SSID takes
                // the same width whatever the length of its text.
                packetWriter.Write(tmpArray);

                // A new zero-filled buffer for each field, so an empty password becomes a field of
                // zeros and no bytes carry over from the SSID.
                tmpArray = new Byte[WIFI_SSID_PASSWORD_LEN];
                tmpArray1 = Encoding.ASCII.GetBytes(wifiPassword_1);
                // Passwords are cut to 64 bytes. The terminator index of up to 64 requires
                // WIFI_SSID_PASSWORD_LEN to be larger than 64.
                Array.Copy(tmpArray1, 0, tmpArray, 0, Math.Min(tmpArray1.Length, 64));
                tmpArray[Math.Min(tmpArray1.Length, 64)] = 0;
                packetWriter.Write(tmpArray);

                // The remaining three pairs repeat the same pattern, SSID then password, with the
                // same 32 and 64 byte limits.
                tmpArray = new Byte[WIFI_SSID_LEN];
                tmpArray1 = Encoding.ASCII.GetBytes(wifiSSID_2);
                Array.Copy(tmpArray1, 0, tmpArray, 0, Math.Min(tmpArray1.Length, 32));
                tmpArray[Math.Min(tmpArray1.Length, 32)] = 0;
                packetWriter.Write(tmpArray);

                tmpArray = new Byte[WIFI_SSID_PASSWORD_LEN];
                tmpArray1 = Encoding.ASCII.GetBytes(wifiPassword_2);
                Array.Copy(tmpArray1, 0, tmpArray, 0, Math.Min(tmpArray1.Length, 64));
                tmpArray[Math.Min(tmpArray1.Length, 64)] = 0;
                packetWriter.Write(tmpArray);

                tmpArray = new Byte[WIFI_SSID_LEN];
                tmpArray1 = Encoding.ASCII.GetBytes(wifiSSID_3);
                Array.Copy(tmpArray1, 0, tmpArray, 0, Math.Min(tmpArray1.Length, 32));
                tmpArray[Math.Min(tmpArray1.Length, 32)] = 0;
                packetWriter.Write(tmpArray);

                tmpArray = new Byte[WIFI_SSID_PASSWORD_LEN];
                tmpArray1 = Encoding.ASCII.GetBytes(wifiPassword_3);
                Array.Copy(tmpArray1, 0, tmpArray, 0, Math.Min(tmpArray1.Length, 64));
                tmpArray[Math.Min(tmpArray1.Length, 64)] = 0;
                packetWriter.Write(tmpArray);

                tmpArray = new Byte[WIFI_SSID_LEN];
                tmpArray1 = Encoding.ASCII.GetBytes(wifiSSID_4);
                Array.Copy(tmpArray1, 0, tmpArray, 0, Math.Min(tmpArray1.Length, 32));
                tmpArray[Math.Min(tmpArray1.Length, 32)] = 0;
                packetWriter.Write(tmpArray);

                tmpArray = new Byte[WIFI_SSID_PASSWORD_LEN];
                tmpArray1 = Encoding.ASCII.GetBytes(wifiPassword_4);
                Array.Copy(tmpArray1, 0, tmpArray, 0, Math.Min(tmpArray1.Length, 64));
                tmpArray[Math.Min(tmpArray1.Length, 64)] = 0;
                packetWriter.Write(tmpArray);

                // BinaryWriter writes a bool as one byte (1 or 0), which matches the single byte
                // that ParseBool reads.
                packetWriter.Write(tripLoggingEnabled);
                // overspeedDebounceSec, maxLogDays and overspeedLockoutHours are written at their
                // declared type's width, while ParseBlock reads one byte for each, so each must
                // stay a one-byte type.
                packetWriter.Write(overspeedDebounceSec);
                packetWriter.Write(tripServerCell);
                packetWriter.Write(maxLogDays);
                packetWriter.Write(overspeedLockoutHours);

                // The twelve packed tag configs must stay in this order: Gnss2, GnssST, GnssLT,
                // GnssAN, AdasLC2, AdasLP2, Event2, Debug, SwVer, VCanD, VmsmI, VmsmG.
                // ParseTagConfigs reads them back by position.
                packetWriter.Write(PackIsaTagConfig(
                    isaTagConfigGnss2_RecordEnabled,
                    isaTagConfigGnss2_CellTransmit,
                    isaTagConfigGnss2_LsListenerTransmit,
                    isaTagConfigGnss2_RecordFrequency,
                    isaTagConfigGnss2_LsTxFrequency));
                packetWriter.Write(PackIsaTagConfig(
                    isaTagConfigGnssST_RecordEnabled,
                    isaTagConfigGnssST_CellTransmit,
                    isaTagConfigGnssST_LsListenerTransmit,
                    isaTagConfigGnssST_RecordFrequency,
                    isaTagConfigGnssST_LsTxFrequency));
                packetWriter.Write(PackIsaTagConfig(
                    isaTagConfigGnssLT_RecordEnabled,
                    isaTagConfigGnssLT_CellTransmit,
                    isaTagConfigGnssLT_LsListenerTransmit,
                    isaTagConfigGnssLT_RecordFrequency,
                    isaTagConfigGnssLT_LsTxFrequency));
                packetWriter.Write(PackIsaTagConfig(
                    isaTagConfigGnssAN_RecordEnabled,
                    isaTagConfigGnssAN_CellTransmit,
                    isaTagConfigGnssAN_LsListenerTransmit,
                    isaTagConfigGnssAN_RecordFrequency,
                    isaTagConfigGnssAN_LsTxFrequency));

                // The two ADAS groups follow the four GNSS groups; moving either call would hand
                // ParseTagConfigs another group's bytes.
                packetWriter.Write(PackIsaTagConfig(
                    isaTagConfigAdasLC2_RecordEnabled,
                    isaTagConfigAdasLC2_CellTransmit,
                    isaTagConfigAdasLC2_LsListenerTransmit,
                    isaTagConfigAdasLC2_RecordFrequency,
                    isaTagConfigAdasLC2_LsTxFrequency));
                packetWriter.Write(PackIsaTagConfig(
                    isaTagConfigAdasLP2_RecordEnabled,
                    isaTagConfigAdasLP2_CellTransmit,
                    isaTagConfigAdasLP2_LsListenerTransmit,
                    isaTagConfigAdasLP2_RecordFrequency,
                    isaTagConfigAdasLP2_LsTxFrequency));

                // Event2 and the groups after it take the same five arguments in the same order:
                // enabled, cell, listener, record frequency, transmit frequency.
                packetWriter.Write(PackIsaTagConfig(
                    isaTagConfigEvent2_RecordEnabled,
                    isaTagConfigEvent2_CellTransmit,
                    isaTagConfigEvent2_LsListenerTransmit,
                    isaTagConfigEvent2_RecordFrequency,
                    isaTagConfigEvent2_LsTxFrequency));
                packetWriter.Write(PackIsaTagConfig(
                    isaTagConfigDebug_RecordEnabled,
                    isaTagConfigDebug_CellTransmit,
                    isaTagConfigDebug_LsListenerTransmit,
                    isaTagConfigDebug_RecordFrequency,
                    isaTagConfigDebug_LsTxFrequency));
                packetWriter.Write(PackIsaTagConfig(
                    isaTagConfigSwVer_RecordEnabled,
                    isaTagConfigSwVer_CellTransmit,
                    isaTagConfigSwVer_LsListenerTransmit,
                    isaTagConfigSwVer_RecordFrequency,
                    isaTagConfigSwVer_LsTxFrequency));
                packetWriter.Write(PackIsaTagConfig(
                    isaTagConfigVCanD_RecordEnabled,
                    isaTagConfigVCanD_CellTransmit,
                    isaTagConfigVCanD_LsListenerTransmit,
                    isaTagConfigVCanD_RecordFrequency,
                    isaTagConfigVCanD_LsTxFrequency));
                packetWriter.Write(PackIsaTagConfig(
                    isaTagConfigVmsmI_RecordEnabled,
                    isaTagConfigVmsmI_CellTransmit,
                    isaTagConfigVmsmI_LsListenerTransmit,
                    isaTagConfigVmsmI_RecordFrequency,
                    isaTagConfigVmsmI_LsTxFrequency));
                packetWriter.Write(PackIsaTagConfig(
                    isaTagConfigVmsmG_RecordEnabled,
                    isaTagConfigVmsmG_CellTransmit,
                    isaTagConfigVmsmG_LsListenerTransmit,
                    isaTagConfigVmsmG_RecordFrequency,
                    isaTagConfigVmsmG_LsTxFrequency));
                // The reserved fields are written back as held, so values read from a device are
                // carried through unchanged.
                packetWriter.Write(isaTagReserved1);
                packetWriter.Write(isaTagReserved2);
                packetWriter.Write(isaTagReserved3);
                packetWriter.Write(isaTagReserved4);

                // Both are bytes and take one byte each, the same widths ParseBlock reads with
                // ParseByte.
                packetWriter.Write(serverAckTimeoutSec);
                packetWriter.Write(serverRetryMinutes);
                // Deployment tier
                packetWriter.Write((Byte)deploymentTier);

                // Layout 1 trailing padding: 29 bytes.
                if (preamble.layout == 1)
                {
                    // Both layouts end with the same number of bytes after the tier byte: 29
                    // padding bytes for layout 1, and 4 + 4 + 21 = 29 for layout 2.
                    packetWriter.Write(new Byte[29]);
                }
                // Layout 2+ trailing GNSS accuracy fields + reserved padding.
                if (preamble.layout >= 2)
                {
                    // BinaryWriter writes each UInt32 as 4 little-endian bytes.
                    packetWriter.Write(gnssMaxHorizontalAccuracyMm);
                    packetWriter.Write(gnssMaxSpeedAccuracyMmS);
                    // Layouts above 2 get the two GNSS fields with no padding after them, so any
                    // extra fields for those layouts must be appended here.
                    if (preamble.layout == 2)
                    {
                        // Zero bytes that bring the layout 2 tail to 29 bytes; ParseBlock stops
                        // after the two GNSS fields and does not read them.
                        packetWriter.Write(new Byte[21]);
                    }
                }

                // The result is not checked against preamble.length. The sizes of the fields above
                // alone decide the output length.
                return packetBytes.ToArray();
            }
            #endregion
        }

    }
}
