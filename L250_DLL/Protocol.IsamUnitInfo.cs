/*
 * Maps device configuration, unit information and service information blocks to .NET objects for
 * the protocol layer. The IsamConfiguration portion turns each of twelve ISA tag settings into one
 * 32-bit word and back. It reads twelve such words plus four reserved words in a fixed order from
 * a device block, supplies defaults, and compares two configurations field by field, with more
 * fields checked as the other object's preamble layout number rises. IsamUnitInfo walks a received
 * packet's block with one running index, reading the preamble, then fixed-width text fields, then
 * a trailing 32-bit serial. IsamServiceInfo holds lockout and service dates, daylight-saving
 * transition dates and a timezone offset, and fills them with computed defaults when it is
 * constructed.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using SerDeviceComm;
using System.Collections;
using System.Reflection;

namespace L250_DLL
{
    // Protocol Layout Equivalent for Device
    public partial class Protocol
    {
        /// <summary>
        ///   ISA configuration block.
        /// </summary>
        public partial class IsamConfiguration : PropertyChangedNotifierClass<IsamConfiguration>, ICloneable,
                                                 IEquatable<IsamConfiguration>
        {
            #region ISA Tag Configuration (ISATAGCONFIG bit-packed uint32_t helpers)

            // Parse the 12 tag config uint32_t blocks and the 4 reserved words from a device block
            private void ParseTagConfigs(ref byte[] block, ref int index)
            {
                // Scratch outputs reused for every word. Each UnpackIsaTagConfig call overwrites
                // all five before they are copied into one tag's fields, so no value carries over
                // from one tag to the next.
                bool rec, cell, ls; uint recFreq; ushort lsFreq;

                // ParseUInt32 advances the shared index past each word, so the twelve tag words
                // must be read in exactly this order: Gnss2, GnssST, GnssLT, GnssAN, AdasLC2,
                // AdasLP2, Event2, Debug, SwVer, VCanD, VmsmI, VmsmG. Swapping two of these pairs
                // would assign each word to the wrong tag without raising any error.
                UnpackIsaTagConfig(ParseUInt32(ref block, ref index), out rec, out cell, out ls, out recFreq, out lsFreq);
                isaTagConfigGnss2_RecordEnabled = rec; isaTagConfigGnss2_CellTransmit = cell; isaTagConfigGnss2_LsListenerTransmit = ls; isaTagConfigGnss2_RecordFrequency = recFreq; isaTagConfigGnss2_LsTxFrequency = lsFreq;

                UnpackIsaTagConfig(ParseUInt32(ref block, ref index), out rec, out cell, out ls, out recFreq, out lsFreq);
                isaTagConfigGnssST_RecordEnabled = rec; isaTagConfigGnssST_CellTransmit = cell; isaTagConfigGnssST_LsListenerTransmit = ls; isaTagConfigGnssST_RecordFrequency = recFreq; isaTagConfigGnssST_LsTxFrequency = lsFreq;

                UnpackIsaTagConfig(ParseUInt32(ref block, ref index), out rec, out cell, out ls, out recFreq, out lsFreq);
                isaTagConfigGnssLT_RecordEnabled = rec; isaTagConfigGnssLT_CellTransmit = cell; isaTagConfigGnssLT_LsListenerTransmit = ls; isaTagConfigGnssLT_RecordFrequency = recFreq; isaTagConfigGnssLT_LsTxFrequency = lsFreq;

                UnpackIsaTagConfig(ParseUInt32(ref block, ref index), out rec, out cell, out ls, out recFreq, out lsFreq);
                isaTagConfigGnssAN_RecordEnabled = rec; isaTagConfigGnssAN_CellTransmit = cell; isaTagConfigGnssAN_LsListenerTransmit = ls; isaTagConfigGnssAN_RecordFrequency = recFreq; isaTagConfigGnssAN_LsTxFrequency = lsFreq;

                UnpackIsaTagConfig(ParseUInt32(ref block, ref index), out rec, out cell, out ls, out recFreq, out lsFreq);
                isaTagConfigAdasLC2_RecordEnabled = rec; isaTagConfigAdasLC2_CellTransmit = cell; isaTagConfigAdasLC2_LsListenerTransmit = ls; isaTagConfigAdasLC2_RecordFrequency = recFreq; isaTagConfigAdasLC2_LsTxFrequency = lsFreq;

                UnpackIsaTagConfig(ParseUInt32(ref block, ref index), out rec, out cell, out ls, out recFreq, out lsFreq);
                isaTagConfigAdasLP2_RecordEnabled = rec; isaTagConfigAdasLP2_CellTransmit = cell; isaTagConfigAdasLP2_LsListenerTransmit = ls; isaTagConfigAdasLP2_RecordFrequency = recFreq; isaTagConfigAdasLP2_LsTxFrequency = lsFreq;

                UnpackIsaTagConfig(ParseUInt32(ref block, ref index), out rec, out cell, out ls, out recFreq, out lsFreq);
                isaTagConfigEvent2_RecordEnabled = rec; isaTagConfigEvent2_CellTransmit = cell; isaTagConfigEvent2_LsListenerTransmit = ls; isaTagConfigEvent2_RecordFrequency = recFreq; isaTagConfigEvent2_LsTxFrequency = lsFreq;

                UnpackIsaTagConfig(ParseUInt32(ref block, ref index), out rec, out cell, out ls, out recFreq, out lsFreq);
                isaTagConfigDebug_RecordEnabled = rec; isaTagConfigDebug_CellTransmit = cell; isaTagConfigDebug_LsListenerTransmit = ls; isaTagConfigDebug_RecordFrequency = recFreq; isaTagConfigDebug_LsTxFrequency = lsFreq;

                UnpackIsaTagConfig(ParseUInt32(ref block, ref index), out rec, out cell, out ls, out recFreq, out lsFreq);
                isaTagConfigSwVer_RecordEnabled = rec; isaTagConfigSwVer_CellTransmit = cell; isaTagConfigSwVer_LsListenerTransmit = ls; isaTagConfigSwVer_RecordFrequency = recFreq; isaTagConfigSwVer_LsTxFrequency = lsFreq;

                UnpackIsaTagConfig(ParseUInt32(ref block, ref index), out rec, out cell, out ls, out recFreq, out lsFreq);
                isaTagConfigVCanD_RecordEnabled = rec; isaTagConfigVCanD_CellTransmit = cell; isaTagConfigVCanD_LsListenerTransmit = ls; isaTagConfigVCanD_RecordFrequency = recFreq; isaTagConfigVCanD_LsTxFrequency = lsFreq;

                UnpackIsaTagConfig(ParseUInt32(ref block, ref index), out rec, out cell, out ls, out recFreq, out lsFreq);
                isaTagConfigVmsmI_RecordEnabled = rec; isaTagConfigVmsmI_CellTransmit = cell; isaTagConfigVmsmI_LsListenerTransmit = ls; isaTagConfigVmsmI_RecordFrequency = recFreq; isaTagConfigVmsmI_LsTxFrequency = lsFreq;

                UnpackIsaTagConfig(ParseUInt32(ref block, ref index), out rec, out cell, out ls, out recFreq, out lsFreq);
                isaTagConfigVmsmG_RecordEnabled = rec; isaTagConfigVmsmG_CellTransmit = cell; isaTagConfigVmsmG_LsListenerTransmit = ls; isaTagConfigVmsmG_RecordFrequency = recFreq; isaTagConfigVmsmG_LsTxFrequency = lsFreq;

                // The four reserved words are kept as raw values rather than unpacked, and
                // IsaTagConfigFieldsEqual compares them, so two blocks that differ only here still
                // count as unequal. In total sixteen 32-bit words are consumed, and the caller's
                // index ends just past the last one.
                isaTagReserved1 = ParseUInt32(ref block, ref index);
                isaTagReserved2 = ParseUInt32(ref block, ref index);
                isaTagReserved3 = ParseUInt32(ref block, ref index);
                isaTagReserved4 = ParseUInt32(ref block, ref index);
            }

            // Set default values for all tag config fields
            private void SetDefaultIsaTagConfigValues()
            {
                // Every tag starts with recording enabled and both frequencies at zero. Of the
                // twelve tags, only Event2, SwVer and VmsmG also default to cell and LS listener
                // transmit on; the rest have both switched off.
                isaTagConfigGnss2_RecordEnabled = true; isaTagConfigGnss2_CellTransmit = false; isaTagConfigGnss2_LsListenerTransmit = false; isaTagConfigGnss2_RecordFrequency = 0; isaTagConfigGnss2_LsTxFrequency = 0;
                isaTagConfigGnssST_RecordEnabled = true; isaTagConfigGnssST_CellTransmit = false; isaTagConfigGnssST_LsListenerTransmit = false; isaTagConfigGnssST_RecordFrequency = 0; isaTagConfigGnssST_LsTxFrequency = 0;
                isaTagConfigGnssLT_RecordEnabled = true; isaTagConfigGnssLT_CellTransmit = false; isaTagConfigGnssLT_LsListenerTransmit = false; isaTagConfigGnssLT_RecordFrequency = 0; isaTagConfigGnssLT_LsTxFrequency = 0;
                isaTagConfigGnssAN_RecordEnabled = true; isaTagConfigGnssAN_CellTransmit = false; isaTagConfigGnssAN_LsListenerTransmit = false; isaTagConfigGnssAN_RecordFrequency = 0; isaTagConfigGnssAN_LsTxFrequency = 0;
                isaTagConfigAdasLC2_RecordEnabled = true; isaTagConfigAdasLC2_CellTransmit = false; isaTagConfigAdasLC2_LsListenerTransmit = false; isaTagConfigAdasLC2_RecordFrequency = 0; isaTagConfigAdasLC2_LsTxFrequency = 0;
                isaTagConfigAdasLP2_RecordEnabled = true; isaTagConfigAdasLP2_CellTransmit = false; isaTagConfigAdasLP2_LsListenerTransmit = false; isaTagConfigAdasLP2_RecordFrequency = 0; isaTagConfigAdasLP2_LsTxFrequency = 0;
                isaTagConfigEvent2_RecordEnabled = true; isaTagConfigEvent2_CellTransmit = true; isaTagConfigEvent2_LsListenerTransmit = true; isaTagConfigEvent2_RecordFrequency = 0; isaTagConfigEvent2_LsTxFrequency = 0;
                isaTagConfigDebug_RecordEnabled = true; isaTagConfigDebug_CellTransmit = false; isaTagConfigDebug_LsListenerTransmit = false; isaTagConfigDebug_RecordFrequency = 0; isaTagConfigDebug_LsTxFrequency = 0;
                isaTagConfigSwVer_RecordEnabled = true; isaTagConfigSwVer_CellTransmit = true; isaTagConfigSwVer_LsListenerTransmit = true; isaTagConfigSwVer_RecordFrequency = 0; isaTagConfigSwVer_LsTxFrequency = 0;
                isaTagConfigVCanD_RecordEnabled = true; isaTagConfigVCanD_CellTransmit = false; isaTagConfigVCanD_LsListenerTransmit = false; isaTagConfigVCanD_RecordFrequency = 0; isaTagConfigVCanD_LsTxFrequency = 0;
                isaTagConfigVmsmI_RecordEnabled = true; isaTagConfigVmsmI_CellTransmit = false; isaTagConfigVmsmI_LsListenerTransmit = false; isaTagConfigVmsmI_RecordFrequency = 0; isaTagConfigVmsmI_LsTxFrequency = 0;
                isaTagConfigVmsmG_RecordEnabled = true; isaTagConfigVmsmG_CellTransmit = true; isaTagConfigVmsmG_LsListenerTransmit = true; isaTagConfigVmsmG_RecordFrequency = 0; isaTagConfigVmsmG_LsTxFrequency = 0;
                // Reserved words are cleared, so a default object compares equal only to a
                // configuration whose reserved words are also zero.
                isaTagReserved1 = 0; isaTagReserved2 = 0; isaTagReserved3 = 0; isaTagReserved4 = 0;
            }

            /// <summary>
            /// Builds a new instance through the copying constructor, so which members end up
            /// shared or duplicated depends on that constructor.
            /// </summary>
            public object Clone()
            {
                return new IsamConfiguration(this);
            }

            // Compare configuration fields between two IsamConfiguration objects, depending on the layout
            public bool Equals(IsamConfiguration other)
            {
                // A null argument is never equal. Checking reference identity next lets an object
                // compared with itself succeed without touching any fields.
                if (other == null)
                    return false;
                if (ReferenceEquals(this, other))
                    return true;

                // Both preambles are needed for the magic number and layout checks below, so if
                // either is missing the objects are unequal, even when both sides lack one.
                if (preamble == null || other.preamble == null)
                    return false;
                // These base fields are compared for every layout. The two thresholds are floats
                // and match when within 0.001 of each other, so 2.5000 and 2.5004 are equal while
                // 2.500 and 2.502 are not. Wi-Fi strings go through NullTerminatedEquals, so
                // padding after the first zero character does not matter.
                if (!(preamble.magicNumber == other.preamble.magicNumber &&
                      Math.Abs(hardAccelThreshold - other.hardAccelThreshold) < 0.001f &&
                      Math.Abs(hardBrakeThreshold - other.hardBrakeThreshold) < 0.001f &&
                      overspeedThreshold == other.overspeedThreshold &&
                      NullTerminatedEquals(wifiSSID_1, other.wifiSSID_1) &&
                      NullTerminatedEquals(wifiPassword_1, other.wifiPassword_1) &&
                      NullTerminatedEquals(wifiSSID_2, other.wifiSSID_2) &&
                      NullTerminatedEquals(wifiPassword_2, other.wifiPassword_2) &&
                      NullTerminatedEquals(wifiSSID_3, other.wifiSSID_3) &&
                      NullTerminatedEquals(wifiPassword_3, other.wifiPassword_3) &&
                      NullTerminatedEquals(wifiSSID_4, other.wifiSSID_4) &&
                      NullTerminatedEquals(wifiPassword_4, other.wifiPassword_4)))
                    return false;

                // MES field comparisons (layout >= 1)
                if (other.preamble.layout >= 1)
                {
                    // These fields, including every ISA tag word, are checked only when the
                    // argument's layout is 1 or higher; at layout 0, two objects that differ only
                    // here compare equal. The gate reads the argument's layout, so the set of
                    // fields compared depends on which object is passed as other.
                    if (tripLoggingEnabled != other.tripLoggingEnabled ||
                        overspeedDebounceSec != other.overspeedDebounceSec ||
                        tripServerCell != other.tripServerCell ||
                        maxLogDays != other.maxLogDays ||
                        overspeedLockoutHours != other.overspeedLockoutHours ||
                        !IsaTagConfigFieldsEqual(other) ||
                        serverAckTimeoutSec != other.serverAckTimeoutSec ||
                        serverRetryMinutes != other.serverRetryMinutes ||
                        deploymentTier != other.deploymentTier)
                        return false;
                }

                // Extended VABM field comparisons (layout >= 2)
                if (other.preamble.layout >= 2)
                {
                    // Layout 2 and above adds the two GNSS accuracy limits. Because the gates are
                    // cumulative, a layout 2 comparison also covers every layout 1 field.
                    if (gnssMaxHorizontalAccuracyMm != other.gnssMaxHorizontalAccuracyMm ||
                        gnssMaxSpeedAccuracyMmS != other.gnssMaxSpeedAccuracyMmS)
                        return false;
                }

                // Reaching here means every field required by the argument's layout matched.
                return true;
            }

            // Compare all isaTagConfig fields between two configurations
            private bool IsaTagConfigFieldsEqual(IsamConfiguration other)
            {
                // Tags are compared in the same order used by ParseTagConfigs and
                // SetDefaultIsaTagConfigValues. A tag added to one of these three lists has to be
                // added to the other two, or it will be parsed but ignored by equality, or the
                // reverse.
                return isaTagConfigGnss2_RecordEnabled == other.isaTagConfigGnss2_RecordEnabled &&
                       isaTagConfigGnss2_CellTransmit == other.isaTagConfigGnss2_CellTransmit &&
                       isaTagConfigGnss2_LsListenerTransmit == other.isaTagConfigGnss2_LsListenerTransmit &&
                       isaTagConfigGnss2_RecordFrequency == other.isaTagConfigGnss2_RecordFrequency &&
                       isaTagConfigGnss2_LsTxFrequency == other.isaTagConfigGnss2_LsTxFrequency &&
                       isaTagConfigGnssST_RecordEnabled == other.isaTagConfigGnssST_RecordEnabled &&
                       isaTagConfigGnssST_CellTransmit == other.isaTagConfigGnssST_CellTransmit &&
                       isaTagConfigGnssST_LsListenerTransmit == other.isaTagConfigGnssST_LsListenerTransmit &&
                       isaTagConfigGnssST_RecordFrequency == other.isaTagConfigGnssST_RecordFrequency &&
                       isaTagConfigGnssST_LsTxFrequency == other.isaTagConfigGnssST_LsTxFrequency &&
                       isaTagConfigGnssLT_RecordEnabled == other.isaTagConfigGnssLT_RecordEnabled &&
                       isaTagConfigGnssLT_CellTransmit == other.isaTagConfigGnssLT_CellTransmit &&
                       isaTagConfigGnssLT_LsListenerTransmit == other.isaTagConfigGnssLT_LsListenerTransmit &&
                       isaTagConfigGnssLT_RecordFrequency == other.isaTagConfigGnssLT_RecordFrequency &&
                       isaTagConfigGnssLT_LsTxFrequency == other.isaTagConfigGnssLT_LsTxFrequency &&
                       isaTagConfigGnssAN_RecordEnabled == other.isaTagConfigGnssAN_RecordEnabled &&
                       isaTagConfigGnssAN_CellTransmit == other.isaTagConfigGnssAN_CellTransmit &&
                       isaTagConfigGnssAN_LsListenerTransmit == other.isaTagConfigGnssAN_LsListenerTransmit &&
                       isaTagConfigGnssAN_RecordFrequency == other.isaTagConfigGnssAN_RecordFrequency &&
                       isaTagConfigGnssAN_LsTxFrequency == other.isaTagConfigGnssAN_LsTxFrequency &&
                       isaTagConfigAdasLC2_RecordEnabled == other.isaTagConfigAdasLC2_RecordEnabled &&
                       isaTagConfigAdasLC2_CellTransmit == other.isaTagConfigAdasLC2_CellTransmit &&
                       isaTagConfigAdasLC2_LsListenerTransmit == other.isaTagConfigAdasLC2_LsListenerTransmit &&
                       isaTagConfigAdasLC2_RecordFrequency == other.isaTagConfigAdasLC2_RecordFrequency &&
                       isaTagConfigAdasLC2_LsTxFrequency == other.isaTagConfigAdasLC2_LsTxFrequency &&
                       isaTagConfigAdasLP2_RecordEnabled == other.isaTagConfigAdasLP2_RecordEnabled &&
                       isaTagConfigAdasLP2_CellTransmit == other.isaTagConfigAdasLP2_CellTransmit &&
                       isaTagConfigAdasLP2_LsListenerTransmit == other.isaTagConfigAdasLP2_LsListenerTransmit &&
                       isaTagConfigAdasLP2_RecordFrequency == other.isaTagConfigAdasLP2_RecordFrequency &&
                       isaTagConfigAdasLP2_LsTxFrequency == other.isaTagConfigAdasLP2_LsTxFrequency &&
                       isaTagConfigEvent2_RecordEnabled == other.isaTagConfigEvent2_RecordEnabled &&
                       isaTagConfigEvent2_CellTransmit == other.isaTagConfigEvent2_CellTransmit &&
                       isaTagConfigEvent2_LsListenerTransmit == other.isaTagConfigEvent2_LsListenerTransmit &&
                       isaTagConfigEvent2_RecordFrequency == other.isaTagConfigEvent2_RecordFrequency &&
                       isaTagConfigEvent2_LsTxFrequency == other.isaTagConfigEvent2_LsTxFrequency &&
                       isaTagConfigDebug_RecordEnabled == other.isaTagConfigDebug_RecordEnabled &&
                       isaTagConfigDebug_CellTransmit == other.isaTagConfigDebug_CellTransmit &&
                       isaTagConfigDebug_LsListenerTransmit == other.isaTagConfigDebug_LsListenerTransmit &&
                       isaTagConfigDebug_RecordFrequency == other.isaTagConfigDebug_RecordFrequency &&
                       isaTagConfigDebug_LsTxFrequency == other.isaTagConfigDebug_LsTxFrequency &&
                       isaTagConfigSwVer_RecordEnabled == other.isaTagConfigSwVer_RecordEnabled &&
                       isaTagConfigSwVer_CellTransmit == other.isaTagConfigSwVer_CellTransmit &&
                       isaTagConfigSwVer_LsListenerTransmit == other.isaTagConfigSwVer_LsListenerTransmit &&
                       isaTagConfigSwVer_RecordFrequency == other.isaTagConfigSwVer_RecordFrequency &&
                       isaTagConfigSwVer_LsTxFrequency == other.isaTagConfigSwVer_LsTxFrequency &&
                       isaTagConfigVCanD_RecordEnabled == other.isaTagConfigVCanD_RecordEnabled &&
                       isaTagConfigVCanD_CellTransmit == other.isaTagConfigVCanD_CellTransmit &&
                       isaTagConfigVCanD_LsListenerTransmit == other.isaTagConfigVCanD_LsListenerTransmit &&
                       isaTagConfigVCanD_RecordFrequency == other.isaTagConfigVCanD_RecordFrequency &&
                       isaTagConfigVCanD_LsTxFrequency == other.isaTagConfigVCanD_LsTxFrequency &&
                       isaTagConfigVmsmI_RecordEnabled == other.isaTagConfigVmsmI_RecordEnabled &&
                       isaTagConfigVmsmI_CellTransmit == other.isaTagConfigVmsmI_CellTransmit &&
                       isaTagConfigVmsmI_LsListenerTransmit == other.isaTagConfigVmsmI_LsListenerTransmit &&
                       isaTagConfigVmsmI_RecordFrequency == other.isaTagConfigVmsmI_RecordFrequency &&
                       isaTagConfigVmsmI_LsTxFrequency == other.isaTagConfigVmsmI_LsTxFrequency &&
                       isaTagConfigVmsmG_RecordEnabled == other.isaTagConfigVmsmG_RecordEnabled &&
                       isaTagConfigVmsmG_CellTransmit == other.isaTagConfigVmsmG_CellTransmit &&
                       isaTagConfigVmsmG_LsListenerTransmit == other.isaTagConfigVmsmG_LsListenerTransmit &&
                       isaTagConfigVmsmG_RecordFrequency == other.isaTagConfigVmsmG_RecordFrequency &&
                       isaTagConfigVmsmG_LsTxFrequency == other.isaTagConfigVmsmG_LsTxFrequency &&
                       isaTagReserved1 == other.isaTagReserved1 &&
                       isaTagReserved2 == other.isaTagReserved2 &&
                       isaTagReserved3 == other.isaTagReserved3 &&
                       isaTagReserved4 == other.isaTagReserved4;
            }

            // Pack a tag config descriptor into a single uint32_t wire value
            private static uint PackIsaTagConfig(bool recordEnabled, bool cellTransmit,
                bool lsListenerTransmit, uint recordFrequencyMsec, ushort lsTxFrequencySec)
            {
                // Range checks run before any bit is set, so an out-of-range argument throws
                // ArgumentOutOfRangeException instead of being silently truncated. 1048575 is 2^20
                // - 1, the largest value that fits the 20-bit record frequency field. 511 is the
                // largest 9-bit value, allowed for the LS transmit frequency.
                if (recordFrequencyMsec > 1048575u)
                    throw new System.ArgumentOutOfRangeException("recordFrequencyMsec", "ISA tag record frequency must be 0 - 1,048,575 ms.");
                if (lsTxFrequencySec > 511)
                    throw new System.ArgumentOutOfRangeException("lsTxFrequencySec", "ISA tag LS transmit frequency must be 0 - 511 seconds.");

                // Each flag sets only its own mask bit. The LS frequency is shifted into place and
                // then masked, and the record frequency fills the low 20 bits. Example:
                // recordEnabled true, the other flags false, 1000 ms and 0 s gives
                // RECORD_ENABLE_MASK | 1000.
                uint packed = 0u;
                if (recordEnabled) packed |= RECORD_ENABLE_MASK;
                if (cellTransmit) packed |= CELL_TRANSMIT_MASK;
                if (lsListenerTransmit) packed |= LS_TRANSMIT_MASK;
                packed |= ((uint)lsTxFrequencySec << LS_TX_FREQ_SHIFT) & LS_TX_FREQ_MASK;
                packed |= recordFrequencyMsec & 1048575u;
                return packed;
            }

            // Unpack a uint32_t wire value into descriptor fields
            private static void UnpackIsaTagConfig(uint value, out bool recordEnabled,
                out bool cellTransmit, out bool lsListenerTransmit,
                out uint recordFrequencyMsec, out ushort lsTxFrequencySec)
            {
                // Reads the same masks and shift that PackIsaTagConfig writes, so any change to
                // the bit layout has to be made in both methods together. Bits set outside these
                // masks and the low 20 bits have no output here, so they are not kept once a word
                // is unpacked.
                recordEnabled = (value & RECORD_ENABLE_MASK) != 0;
                cellTransmit = (value & CELL_TRANSMIT_MASK) != 0;
                lsListenerTransmit = (value & LS_TRANSMIT_MASK) != 0;
                // Masking first and then shifting down returns the field as a plain count of
                // seconds, so a word packed with 30 seconds yields 30.
                lsTxFrequencySec = (ushort)((value & LS_TX_FREQ_MASK) >> LS_TX_FREQ_SHIFT);
                // No shift is needed because the record frequency occupies bits 0 to 19, so the
                // result always lies between 0 and 1,048,575.
                recordFrequencyMsec = value & 1048575u;
            }
            #endregion
            // --- End ISA Tag Configuration -----------------------------------------------------------------------

            // Compare two strings that are semantically equal but may have differing null-terminator layouts
            private static bool NullTerminatedEquals(string a, string b)
            {
                // Treat null as equivalent to empty string
                if (a == null) return b == null || b.Length == 0 || b[0] == '\0';
                // Two nulls were already treated as equal on the line above. Here only b is null,
                // so a matches only if it is empty or starts with a zero character: "\0abc"
                // matches, "abc" does not.
                if (b == null) return a.Length == 0 || a[0] == '\0';

                // Find the effective length of each string (content before first null terminator, or full length)
                int aLen = a.IndexOf('\0');
                int bLen = b.IndexOf('\0');
                // IndexOf returns -1 when there is no zero character, and then the whole string
                // counts as content. Example: a = "ab\0zz" and b = "ab" both have effective length
                // 2, so only "ab" is compared and they are equal; anything after the first zero is
                // ignored.
                if (aLen < 0) aLen = a.Length;
                if (bLen < 0) bLen = b.Length;

                // Different effective lengths decide the result without comparing any characters.
                if (aLen != bLen) return false;
                // Only the first aLen characters of each string are compared. This overload of
                // string.Compare uses the current culture's comparison rules, not an ordinal
                // comparison.
                return string.Compare(a, 0, b, 0, aLen) == 0;
            }

            /// <summary>
            /// Reflection-based dump for diagnostics. The public property list is fetched on the
            /// first call and cached in _PropertyInfos. Each property then prints as "Name: value",
            /// with null shown as (null).
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    // After the property's own line, sequences such as arrays print one extra line
                    // per element, numbered from 0. Strings are excluded because they would
                    // otherwise enumerate character by character.
                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(String))
                    {
                        int i = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine((i++).ToString() + ": " + item.ToString());
                    }
                }

                // The dashed separator ends every dump, even one with no properties.
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
        }

        /// <summary>
        ///   Unit Information layout for communications between the VMS and the PC.
        /// </summary>
        [Serializable]
        public class IsamUnitInfo : PropertyChangedNotifierClass<IsamUnitInfo>
        {
            /// <summary>
            /// Fixed wire widths, in bytes, of the text fields in the unit info block. ParseBlock
            /// reads exactly this many bytes per field whatever the length of the text, so changing
            /// any width shifts every later field.
            /// </summary>
            private const int ISAM_SERIAL_NUM_LEN = 15;
            private const int ISAM_PART_NUM_LEN = 15;
            private const int CELL_IMEI_LEN = 16;
            private const int CELL_ICCID_LEN = 21;
            private const int SW_VERSION_SIZE = 15;
            private const int MAP_VERSION_SIZE = 30;

            /// <summary>
            /// Set to unit-info defaults by the parameterless constructor and parsed in place by
            /// ParseBlock.
            /// </summary>
            public Protocol.BlockPreamble preamble { get; set; }
            public string manufacturingSerialNumber { get; set; }
            public string partNumber { get; set; }
            public string uBootVersion { get; set; }
            public string linuxVersion { get; set; }
            public string mainProcVersion { get; set; }
            public string gnssProcVersion { get; set; }
            public string cellIMEI { get; set; }
            public string cellICCID { get; set; }
            public string mapVersion { get; set; }
            /// <summary>
            /// Holds the decimal text of the trailing 32-bit word, so 123456 becomes "123456".
            /// Unlike the other strings, it is not read from a fixed-width byte field.
            /// </summary>
            public string plusSerialNumber { get; set; }

            public IsamUnitInfo()
            {
                // A new object carries the unit-info magic number, layout 0 and length 257 in its
                // preamble. All string properties stay null until ParseBlock fills them.
                this.preamble = new Protocol.BlockPreamble() { magicNumber = MagicNumber.PRO_MAGIC_NUMBER_VMS_UNIT_INFO, layout = 0, length = (ushort)257 };

            }

            /// <summary>
            /// Copies each property from info. Because preamble is assigned directly, whether the
            /// two objects then share one preamble depends on whether BlockPreamble is a class or a
            /// struct.
            /// </summary>
            public IsamUnitInfo(IsamUnitInfo info)
            {
                this.preamble = info.preamble;
                this.manufacturingSerialNumber = info.manufacturingSerialNumber;
                this.partNumber = info.partNumber;
                this.uBootVersion = info.uBootVersion;
                this.linuxVersion = info.linuxVersion;
                this.mainProcVersion = info.mainProcVersion;
                this.gnssProcVersion = info.gnssProcVersion;
                this.mapVersion = info.mapVersion;
                this.cellIMEI = info.cellIMEI;
                this.cellICCID = info.cellICCID;
                this.plusSerialNumber = info.plusSerialNumber;
            }

            public void ParseBlock(ref Protocol.GenericPkt pkt)
            {
                // One running index threads through every read. The preamble parse and each
                // ParseByte or ParseUInt32 call advance it, so the reads must stay in this exact
                // order to line up with the block.
                int i = 0;

                // The preamble is parsed into the existing preamble object, so ParseBlock needs
                // preamble to be non-null; the parameterless constructor sets one up.
                this.preamble.Parse(ref pkt.block, ref i);

                // Each field is read byte by byte into a fresh buffer of its full wire width, even
                // when the text it holds is shorter.
                byte[] byteArray = new byte[ISAM_SERIAL_NUM_LEN];
                for (int j = 0; j < ISAM_SERIAL_NUM_LEN; j++)
                    byteArray[j] = L250_DLL.Protocol.ParseByte(ref pkt.block, ref i);

                // The serial and part number are converted through ByteArrayToString, while the
                // later fields use an inline ASCII decode.
                this.manufacturingSerialNumber = L250_DLL.Protocol.ByteArrayToString(byteArray);

                byteArray = new byte[ISAM_PART_NUM_LEN];
                for (int j = 0; j < ISAM_PART_NUM_LEN; j++)
                    byteArray[j] = L250_DLL.Protocol.ParseByte(ref pkt.block, ref i);

                this.partNumber = Protocol.ByteArrayToString(byteArray);

                byteArray = new byte[SW_VERSION_SIZE];
                for (int j = 0; j < SW_VERSION_SIZE; j++)
                    byteArray[j] = L250_DLL.Protocol.ParseByte(ref pkt.block, ref i);

                // Decodes ASCII up to the first zero byte, or all 15 bytes when there is no zero.
                // Bytes 'V','1','.','2',0,0,... give "V1.2". Array.IndexOf is evaluated twice,
                // once to test and once to supply the length.
                this.uBootVersion = System.Text.Encoding.ASCII.GetString(byteArray, 0, Array.IndexOf(byteArray, (byte)0) >= 0 ? Array.IndexOf(byteArray, (byte)0) : byteArray.Length);

                byteArray = new byte[SW_VERSION_SIZE];
                for (int j = 0; j < SW_VERSION_SIZE; j++)
                    byteArray[j] = L250_DLL.Protocol.ParseByte(ref pkt.block, ref i);

                this.linuxVersion = System.Text.Encoding.ASCII.GetString(byteArray, 0, Array.IndexOf(byteArray, (byte)0) >= 0 ? Array.IndexOf(byteArray, (byte)0) : byteArray.Length);

                byteArray = new byte[SW_VERSION_SIZE];
                for (int j = 0; j < SW_VERSION_SIZE; j++)
                    byteArray[j] = L250_DLL.Protocol.ParseByte(ref pkt.block, ref i);

                this.mainProcVersion = System.Text.Encoding.ASCII.GetString(byteArray, 0, Array.IndexOf(byteArray, (byte)0) >= 0 ? Array.IndexOf(byteArray, (byte)0) : byteArray.Length);

                byteArray = new byte[SW_VERSION_SIZE];
                for (int j = 0; j < SW_VERSION_SIZE; j++)
                    byteArray[j] = L250_DLL.Protocol.ParseByte(ref pkt.block, ref i);

                this.gnssProcVersion = System.Text.Encoding.ASCII.GetString(byteArray, 0, Array.IndexOf(byteArray, (byte)0) >= 0 ? Array.IndexOf(byteArray, (byte)0) : byteArray.Length);

                // The IMEI and ICCID use the same zero-terminated ASCII decode, over 16 and 21
                // bytes.
                byteArray = new byte[CELL_IMEI_LEN];
                for (int j = 0; j < CELL_IMEI_LEN; j++)
                    byteArray[j] = L250_DLL.Protocol.ParseByte(ref pkt.block, ref i);

                this.cellIMEI = System.Text.Encoding.ASCII.GetString(byteArray, 0, Array.IndexOf(byteArray, (byte)0) >= 0 ? Array.IndexOf(byteArray, (byte)0) : byteArray.Length);

                byteArray = new byte[CELL_ICCID_LEN];
                for (int j = 0; j < CELL_ICCID_LEN; j++)
                    byteArray[j] = L250_DLL.Protocol.ParseByte(ref pkt.block, ref i);

                this.cellICCID = System.Text.Encoding.ASCII.GetString(byteArray, 0, Array.IndexOf(byteArray, (byte)0) >= 0 ? Array.IndexOf(byteArray, (byte)0) : byteArray.Length);

                // The map version is the widest text field, at 30 bytes.
                byteArray = new byte[MAP_VERSION_SIZE];
                for (int j = 0; j < MAP_VERSION_SIZE; j++)
                    byteArray[j] = L250_DLL.Protocol.ParseByte(ref pkt.block, ref i);

                this.mapVersion = System.Text.Encoding.ASCII.GetString(byteArray, 0, Array.IndexOf(byteArray, (byte)0) >= 0 ? Array.IndexOf(byteArray, (byte)0) : byteArray.Length);

                // The text fields take 15 + 15 + 4 × 15 + 16 + 21 + 30 = 157 bytes after the
                // preamble. This final 32-bit word brings the total after the preamble to 161
                // bytes.
                uint serial = L250_DLL.Protocol.ParseUInt32(ref pkt.block, ref i);
                this.plusSerialNumber = serial.ToString();


            }

            /// <summary>
            /// Filled on the first ToString call so that later calls skip the reflection lookup.
            /// </summary>
            private PropertyInfo[] _PropertyInfos = null;
            /// <summary>
            /// Same format as IsamConfiguration.ToString: one "Name: value" line per public
            /// property, numbered element lines for non-string sequences, then a dashed separator.
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                var sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is System.Collections.IEnumerable && info.PropertyType != typeof(String))
                    {
                        int i = 0;
                        foreach (var item in value as System.Collections.IEnumerable)
                            sb.AppendLine((i++).ToString() + ": " + item.ToString());
                    }
                }

                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
        }

        /// <summary>
        ///   ISA service information.
        /// </summary>
        [Serializable]
        public partial class IsamServiceInfo : PropertyChangedNotifierClass<IsamServiceInfo>, ICloneable,
                                               IEquatable<IsamServiceInfo>
        {
            /// <summary>
            /// Byte widths of the service block's text and padding fields, plus the payload size
            /// after the preamble. SERVICE_INFO_PAYLOAD_LEN sets the preamble length in the
            /// constructor.
            /// </summary>
            private const int CONTACT_PHONE_LEN = 13;
            private const int SERVICE_CENTER_LEN = 41;
            private const int FUTURE_GROWTH_LEN = 88;
            private const int SERVICE_INFO_PAYLOAD_LEN = 168;
            private PropertyInfo[] _PropertyInfos = null;
            public Protocol.BlockPreamble preamble { get; set; }
            /// <summary>
            /// DateTime250 stores the year as a byte holding the offset from 2000, so a year of
            /// 2000 + n is stored as n.
            /// </summary>
            public Protocol.DateTime250 lockoutDateUtc { get; set; }
            public Protocol.DateTime250 serviceDateUtc { get; set; }
            public string serviceContact { get; set; }
            public string serviceName { get; set; }

            // DST transition dates (raw wall-clock, year - 2000)
            public Protocol.DateTime250 curDSTStartDate { get; set; }
            /// <summary>
            /// The current pair covers the year in which the object is constructed and the next
            /// pair the following year; the constructor computes both.
            /// </summary>
            public Protocol.DateTime250 curDSTEndDate { get; set; }
            public Protocol.DateTime250 nextDSTStartDate { get; set; }
            public Protocol.DateTime250 nextDSTEndDate { get; set; }
            // Timezone info
            public sbyte tzHour { get; set; }
            /// <summary>
            /// tzHour is signed, so it can hold offsets west of UTC such as the default -5.
            /// tzMinutes is unsigned and holds the extra minutes.
            /// </summary>
            public byte tzMinutes { get; set; }

            public IsamServiceInfo()
            {
                this.preamble = new Protocol.BlockPreamble();
                preamble.magicNumber = Protocol.MagicNumber.PRO_MAGIC_NUMBER_VMS_ISAM_SERVICE_INFO;
                preamble.layout = 0;
                // The length is the preamble's own serialized size plus the fixed 168-byte
                // payload, so it follows any change in the preamble's byte layout.
                preamble.length = (UInt16)(preamble.ToByteArray().Length + SERVICE_INFO_PAYLOAD_LEN);

                // Lockout and service dates both default to 60 days from now in UTC, cut down to
                // the minute by forcing seconds to 0.
                DateTime t = DateTime.UtcNow.AddDays(60);
                lockoutDateUtc = new DateTime250 { year = (byte)(t.Year - 2000), month = (byte)t.Month, day = (byte)t.Day, hour = (byte)t.Hour, minute = (byte)t.Minute, second = (byte)0 };
                serviceDateUtc = new DateTime250 { year = (byte)(t.Year - 2000), month = (byte)t.Month, day = (byte)t.Day, hour = (byte)t.Hour, minute = (byte)t.Minute, second = (byte)0 };
                serviceName = "Customer Support";
                serviceContact = "800-555-0100";

                // Compute US DST transition dates for current and next year.
                // US DST: second Sunday of March 02:00 local → first Sunday of November 02:00 local.
                int currentYear = DateTime.UtcNow.Year;
                // Years come from the UTC clock, and the DateTime values built from them below
                // have unspecified kind, so they act as plain wall-clock times.
                int nextYear = currentYear + 1;

                // Current year start: second Sunday of March
                DateTime marchFirstCur = new DateTime(currentYear, 3, 1);
                // (Sunday - weekday of the 1st + 7) % 7 counts the days to the first Sunday on or
                // after the 1st, always 0 to 6. If March 1 is a Wednesday (3), (0 - 3 + 7) % 7 =
                // 4, so the first Sunday is March 5. Adding 7 gives the second Sunday, March 12,
                // and AddHours(2) sets 02:00.
                int daysToSunCur = ((int)DayOfWeek.Sunday - (int)marchFirstCur.DayOfWeek + 7) % 7;
                DateTime secondSundayCurStart = marchFirstCur.AddDays(daysToSunCur + 7).AddHours(2);

                // Current year end: first Sunday of November
                DateTime novFirstCur = new DateTime(currentYear, 11, 1);
                // The same formula without the extra week gives the first Sunday. If November 1 is
                // a Saturday (6), (0 - 6 + 7) % 7 = 1, giving November 2 at 02:00. If November 1
                // is already a Sunday, the count is 0 and November 1 itself is used.
                int daysToSunCurEnd = ((int)DayOfWeek.Sunday - (int)novFirstCur.DayOfWeek + 7) % 7;
                DateTime firstSundayCurEnd = novFirstCur.AddDays(daysToSunCurEnd).AddHours(2);

                // Next year start: second Sunday of March
                DateTime marchFirstNext = new DateTime(nextYear, 3, 1);
                // The next-year pair repeats the same two calculations one year later, so
                // transitions for both years are stored.
                int daysToSunNext = ((int)DayOfWeek.Sunday - (int)marchFirstNext.DayOfWeek + 7) % 7;
                DateTime secondSundayNextStart = marchFirstNext.AddDays(daysToSunNext + 7).AddHours(2);

                // Next year end: first Sunday of November
                DateTime novFirstNext = new DateTime(nextYear, 11, 1);
                int daysToSunNextEnd = ((int)DayOfWeek.Sunday - (int)novFirstNext.DayOfWeek + 7) % 7;
                DateTime firstSundayNextEnd = novFirstNext.AddDays(daysToSunNextEnd).AddHours(2);

                // Each computed DateTime is copied field by field into a DateTime250, with the
                // year offset by 2000 and seconds fixed at 0. The hour is always 2, from the
                // AddHours(2) above.
                curDSTStartDate = new DateTime250
                {
                    year = (byte)(secondSundayCurStart.Year - 2000),
                    month = (byte)secondSundayCurStart.Month,
                    day = (byte)secondSundayCurStart.Day,
                    hour = (byte)secondSundayCurStart.Hour,
                    minute = (byte)secondSundayCurStart.Minute,
                    second = 0
                };
                curDSTEndDate = new DateTime250
                {
                    year = (byte)(firstSundayCurEnd.Year - 2000),
                    month = (byte)firstSundayCurEnd.Month,
                    day = (byte)firstSundayCurEnd.Day,
                    hour = (byte)firstSundayCurEnd.Hour,
                    minute = (byte)firstSundayCurEnd.Minute,
                    second = 0
                };
                nextDSTStartDate = new DateTime250
                {
                    year = (byte)(secondSundayNextStart.Year - 2000),
                    month = (byte)secondSundayNextStart.Month,
                    day = (byte)secondSundayNextStart.Day,
                    hour = (byte)secondSundayNextStart.Hour,
                    minute = (byte)secondSundayNextStart.Minute,
                    second = 0
                };
                nextDSTEndDate = new DateTime250
                {
                    year = (byte)(firstSundayNextEnd.Year - 2000),
                    month = (byte)firstSundayNextEnd.Month,
                    day = (byte)firstSundayNextEnd.Day,
                    hour = (byte)firstSundayNextEnd.Hour,
                    minute = (byte)firstSundayNextEnd.Minute,
                    second = 0
                };
                tzHour = -5;   // US Eastern default
                tzMinutes = 0;
            }
        }
    }
}
