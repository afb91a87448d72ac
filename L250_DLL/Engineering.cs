/*
 * Holds several configuration blocks that travel as binary packets: a large engineering settings
 * block, a factory block carrying a serial number, a block of three dates plus a flag, and a
 * software flex field that arrives in numbered pieces. Each block class follows one pattern: a
 * constructor sets up a preamble (magic number, layout, length) and defaults, ParseBlock reads a
 * GenericPkt's block array field by field through one shared position cursor, and ToByteArray
 * writes the same fields back in the same order with a BinaryWriter, so the two methods must
 * always change together. The layout number in the preamble decides which optional tail fields of
 * the engineering block are read or written. Equality for the engineering and dates blocks is
 * decided by comparing reflection-built ToString dumps of their public properties.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Reflection;
using PlusDeviceHandler;

namespace L250_DLL
{
    public partial class Protocol{


        public partial class Engineering
        {
            // current version = 8, 252 bytes engineering - changes to GUID, Consumable Warning and Hook Time, user configurable
            // engineeringSettingVersion = 9 indicates addition of nominal breath temp, high and low
            // temperature window parameters.  Location along with all associated ref range parameters
            // was moved from BreathCtrl (breathctrl.cpp).  ParseBlock used length parameter to differentiate packet
            // format.  Replaced length with Layout version in preamble.
            // engineeringSettingVersion = 10 indicates addition of solenoid threshhold specified in V0.959 ICD
            //                           ICD agrees with source code so use solenoid threshhold within V10
            [UnifiedOption("BatterySaverSetting", typeof(Int32), DbStorageUnitType.Default, 1)]
            public Byte batterySaverSetting { get; set; }
            /// <summary>
            /// The wire width of each of these properties comes from the property type, through the
            /// matching ParseX call in ParseBlock and the BinaryWriter overload in ToByteArray, not
            /// from the type named in its UnifiedOption attribute; this one travels as one byte
            /// even though its attribute names Int32.
            /// </summary>
            [UnifiedOption("ManufacturerList", typeof(Int32), DbStorageUnitType.Default, 1)]
            public ManufacturingConfig L250_manufacturingConfig { get; set; }
            /// <summary>
            /// Travels as a single byte, written by Write(bool) and read back by ParseBool.
            /// </summary>
            [UnifiedOption("FullResponseCaptureEnable", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool fullResponseCapture { get; set; }
            [UnifiedOption("BreathVolumeCoorelationConst", typeof(double), DbStorageUnitType.Default, 1)]
            public float breathVolumeCorrelationConst { get; set; }
            [UnifiedOption("BreathVolumeExponent", typeof(double), DbStorageUnitType.Default, 1)]
            public float breathVolumeExponent { get; set; }
            [UnifiedOption("MaxBrac", typeof(double), DbStorageUnitType.Default, 1)]
            public float maxBrac { get; set; }
            /// <summary>
            /// Travels as a single byte holding the enum's index, not the percentage itself.
            /// </summary>
            [UnifiedOption("CalIntegrationPercentList", typeof(Int32), DbStorageUnitType.Default, 1)]
            public CalibrationIntegrationPercent calIntegrationPercent { get; set; }
            [UnifiedOption("BracOffsetGlobal", typeof(double), DbStorageUnitType.Default, 1)]
            public float bracOffset { get; set; }
            [UnifiedOption("ReverseSolenoidDirectionEnable", typeof(bool), DbStorageUnitType.Default, 1)]
            public bool reverseSolenoid { get; set; }
            /// <summary>
            /// This property and the ten after it through divergingBreathTempDelta exist on the
            /// wire only when the preamble layout is 9 or higher; for older layouts ParseBlock
            /// leaves them at whatever they already held.
            /// </summary>
            [UnifiedOption("nominalBreathTemp", typeof(double), DbStorageUnitType.Default, 1)]
            public float nominalBreathTemp { get; set; }
            [UnifiedOption("lowBreathTempWindow", typeof(double), DbStorageUnitType.Default, 1)]
            public float lowBreathTempWindow { get; set; }
            [UnifiedOption("medBreathTempWindow", typeof(double), DbStorageUnitType.Default, 1)]
            public float medBreathTempWindow { get; set; }
            [UnifiedOption("highBreathTempWindow", typeof(double), DbStorageUnitType.Default, 1)]
            public float highBreathTempWindow { get; set; }
            [UnifiedOption("belowNomLowBreathTempDelta", typeof(double), DbStorageUnitType.Default, 1)]
            public float belowNomLowBreathTempDelta { get; set; }
            [UnifiedOption("belowNomMedBreathTempDelta", typeof(double), DbStorageUnitType.Default, 1)]
            public float belowNomMedBreathTempDelta { get; set; }
            [UnifiedOption("belowNomHighBreathTempDelta", typeof(double), DbStorageUnitType.Default, 1)]
            public float belowNomHighBreathTempDelta { get; set; }
            [UnifiedOption("aboveNomLowBreathTempDelta", typeof(double), DbStorageUnitType.Default, 1)]
            public float aboveNomLowBreathTempDelta { get; set; }
            [UnifiedOption("aboveNomMedBreathTempDelta", typeof(double), DbStorageUnitType.Default, 1)]
            public float aboveNomMedBreathTempDelta { get; set; }
            [UnifiedOption("aboveNomHighBreathTempDelta", typeof(double), DbStorageUnitType.Default, 1)]
            public float aboveNomHighBreathTempDelta { get; set; }
            [UnifiedOption("divergingBreathTempDelta", typeof(double), DbStorageUnitType.Default, 1)]
            public float divergingBreathTempDelta { get; set; }
            /// <summary>
            /// Sits straight after divergingBreathTempDelta in both formats, but is read and
            /// written in two different places: inside the layout-9 group when the layout is
            /// exactly 9, and at the head of the layout-10 group when it is 10 or more.
            /// </summary>
            [UnifiedOption("SolenoidThreshold", typeof(double), DbStorageUnitType.Default, 1)]
            public float solenoidThreshhold { get; set; }
            /// <summary>
            /// These four bytes and the UInt16 emiPercentDeviationAllowed are present on the wire
            /// only from layout 10 on.
            /// </summary>
            [UnifiedOption("baselineEmiLimit", typeof(Int32), DbStorageUnitType.Default, 1)]
            public Byte baselineEmiLimit { get; set; }
            [UnifiedOption("emiNumSlopeAvg", typeof(Int32), DbStorageUnitType.Default, 1)]
            public Byte emiNumSlopeAvg { get; set; }
            [UnifiedOption("emiNumBadCount", typeof(Int32), DbStorageUnitType.Default, 1)]
            public Byte emiNumBadCount { get; set; }
            [UnifiedOption("emiMinDeviation", typeof(Int32), DbStorageUnitType.Default, 1)]
            public Byte emiMinDeviation { get; set; }
            [UnifiedOption("emiPercentDeviationAllowed", typeof(Int32), DbStorageUnitType.Default, 1)]
            public UInt16 emiPercentDeviationAllowed { get; set; }
            /// <summary>
            /// Present only from layout 11; because the constructor's default layout is 10, these
            /// two values are not serialized until the layout is raised.
            /// </summary>
            [UnifiedOption("minimumIntegratedAreaCal", typeof(Int32), DbStorageUnitType.Default, 1)]
            public Int16 minimumIntegratedAreaCal { get; set; }
            [UnifiedOption("minimumPeakCal", typeof(Int32), DbStorageUnitType.Default, 1)]
            public UInt32 minimumPeakCal { get; set; }

            /// <summary>
            /// Maps integration percentages 20 to 95 in steps of 5 onto the values 0 to 15, so a
            /// member's value is (percent - 20) / 5; for example 85 gives (85 - 20) / 5 = 13.
            /// CAL_TABLE_ENTRIES_MAX comes out as 16, the count of real entries before it.
            /// </summary>
            public enum CalibrationIntegrationPercent
            {
                CAL_TABLE_INT_PERCENT_20 = 0,
                CAL_TABLE_INT_PERCENT_25,
                CAL_TABLE_INT_PERCENT_30,
                CAL_TABLE_INT_PERCENT_35,
                CAL_TABLE_INT_PERCENT_40,
                CAL_TABLE_INT_PERCENT_45,
                CAL_TABLE_INT_PERCENT_50,
                CAL_TABLE_INT_PERCENT_55,
                CAL_TABLE_INT_PERCENT_60,
                CAL_TABLE_INT_PERCENT_65,
                CAL_TABLE_INT_PERCENT_70,
                CAL_TABLE_INT_PERCENT_75,
                CAL_TABLE_INT_PERCENT_80,
                CAL_TABLE_INT_PERCENT_85,
                CAL_TABLE_INT_PERCENT_90,
                CAL_TABLE_INT_PERCENT_95,
                CAL_TABLE_ENTRIES_MAX
            } // End of CalibrationIntegrationPercent enum definition

            /// <summary>
            /// UNKNOWN takes 0 implicitly and the others are fixed at 1 to 3. ParseBlock casts a
            /// raw byte to this type, and the cast does not check membership, so a byte such as 7
            /// yields an unnamed value that ToByteArray writes back unchanged.
            /// </summary>
            public enum ManufacturingConfig : int
            {
                UNKNOWN,
                CYDEZO = 1,
                ALREMEX = 2,
                GUARDIAN = 3
            };

            /// <summary>
            /// Sets the values used when no packet has been parsed. The preamble layout of 10
            /// governs what ToByteArray emits: the layout-8, 9 and 10 groups are written, followed
            /// by 26 padding bytes, but minimumIntegratedAreaCal and minimumPeakCal are not.
            /// engineeringSettingVersion is an ordinary payload field and plays no part in choosing
            /// which fields are written.
            /// </summary>
            public Engineering()
            {

                this.preamble = new BlockPreamble();
                this.preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_HANDSET_ENGINEERING;
                this.preamble.layout = 10;
                this.preamble.length = 192; //The old way to report pkt len

                this.engineeringSettingVersion = 8; // see notes above
                this.baselineLimitHigh = 400;
                this.baselineLimitLow = 50;
                this.maxBaselinCreepDuringBlow = 300;
                this.minBrac = 60;
                this.humMinTone = 15;
                this.humMaxTone = 50;
                this.humMaxVariation = 1;
                this.humMinQuality = 80;
                this.minBlowMs = 1000;
                this.maxBlowMs = 10000;
                this.sucksMax = 10;
                this.flowMissMax = 10;
                // Negative defaults such as this one and solenoidLoosenTemp are read back with
                // signed parsers (ParseInt32, ParseInt16), so the sign survives a round trip.
                this.suckThreshold = -25000;
                this.blowThreshold = 25000;
                this.cellHeaterLimitSec = 300;
                this.testIntervalSec = 60;
                this.lowInputVoltageThresh = 10.5F;
                this.unused = 2.5F;
                this.cellTempSetPoint = 45;
                this.cellMinTestTemp = 11;
                this.cellMaxTestTemp = 90;
                this.minMaintainTemp = 45;
                this.solenoidLoosenTemp = -5;
                this.acsmTimeInStableMinutes = 60;
                this.acsmTimeinMigrationSec = 45;
                this.batterySaverSetting = (byte)9;
                // The default is the member with value 1, not UNKNOWN.
                this.L250_manufacturingConfig = ManufacturingConfig.CYDEZO;
                this.fullResponseCapture = false;
                this.breathVolumeCorrelationConst = 12500.0F;
                this.breathVolumeExponent = 0.5F;
                this.maxBrac = 2500.0F;
                // Value 13 in the calibration table, so ToByteArray writes the byte 13 for this
                // default.
                this.calIntegrationPercent = CalibrationIntegrationPercent.CAL_TABLE_INT_PERCENT_85;
                this.bracOffset = 0.0F;
                this.reverseSolenoid = false;
                this.nominalBreathTemp = 35F;
                this.lowBreathTempWindow = 3F;
                this.medBreathTempWindow = 5F;
                this.highBreathTempWindow = 10F;
                this.belowNomLowBreathTempDelta = .15F;
                this.belowNomMedBreathTempDelta = .4F;
                this.belowNomHighBreathTempDelta = 1F;
                this.aboveNomLowBreathTempDelta = .1F;
                this.aboveNomMedBreathTempDelta = .2F;
                this.aboveNomHighBreathTempDelta = .5F;
                this.divergingBreathTempDelta = 3F;
                this.solenoidThreshhold = 455F;
                this.baselineEmiLimit = 0;
                this.emiNumSlopeAvg = 10;
                this.emiNumBadCount = 10;
                this.emiMinDeviation = 25;
                this.emiPercentDeviationAllowed = 320;
                this.minimumIntegratedAreaCal = 10000;
                this.minimumPeakCal = 30;
            }

            /// <summary>
            /// Copies, field by field, every value the default constructor sets. The preamble is
            /// assigned from eng as it is, whereas Dates(Dates) builds a new preamble from the
            /// source's three values. Passing null throws a NullReferenceException at the first
            /// access to eng.
            /// </summary>
            public Engineering(Engineering eng)
            {
                this.preamble = eng.preamble;
                this.engineeringSettingVersion = eng.engineeringSettingVersion;
                this.baselineLimitHigh = eng.baselineLimitHigh;
                this.baselineLimitLow = eng.baselineLimitLow;
                this.maxBaselinCreepDuringBlow = eng.maxBaselinCreepDuringBlow;
                this.minBrac = eng.minBrac;
                this.humMinTone = eng.humMinTone;
                this.humMaxTone = eng.humMaxTone;
                this.humMaxVariation = eng.humMaxVariation;
                this.humMinQuality = eng.humMinQuality;
                this.minBlowMs = eng.minBlowMs;
                this.maxBlowMs = eng.maxBlowMs;
                this.sucksMax = eng.sucksMax;
                this.flowMissMax = eng.flowMissMax;
                this.suckThreshold = eng.suckThreshold;
                this.blowThreshold = eng.blowThreshold;
                this.cellHeaterLimitSec = eng.cellHeaterLimitSec;
                this.testIntervalSec = eng.testIntervalSec;
                this.lowInputVoltageThresh = eng.lowInputVoltageThresh;
                this.unused = eng.unused;
                this.cellTempSetPoint = eng.cellTempSetPoint;
                this.cellMinTestTemp = eng.cellMinTestTemp;
                this.cellMaxTestTemp = eng.cellMaxTestTemp;
                this.minMaintainTemp = eng.minMaintainTemp;
                this.solenoidLoosenTemp = eng.solenoidLoosenTemp;
                this.acsmTimeInStableMinutes = eng.acsmTimeInStableMinutes;
                this.acsmTimeinMigrationSec = eng.acsmTimeinMigrationSec;
                this.batterySaverSetting = eng.batterySaverSetting;
                this.L250_manufacturingConfig = eng.L250_manufacturingConfig;
                this.fullResponseCapture = eng.fullResponseCapture;
                this.breathVolumeCorrelationConst = eng.breathVolumeCorrelationConst;
                this.breathVolumeExponent = eng.breathVolumeExponent;
                this.maxBrac = eng.maxBrac;
                this.calIntegrationPercent = eng.calIntegrationPercent;
                this.bracOffset = eng.bracOffset;
                this.reverseSolenoid = eng.reverseSolenoid;
                this.nominalBreathTemp = eng.nominalBreathTemp;
                this.lowBreathTempWindow = eng.lowBreathTempWindow;
                this.medBreathTempWindow = eng.medBreathTempWindow;
                this.highBreathTempWindow = eng.highBreathTempWindow;
                this.belowNomLowBreathTempDelta = eng.belowNomLowBreathTempDelta;
                this.belowNomMedBreathTempDelta = eng.belowNomMedBreathTempDelta;
                this.belowNomHighBreathTempDelta = eng.belowNomHighBreathTempDelta;
                this.aboveNomLowBreathTempDelta = eng.aboveNomLowBreathTempDelta;
                this.aboveNomMedBreathTempDelta = eng.aboveNomMedBreathTempDelta;
                this.aboveNomHighBreathTempDelta = eng.aboveNomHighBreathTempDelta;
                this.divergingBreathTempDelta = eng.divergingBreathTempDelta;
                this.solenoidThreshhold = eng.solenoidThreshhold;
                this.baselineEmiLimit = eng.baselineEmiLimit;
                this.emiNumSlopeAvg = eng.emiNumSlopeAvg;
                this.emiNumBadCount = eng.emiNumBadCount;
                this.emiMinDeviation = eng.emiMinDeviation;
                this.emiPercentDeviationAllowed = eng.emiPercentDeviationAllowed;
                this.minimumIntegratedAreaCal = eng.minimumIntegratedAreaCal;
                this.minimumPeakCal = eng.minimumPeakCal;
            }


            public void ParseBlock(ref GenericPkt pkt)
            {
                // pos is the cursor shared by every ParseX call below through ref, so the call
                // order is the wire order; inserting or reordering a read shifts every later
                // field.
                int pos = 0;
                // The preamble is read into this.preamble before anything else, and every layout
                // test below reads preamble.layout after this call rather than relying on the
                // constructor default.
                preamble.Parse(ref pkt.block, ref pos);

                this.engineeringSettingVersion = ParseUInt16(ref pkt.block, ref pos);
                this.baselineLimitHigh = ParseUInt16(ref pkt.block, ref pos);
                this.baselineLimitLow = ParseUInt16(ref pkt.block, ref pos);
                this.maxBaselinCreepDuringBlow = ParseInt32(ref pkt.block, ref pos);
                this.minBrac = ParseByte(ref pkt.block, ref pos);
                this.humMinTone = ParseByte(ref pkt.block, ref pos);
                this.humMaxTone = ParseByte(ref pkt.block, ref pos);
                this.humMaxVariation = ParseByte(ref pkt.block, ref pos);
                this.humMinQuality = ParseUInt32(ref pkt.block, ref pos);
                this.minBlowMs = ParseUInt32(ref pkt.block, ref pos);
                this.maxBlowMs = ParseUInt32(ref pkt.block, ref pos);
                this.sucksMax = ParseUInt32(ref pkt.block, ref pos);
                this.flowMissMax = ParseUInt32(ref pkt.block, ref pos);
                this.suckThreshold = ParseInt32(ref pkt.block, ref pos);
                this.blowThreshold = ParseInt32(ref pkt.block, ref pos);
                this.cellHeaterLimitSec = ParseUInt32(ref pkt.block, ref pos);
                this.testIntervalSec = ParseUInt32(ref pkt.block, ref pos);
                this.lowInputVoltageThresh = ParseFloat(ref pkt.block, ref pos);
                // Still read here and written in ToByteArray, so every field after it keeps its
                // position.
                this.unused = ParseFloat(ref pkt.block, ref pos);
                this.cellTempSetPoint = ParseFloat(ref pkt.block, ref pos);
                this.cellMinTestTemp = ParseFloat(ref pkt.block, ref pos);
                this.cellMaxTestTemp = ParseFloat(ref pkt.block, ref pos);
                this.minMaintainTemp = ParseFloat(ref pkt.block, ref pos);
                this.solenoidLoosenTemp = ParseInt16(ref pkt.block, ref pos);
                this.acsmTimeInStableMinutes = ParseUInt32(ref pkt.block, ref pos);
                this.acsmTimeinMigrationSec = ParseUInt32(ref pkt.block, ref pos);
                this.batterySaverSetting = ParseByte(ref pkt.block, ref pos);
                // The raw byte is cast without a range check; see ManufacturingConfig.
                this.L250_manufacturingConfig = (ManufacturingConfig)ParseByte(ref pkt.block, ref pos);
                this.fullResponseCapture = ParseBool(ref pkt.block, ref pos);
                this.breathVolumeCorrelationConst = ParseFloat(ref pkt.block, ref pos);
                this.breathVolumeExponent = ParseFloat(ref pkt.block, ref pos);
                this.maxBrac = ParseFloat(ref pkt.block, ref pos);
                // A byte above 15 becomes an enum value outside the named table entries; nothing
                // here rejects it.
                this.calIntegrationPercent = (CalibrationIntegrationPercent)ParseByte(ref pkt.block, ref pos);

                this.bracOffset = ParseFloat(ref pkt.block, ref pos);

                // The layout gates add fields cumulatively: a layout-7 packet stops after
                // bracOffset, layout 8 adds reverseSolenoid, layout 9 adds the temperature group,
                // and so on. Properties that a gate skips keep their previous values, from the
                // constructor or an earlier parse, instead of being reset.
                if (this.preamble.layout >= 8)
                {
                    this.reverseSolenoid = ParseBool(ref pkt.block, ref pos);
                }

                if (this.preamble.layout >= 9)
                {
                    this.nominalBreathTemp = ParseFloat(ref pkt.block, ref pos);
                    this.lowBreathTempWindow = ParseFloat(ref pkt.block, ref pos);
                    this.medBreathTempWindow = ParseFloat(ref pkt.block, ref pos);
                    this.highBreathTempWindow = ParseFloat(ref pkt.block, ref pos);
                    this.belowNomLowBreathTempDelta = ParseFloat(ref pkt.block, ref pos);
                    this.belowNomMedBreathTempDelta = ParseFloat(ref pkt.block, ref pos);
                    this.belowNomHighBreathTempDelta = ParseFloat(ref pkt.block, ref pos);
                    this.aboveNomLowBreathTempDelta = ParseFloat(ref pkt.block, ref pos);
                    this.aboveNomMedBreathTempDelta = ParseFloat(ref pkt.block, ref pos);
                    this.aboveNomHighBreathTempDelta = ParseFloat(ref pkt.block, ref pos);
                    this.divergingBreathTempDelta = ParseFloat(ref pkt.block, ref pos);

                    // Layout 9 carries the solenoid threshold here; layouts 10 and up read it in
                    // the next group instead, so for any layout of 9 or more exactly one of the
                    // two reads runs.
                    if (this.preamble.layout == 9)
                    {
                        this.solenoidThreshhold = ParseFloat(ref pkt.block, ref pos);
                    }
                }
                if (this.preamble.layout >= 10)
                {
                    this.solenoidThreshhold = ParseFloat(ref pkt.block, ref pos);
                    this.baselineEmiLimit = ParseByte(ref pkt.block, ref pos);
                    this.emiNumSlopeAvg = ParseByte(ref pkt.block, ref pos);
                    this.emiNumBadCount = ParseByte(ref pkt.block, ref pos);
                    this.emiMinDeviation = ParseByte(ref pkt.block, ref pos);
                    this.emiPercentDeviationAllowed = ParseUInt16(ref pkt.block, ref pos);

                }
                // Padding that ToByteArray appends after the last field is never read; parsing
                // simply stops after the last field the layout defines.
                if (this.preamble.layout >= 11)
                {
                    this.minimumIntegratedAreaCal = ParseInt16(ref pkt.block, ref pos);
                    this.minimumPeakCal = ParseUInt32(ref pkt.block, ref pos);
                }
            }

            /// <summary>
            /// Builds the payload in the same order ParseBlock reads it. Each BinaryWriter.Write
            /// overload is chosen by the static type of its argument, so a property's declared type
            /// fixes its byte width (a float takes 4 bytes, a bool 1, a UInt16 2). The preamble's
            /// bytes come first, and the layout stored in it selects the optional groups.
            /// </summary>
            public byte[] ToByteArray()
            {
                MemoryStream m = new MemoryStream();
                BinaryWriter w = new BinaryWriter(m);

                w.Write(preamble.ToByteArray());
                w.Write(this.engineeringSettingVersion);
                w.Write(this.baselineLimitHigh);
                w.Write(this.baselineLimitLow);
                w.Write(this.maxBaselinCreepDuringBlow);
                w.Write(this.minBrac);
                w.Write(this.humMinTone);
                w.Write(this.humMaxTone);
                w.Write(this.humMaxVariation);
                w.Write(this.humMinQuality);
                w.Write(this.minBlowMs);
                w.Write(this.maxBlowMs);
                w.Write(this.sucksMax);
                w.Write(this.flowMissMax);
                w.Write(this.suckThreshold);
                w.Write(this.blowThreshold);
                w.Write(this.cellHeaterLimitSec);
                w.Write(this.testIntervalSec);
                w.Write(this.lowInputVoltageThresh);
                w.Write(this.unused);
                w.Write(this.cellTempSetPoint);
                w.Write(this.cellMinTestTemp);
                w.Write(this.cellMaxTestTemp);
                w.Write(this.minMaintainTemp);
                w.Write(this.solenoidLoosenTemp);
                w.Write(this.acsmTimeInStableMinutes);
                w.Write(this.acsmTimeinMigrationSec);
                w.Write(this.batterySaverSetting);
                // The explicit Byte cast keeps the enum to one byte, matching the single ParseByte
                // read on the other side.
                w.Write((Byte)this.L250_manufacturingConfig);
                w.Write(this.fullResponseCapture);
                w.Write(this.breathVolumeCorrelationConst);
                w.Write(this.breathVolumeExponent);
                w.Write(this.maxBrac);

                w.Write((Byte)this.calIntegrationPercent);

                w.Write(this.bracOffset);

                if (this.preamble.layout >= 8)
                {
                    // Written as one byte, matching ParseBool in ParseBlock.
                    w.Write(this.reverseSolenoid);
                }

                if (this.preamble.layout >= 9)
                {
                    w.Write(this.nominalBreathTemp);
                    w.Write(this.lowBreathTempWindow);
                    w.Write(this.medBreathTempWindow);
                    w.Write(this.highBreathTempWindow);
                    w.Write(this.belowNomLowBreathTempDelta);
                    w.Write(this.belowNomMedBreathTempDelta);
                    w.Write(this.belowNomHighBreathTempDelta);
                    w.Write(this.aboveNomLowBreathTempDelta);
                    w.Write(this.aboveNomMedBreathTempDelta);
                    w.Write(this.aboveNomHighBreathTempDelta);
                    w.Write(this.divergingBreathTempDelta);

                    // For layout 9, the tail after divergingBreathTempDelta is the 4-byte
                    // threshold plus 28 zero bytes, 32 bytes in all.
                    if (this.preamble.layout == 9)
                    {
                        w.Write(this.solenoidThreshhold);
                        byte[] padding = new byte[28];
                        w.Write(padding);
                    }

                }
                if (this.preamble.layout >= 10)
                {
                    w.Write(this.solenoidThreshhold);
                    w.Write(this.baselineEmiLimit);
                    w.Write(this.emiNumSlopeAvg);
                    w.Write(this.emiNumBadCount);
                    w.Write(this.emiMinDeviation);
                    w.Write(this.emiPercentDeviationAllowed);

                    // For layout 10, the group after divergingBreathTempDelta is 4 (threshold) + 4
                    // single bytes + 2 (UInt16) = 10 bytes, and 26 zero bytes bring it to 36.
                    if (this.preamble.layout == 10)
                    {
                        byte[] padding = new byte[26];
                        w.Write(padding);
                    }
                }
                if (this.preamble.layout >= 11)
                {
                    w.Write(this.minimumIntegratedAreaCal);
                    w.Write(this.minimumPeakCal);

                    // Layout 11 adds 2 (Int16) + 4 (UInt32) = 6 bytes to the layout-10 group's 10,
                    // and 20 zero bytes again make 36. Padding is tied to each exact layout, so a
                    // layout above 11 gets no padding from these branches.
                    if (this.preamble.layout == 11)
                    {
                        byte[] padding = new byte[20];
                        w.Write(padding);
                    }
                }


                // ToArray returns just the bytes written, whatever the stream's internal buffer
                // capacity is.
                return m.ToArray();
            }

            /// <summary>
            /// Two instances count as equal when their ToString dumps match, so only values exposed
            /// as public properties, as their text renders them, take part. A null argument gives
            /// false.
            /// </summary>
            public bool Equals(ref Engineering eng)
            {
                if (eng == null)
                {
                    return false;
                }

                if (this.ToString().Equals(eng.ToString()))
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }

            /// <summary>
            /// Lists every public property found by reflection on the runtime type as a "Name:
            /// value" line, adds an indexed line for each item of a non-string enumerable value,
            /// and ends with a dashed separator. The PropertyInfo array is fetched on the first
            /// call and reused on later calls to the same instance. Null values print as "(null)".
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                StringBuilder sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    // Excluding string-typed properties stops a string from being listed a second
                    // time, character by character.
                    if (value is IEnumerable && info.PropertyType != typeof(string))
                    {
                        int idx = 0;
                        foreach (var itm in (value as IEnumerable))
                            sb.AppendLine(idx++ + ": " + itm.ToString());
                    }
                }

                sb.AppendLine("----------------------------------------------------------------------");

                return sb.ToString();
            }
        }

        /// <summary>
        /// Inherits everything from Engineering. Its empty constructor still runs Engineering()
        /// first, so it starts with the same defaults and layout 10. ToString reflects on this
        /// derived runtime type, which adds no properties of its own.
        /// </summary>
        public class PamV3Engineering : Engineering
        {
            public PamV3Engineering()
            {

            }
        }

        /// <summary>
        /// The smallest block: a preamble with layout 0 followed by a four-byte UInt32 serial
        /// number.
        /// </summary>
        public class Factory
        {
            PropertyInfo[] _PropertyInfos = null;
            public BlockPreamble preamble { get; set; }
            public UInt32 serialNumber { get; set; }
            /// <summary>
            /// The same 11 that BlockSize returns as a literal; the two values are separate and
            /// must be kept equal by hand.
            /// </summary>
            private const ushort blockLength = 11;
            public Factory()
            {
                this.preamble = new BlockPreamble();
                this.preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_FACTORY;
                this.preamble.layout = 0;
                this.preamble.length = blockLength; //The old way to report pkt len
            }

            /// <summary>
            /// Reads the preamble, then the serial number, from the start of pkt.block, using the
            /// same shared-cursor pattern as Engineering.ParseBlock.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
                int pos = 0;

                preamble.Parse(ref pkt.block, ref pos);
                this.serialNumber = ParseUInt32(ref pkt.block, ref pos);
            }
            /// <summary>
            /// Writes the preamble bytes followed by the serial number as four bytes, mirroring
            /// ParseBlock.
            /// </summary>
            public byte[] ToByteArray()
            {
                MemoryStream m = new MemoryStream();
                BinaryWriter w = new BinaryWriter(m);

                w.Write(preamble.ToByteArray());
                w.Write(this.serialNumber);
                return m.ToArray();
            }
            public ushort BlockSize()
            {
                return 11;
            }

            /// <summary>
            /// Uses the same reflection dump as Engineering.ToString; here it covers preamble and
            /// serialNumber, because the private constant is not a public property.
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                StringBuilder sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is IEnumerable && info.PropertyType != typeof(string))
                    {
                        int idx = 0;
                        foreach (var itm in (value as IEnumerable))
                            sb.AppendLine(idx++ + ": " + itm.ToString());
                    }
                }

                sb.AppendLine("----------------------------------------------------------------------");

                return sb.ToString();
            }
        }

        /// <summary>
        /// Three DateTime250 values with a transfer flag between the second and the third, using
        /// layout 4 by default.
        /// </summary>
        public class Dates
        {
            PropertyInfo[] _PropertyInfos = null;
            public BlockPreamble preamble { get; set; }
            public DateTime250 currentDate { get; set; }
            public DateTime250 serviceDate { get; set; }
            public bool transferDates { get; set; }
            public DateTime250 nextAppointmentDate { get; set; }

            /// <summary>
            /// Stored into preamble.length by the constructor and returned by BlockSize; it is not
            /// compared with the number of bytes ToByteArray produces.
            /// </summary>
            private UInt16 blockSize = 26;

            /// <summary>
            /// The DateTime250 objects are created up front because ParseBlock parses into the
            /// existing objects rather than replacing them.
            /// </summary>
            public Dates()
            {
                preamble = new BlockPreamble();

                currentDate = new DateTime250();
                serviceDate = new DateTime250();
                nextAppointmentDate = new DateTime250();

                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_DATES;
                preamble.length = blockSize; //old way to report length
                preamble.layout = 4;
            }

            /// <summary>
            /// Builds a new preamble from the source's magic number, layout and length, and new
            /// DateTime250 objects through their copy constructors, so a later ParseBlock on the
            /// copy writes into date objects separate from the source's.
            /// </summary>
            public Dates(Dates dates)
            {
                preamble = new BlockPreamble { magicNumber = dates.preamble.magicNumber, layout = dates.preamble.layout, length = dates.preamble.length };
                currentDate = new DateTime250(dates.currentDate);
                serviceDate = new DateTime250(dates.serviceDate);
                transferDates = dates.transferDates;
                nextAppointmentDate = new DateTime250(dates.nextAppointmentDate);
            }

            /// <summary>
            /// The order is currentDate, serviceDate, transferDates, nextAppointmentDate, matching
            /// ToByteArray; each date advances the shared pos through its own Parse call.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
                int pos = 0;
                preamble.Parse(ref pkt.block, ref pos);

                currentDate.Parse(ref pkt.block, ref pos);
                serviceDate.Parse(ref pkt.block, ref pos);
                transferDates = ParseBool(ref pkt.block, ref pos);
                nextAppointmentDate.Parse(ref pkt.block, ref pos);
            }

            public byte[] ToByteArray()
            {
                MemoryStream m = new MemoryStream();
                BinaryWriter w = new BinaryWriter(m);

                w.Write(preamble.ToByteArray());

                w.Write(this.currentDate.ToByteArray());
                w.Write(this.serviceDate.ToByteArray());
                w.Write(this.transferDates);
                w.Write(this.nextAppointmentDate.ToByteArray());

                return m.ToArray();
            }

            /// <summary>
            /// Compares ToString dumps, as Engineering.Equals does. When the other block's layout
            /// is below 4, both this instance and dates get a zeroed nextAppointmentDate before the
            /// comparison, so that field cannot cause a mismatch; the assignment replaces the field
            /// on both objects and stays in place after the call.
            /// </summary>
            public bool Equals(ref Dates dates)
            {
                if (dates == null)
                {
                    return false;
                }

                //Used to ensure we're getting our nextAppointmentDate from EAS
                if (dates.preamble.layout < 4)
                {
                    nextAppointmentDate = new DateTime250(0, 0, 0, 0, 0, 0);
                    dates.nextAppointmentDate = new DateTime250(0, 0, 0, 0, 0, 0);
                }

                if (this.ToString().Equals(dates.ToString()))
                {
                    return true;
                }
                else
                {
                    return false;
                }

            }
            public ushort BlockSize()
            {
                return blockSize;
            }

            /// <summary>
            /// The dump covers preamble, the three dates and transferDates; blockSize is a private
            /// field and is not listed.
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                StringBuilder sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is IEnumerable && info.PropertyType != typeof(string))
                    {
                        int idx = 0;
                        foreach (var itm in (value as IEnumerable))
                            sb.AppendLine(idx++ + ": " + itm.ToString());
                    }
                }

                sb.AppendLine("----------------------------------------------------------------------");

                return sb.ToString();
            }
        }

        public partial class FlexField
        {
            PropertyInfo[] _PropertyInfos = null;
            public BlockPreamble preamble { get; set; }
            public Byte blockNum { get; set; }
            public Byte lastPacket { get; set; }
            public Byte[] flexField { get; set; }
            /// <summary>
            /// Evaluates to 2 + 7 + 500 = 509; a const may refer to SOFTWARE_FLEX_FIELD_SIZE even
            /// though it is declared later.
            /// </summary>
            private const UInt16 blockSize = (UInt16)(2 + 7 + FlexField.SOFTWARE_FLEX_FIELD_SIZE);
            private const int SOFTWARE_FLEX_FIELD_SIZE = 500;
            /// <summary>
            /// Accumulates the payload of every block parsed since the last block 0 or ClearFlex.
            /// It is private, so ToString does not list it and ToByteArray does not send it.
            /// </summary>
            private List<Byte> fullFlexFieldBytes { get; set; }


            /// <summary>
            /// flexField starts as 500 zero bytes, and its length also sets how many bytes each
            /// ParseBlock call reads.
            /// </summary>
            public FlexField()
            {
                this.preamble = new BlockPreamble();
                preamble.layout = 0;
                preamble.length = blockSize;
                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_SOFTWARE_FLEX_FIELD;
                flexField = new Byte[SOFTWARE_FLEX_FIELD_SIZE];
                fullFlexFieldBytes = new List<byte>();
            }

            /// <summary>
            /// Each call overwrites flexField with the next flexField.Length bytes of the packet
            /// and appends them to the accumulated buffer. Block 0 starts a new buffer. Any other
            /// block number is appended in arrival order, with no check of sequence or duplicates:
            /// blocks 0, 1 and 2 give 1500 bytes, and a repeated block 1 would add its 500 bytes
            /// twice. lastPacket is stored but not consulted here.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
                int pos = 0;
                preamble.Parse(ref pkt.block, ref pos);
                blockNum = ParseByte(ref pkt.block, ref pos);
                lastPacket = ParseByte(ref pkt.block, ref pos);

                if (this.blockNum == 0)
                {
                    fullFlexFieldBytes.Clear();
                    // TrimExcess also releases the list's spare capacity, not just its contents.
                    fullFlexFieldBytes.TrimExcess();
                }

                for (int i = 0; i < flexField.Length; i++)
                {
                    flexField[i] = ParseByte(ref pkt.block, ref pos);
                    fullFlexFieldBytes.Add(flexField[i]);
                }
            }

            /// <summary>
            /// Empties the accumulated buffer without touching flexField, blockNum or lastPacket.
            /// </summary>
            public void ClearFlex()
            {
                fullFlexFieldBytes.Clear();
                fullFlexFieldBytes.TrimExcess();
            }

            /// <summary>
            /// Joins all accumulated blocks, cuts them at the first terminator byte, then decodes
            /// the result. With DecoderReplacementFallback("?"), an invalid UTF-8 sequence becomes
            /// "?" instead of throwing. Encoding.Default is tried only if the first GetString
            /// throws, and the fixed message is returned only if that throws as well.
            /// </summary>
            public string GetFullString()
            {
                byte[] flexBytes = fullFlexFieldBytes.ToArray();
                TrimEndBytes(ref flexBytes);

                var encoding = Encoding.GetEncoding("utf-8", new EncoderExceptionFallback(),
                                                            new DecoderReplacementFallback("?"));
                try
                {
                    return encoding.GetString(flexBytes);
                }
                catch { }

                try
                {
                    return Encoding.Default.GetString(flexBytes);
                }
                catch
                {
                    return "Failed To Decode FlexField: Unknown Encoding";
                }
            }

            /// <summary>
            /// Cuts the array at the first byte equal to 0 or 0xFF. For "Hi" followed by zeros the
            /// result is 2 bytes long, and everything after that byte is dropped, later blocks
            /// included. The scan stops 4 bytes short of the end, so a 0 or 0xFF in the last four
            /// positions is ignored and arrays of 4 bytes or fewer are kept whole; when no such
            /// byte is found, the array is left unchanged.
            /// </summary>
            private void TrimEndBytes(ref byte[] flexBytes)
            {
                int length = flexBytes.Length;

                for (int i = 0; i < flexBytes.Length - 4; i++)
                {
                    if (flexBytes[i] == byte.MaxValue || flexBytes[i] == 0)
                    {
                        length = i;
                        break;
                    }
                }
                if (length != flexBytes.Length)
                    Array.Resize(ref flexBytes, length);
            }

            /// <summary>
            /// Writes the preamble, the two header bytes and the current flexField only, so the
            /// output is a single block, not the accumulated text.
            /// </summary>
            public byte[] ToByteArray()
            {
                MemoryStream m = new MemoryStream();
                BinaryWriter w = new BinaryWriter(m);

                w.Write(preamble.ToByteArray());
                w.Write(blockNum);
                w.Write(lastPacket);
                w.Write(flexField);
                return m.ToArray();
            }

            /// <summary>
            /// Returns the 509 computed for blockSize, the same value the constructor put into
            /// preamble.length.
            /// </summary>
            public UInt16 BlockLength()
            {
                return blockSize;
            }

        }
    }
}
