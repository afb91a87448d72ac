/*
 * Holds three device data blocks (VMS configuration, calibration status and unit info) and
 * converts each one to and from the byte layout used on the link. Each ParseBlock reads its fields
 * from pkt.block in a fixed order, with one running index that every Parse helper moves forward.
 * VmsConfiguration.ToByteArray writes the same fields in the same order, so any field added to one
 * method must be added at the same position in the other. The preamble's layout number decides
 * whether the trailing field groups are present: they are read when the received layout allows,
 * and written when the object's own layout allows. The ToString methods list the public properties
 * through reflection for logging.
 */
using System;
using System.IO;
using System.Reflection;
using System.Collections;
using System.Text;
using System.Windows.Forms;

namespace L250_DLL
{
    public partial class Protocol
    {
        public partial class VmsConfiguration
        {

            /// <summary>
            /// Builds a configuration ready to send: a layout 2 preamble, so ToByteArray emits both
            /// trailing groups, and a full set of default values for every field ParseBlock can
            /// fill.
            /// </summary>
            public VmsConfiguration()
            {
                preamble = new BlockPreamble();
                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_VMS_CONFIG;
                // Layout 2 is the highest level either method checks, so every optional field is
                // included on the wire.
                preamble.layout = 2;
                preamble.length = 82;

                // Defaults
                engineSpeedLimitingEnabled = false;
                roadSpeedLimitingEnabled = true;
                accelerationControlEnabled = false;
                forwardPredictEnabled = false;
                pedalPumpEnabled = false;
                // Speeds and pole counts are held as floats here, but they go on the wire as a
                // whole byte plus a hundredths byte. 65.0 is sent as 65 and 0.
                roadSpeedLimit = 65.0f;
                roadSpeedPoles = 8.0f;
                engineSpeedLimit = 4000;
                engineAlternatorPulse = 20.0f;
                roadSpeedLossThrottlePercent = 30;
                pedalPumpTimeout = 1;
                accelerationRampCurve = 1;
                // Each enum field travels as a single byte, so its numeric value is what the
                // device sees.
                vehicleClassification = VmsVehicleClass.UNUSED;
                maxSpeedOffset = 0;
                pwmIdleLimit = 100;
                inputSwitch1Function = VmsInputSwitch1Function.DISABLED;
                inputSwitch1Polarity = VmsInputSwitchPolarity.ACTIVE_LOW;
                isaControlEnabled = true;
                isaSpeedUnits = VmsSpeedUnits.MPH;
                isaDistanceUnits = VmsDistanceUnits.FEET;
                isaDisplayStyle = VmsDisplayStyle.USA;
                isaForwardPredictAssistEnabled = false;
                range1SpeedLimit = 0;
                range1RpmAdder = 0;
                range2SpeedLimit = 0;
                range2RpmAdder = 0;
                hmiConfigItemsEnabled = false;
                hmiOverrideButton = true;
                hmiSpeedHoldButton = false;
                speedBias = 0;
                trailerHitchSpeed = 20;
                floorPedalOverrideDelaySec = 0;
                floorPedalOverrideEnabled = false;
                // The nine mso fields are one value per 10 mph band, from 0–9 up to 80 and above,
                // and they are sent in that order.
                msoValuesinMph0_9 = 0;
                msoValuesinMph10_19 = 0;
                msoValuesinMph20_29 = 0;
                msoValuesinMph30_39 = 0;
                msoValuesinMph40_49 = 0;
                msoValuesinMph50_59 = 0;
                msoValuesinMph60_69 = 0;
                msoValuesinMph70_79 = 0;
                msoValuesinMph80 = 0;
                inputSwitch2Function = VmsInputSwitch2Function.DISABLED;
                inputSwitch2Polarity = VmsInputSwitchPolarity.ACTIVE_LOW;
                speedLimitLostSpeedLimit = 20;
                limitedOverrideSpeedAdder = 0;
                floorPedalTimeout = 0;
                hmiOverride = 0;
                driverID = 0;
                vehicleId = 0;
                jurisdictionId = 0;

                // Added for serial stuff

                governToMaxSpeed = false;
                // This group and the hmi adder bands below are carried only when the preamble
                // layout is at least 1 or 2. A received block with a lower layout leaves these
                // defaults in place.
                hmiOverrideSpeedAdder = 0;
                hmiOverrideType = HmiOverrideType.HMI_OVERRIDE_DAYS;
                // The default override is 30, counted in the unit given by hmiOverrideType, which
                // is set to days on the line above.
                hmiOverrideDays = 30;
                hmiAdderValuesinMph0_9 = 0;
                hmiAdderValuesinMph10_19 = 0;
                hmiAdderValuesinMph20_29 = 0;
                hmiAdderValuesinMph30_39 = 0;
                hmiAdderValuesinMph40_49 = 0;
                hmiAdderValuesinMph50_59 = 0;
                hmiAdderValuesinMph60_69 = 0;
                hmiAdderValuesinMph70_79 = 0;
                hmiAdderValuesinMph80 = 0;
                stallProtect = 0;
                // invalidSpeedLimitMode is the last field of the layout 2 group, written after
                // stallProtect.
                invalidSpeedLimitMode = InvalidSpeedLimitMode.INVALID_SPEED_LIMIT_USE_SPEED_LOSS;
            }

            /// <summary>
            /// Copy constructor
            /// </summary>
            /// <param name="config"></param>
            public VmsConfiguration(VmsConfiguration config)
            {
                // Copies each field from config, including the whole and fraction bytes that back
                // the three float values, so the new object sends the same bytes until ToByteArray
                // recomputes them.
                preamble = config.preamble;
                engineSpeedLimitingEnabled = config.engineSpeedLimitingEnabled;
                roadSpeedLimitingEnabled = config.roadSpeedLimitingEnabled;
                accelerationControlEnabled = config.accelerationControlEnabled;
                forwardPredictEnabled = config.forwardPredictEnabled;
                pedalPumpEnabled = config.pedalPumpEnabled;
                roadSpeedLimitWhole = config.roadSpeedLimitWhole;
                roadSpeedLimitFraction = config.roadSpeedLimitFraction;
                roadSpeedLimit = config.roadSpeedLimit;
                roadSpeedPolesWhole = config.roadSpeedPolesWhole;
                roadSpeedPolesFraction = config.roadSpeedPolesFraction;
                roadSpeedPoles = config.roadSpeedPoles;
                engineSpeedLimit = config.engineSpeedLimit;
                engineAlternatorPulseWhole = config.engineAlternatorPulseWhole;
                engineAlternatorPulseFraction = config.engineAlternatorPulseFraction;
                engineAlternatorPulse = config.engineAlternatorPulse;
                roadSpeedLossThrottlePercent = config.roadSpeedLossThrottlePercent;
                pedalPumpTimeout = config.pedalPumpTimeout;
                accelerationRampCurve = config.accelerationRampCurve;
                vehicleClassification = config.vehicleClassification;
                maxSpeedOffset = config.maxSpeedOffset;
                pwmIdleLimit = config.pwmIdleLimit;
                inputSwitch1Function = config.inputSwitch1Function;
                inputSwitch1Polarity = config.inputSwitch1Polarity;
                isaControlEnabled = config.isaControlEnabled;
                isaSpeedUnits = config.isaSpeedUnits;
                isaDistanceUnits = config.isaDistanceUnits;
                isaDisplayStyle = config.isaDisplayStyle;
                isaForwardPredictAssistEnabled = config.isaForwardPredictAssistEnabled;
                range1SpeedLimit = config.range1SpeedLimit;
                range1RpmAdder = config.range1RpmAdder;
                range2SpeedLimit = config.range2SpeedLimit;
                range2RpmAdder = config.range2RpmAdder;
                hmiConfigItemsEnabled = config.hmiConfigItemsEnabled;
                hmiOverrideButton = config.hmiOverrideButton;
                hmiSpeedHoldButton = config.hmiSpeedHoldButton;
                hmiOverride = config.hmiOverride;
                speedBias = config.speedBias;
                trailerHitchSpeed = config.trailerHitchSpeed;
                floorPedalOverrideDelaySec = config.floorPedalOverrideDelaySec;
                floorPedalOverrideEnabled = config.floorPedalOverrideEnabled;
                msoValuesinMph0_9 = config.msoValuesinMph0_9;
                msoValuesinMph10_19 = config.msoValuesinMph10_19;
                msoValuesinMph20_29 = config.msoValuesinMph20_29;
                msoValuesinMph30_39 = config.msoValuesinMph30_39;
                msoValuesinMph40_49 = config.msoValuesinMph40_49;
                msoValuesinMph50_59 = config.msoValuesinMph50_59;
                msoValuesinMph60_69 = config.msoValuesinMph60_69;
                msoValuesinMph70_79 = config.msoValuesinMph70_79;
                msoValuesinMph80 = config.msoValuesinMph80;
                inputSwitch2Function = config.inputSwitch2Function;
                inputSwitch2Polarity = config.inputSwitch2Polarity;
                speedLimitLostSpeedLimit = config.speedLimitLostSpeedLimit;
                limitedOverrideSpeedAdder = config.limitedOverrideSpeedAdder;
                floorPedalTimeout = config.floorPedalTimeout;
                hmiOverride = config.hmiOverride;
                driverID = config.driverID;
                vehicleId = config.vehicleId;
                jurisdictionId = config.jurisdictionId;
                // These fields belong to the layout-gated groups and are copied whatever layout
                // the source preamble carries.
                governToMaxSpeed = config.governToMaxSpeed;
                hmiOverrideSpeedAdder = config.hmiOverrideSpeedAdder;
                hmiOverrideType = config.hmiOverrideType;
                hmiOverrideDays = config.hmiOverrideDays;
                hmiAdderValuesinMph0_9 = config.hmiAdderValuesinMph0_9;
                hmiAdderValuesinMph10_19 = config.hmiAdderValuesinMph10_19;
                hmiAdderValuesinMph20_29 = config.hmiAdderValuesinMph20_29;
                hmiAdderValuesinMph30_39 = config.hmiAdderValuesinMph30_39;
                hmiAdderValuesinMph40_49 = config.hmiAdderValuesinMph40_49;
                hmiAdderValuesinMph50_59 = config.hmiAdderValuesinMph50_59;
                hmiAdderValuesinMph60_69 = config.hmiAdderValuesinMph60_69;
                hmiAdderValuesinMph70_79 = config.hmiAdderValuesinMph70_79;
                hmiAdderValuesinMph80 = config.hmiAdderValuesinMph80;
                stallProtect = config.stallProtect;
                invalidSpeedLimitMode = config.invalidSpeedLimitMode;
            }

            //
            // Parse the data part of the packet received from the device into a structure
            //
            public void ParseBlock(ref GenericPkt pkt)
            {
                // idx is the read offset into pkt.block. The preamble parse advances it first, so
                // every later field is read relative to the end of the preamble.
                int idx = 0;

                // Pre-amble
                preamble.Parse(ref pkt.block, ref idx);

                // Basic VMS configuration
                byte flags = ParseByte(ref pkt.block, ref idx);
                // The first flags byte packs five enables into bits 0–4; bits 5–7 are not read.
                // For example, 0x12 gives road speed limiting and pedal pump on, with the other
                // three off.
                engineSpeedLimitingEnabled = (flags & 0x1) != 0;
                roadSpeedLimitingEnabled = (flags & 0x2) != 0;
                accelerationControlEnabled = (flags & 0x4) != 0;
                forwardPredictEnabled = (flags & 0x8) != 0;
                pedalPumpEnabled = (flags & 0x10) != 0;
                // Fixed-point pair: a whole byte, then hundredths. Bytes 55 and 50 give a
                // roadSpeedLimit of 55.5.
                roadSpeedLimitWhole = ParseByte(ref pkt.block, ref idx);
                roadSpeedLimitFraction = ParseByte(ref pkt.block, ref idx);
                // Dividing by 100f forces float arithmetic. With an integer 100, any fraction byte
                // below 100 would add zero.
                roadSpeedLimit = roadSpeedLimitWhole + (roadSpeedLimitFraction / 100f);
                roadSpeedPolesWhole = ParseByte(ref pkt.block, ref idx);
                roadSpeedPolesFraction = ParseByte(ref pkt.block, ref idx);
                roadSpeedPoles = roadSpeedPolesWhole + (roadSpeedPolesFraction / 100f);
                // engineSpeedLimit is a 16-bit field. ToByteArray writes it with BinaryWriter,
                // which uses little-endian order.
                engineSpeedLimit = ParseUInt16(ref pkt.block, ref idx);
                engineAlternatorPulseWhole = ParseByte(ref pkt.block, ref idx);
                engineAlternatorPulseFraction = ParseByte(ref pkt.block, ref idx);
                engineAlternatorPulse = engineAlternatorPulseWhole + (engineAlternatorPulseFraction / 100f);
                roadSpeedLossThrottlePercent = ParseByte(ref pkt.block, ref idx);
                pedalPumpTimeout = ParseByte(ref pkt.block, ref idx);
                accelerationRampCurve = ParseByte(ref pkt.block, ref idx);
                // The byte is cast straight to the enum, so values with no named member are kept
                // as raw numbers rather than rejected.
                vehicleClassification = (VmsVehicleClass)ParseByte(ref pkt.block, ref idx);
                // maxSpeedOffset is the only signed byte in this section, so it can carry negative
                // offsets from -128 to 127.
                maxSpeedOffset = ParseSByte(ref pkt.block, ref idx);
                pwmIdleLimit = ParseByte(ref pkt.block, ref idx);
                flags = ParseByte(ref pkt.block, ref idx);
                // The input switch byte holds the function code in bits 0–6 and the polarity in
                // bit 7.
                inputSwitch1Function = (VmsInputSwitch1Function)((byte)(flags & 0x7F));
                // Polarity keeps the masked bit itself, so the enum value read is either 0 or
                // 0x80. ToByteArray sets bit 7 only when the polarity equals ACTIVE_HIGH.
                inputSwitch1Polarity = (VmsInputSwitchPolarity)((byte)(flags & 0x80));

                // ISA configuration
                flags = ParseByte(ref pkt.block, ref idx);
                // The ISA flags byte uses bits 0–4: control enable, speed units, distance units,
                // display style and forward predict assist. Each enum is taken from a single bit,
                // so it can only be 0 or 1.
                isaControlEnabled = (flags & 0x1) != 0;
                isaSpeedUnits = (VmsSpeedUnits)((byte)((flags >> 1) & 0x1));
                isaDistanceUnits = (VmsDistanceUnits)((byte)((flags >> 2) & 0x1));
                isaDisplayStyle = (VmsDisplayStyle)((byte)((flags >> 3) & 0x1));
                isaForwardPredictAssistEnabled = ((flags >> 4) & 0x1) != 0;
                // Two speed ranges follow, each a one-byte speed limit and a 16-bit rpm adder, in
                // the order limit1, adder1, limit2, adder2.
                range1SpeedLimit = ParseByte(ref pkt.block, ref idx);
                range1RpmAdder = ParseUInt16(ref pkt.block, ref idx);
                range2SpeedLimit = ParseByte(ref pkt.block, ref idx);
                range2RpmAdder = ParseUInt16(ref pkt.block, ref idx);

                // HMI configuration
                flags = ParseByte(ref pkt.block, ref idx);
                // HMI flags use bits 0–2 only: config items, override button and speed hold
                // button.
                hmiConfigItemsEnabled = (flags & 0x1) != 0;
                hmiOverrideButton = (flags & 0x2) != 0;
                hmiSpeedHoldButton = (flags & 0x4) != 0;
                // The wire holds twice the bias. Division by 2 truncates toward zero, so a wire
                // value of 7 gives 3 and -7 gives -3, and odd values lose their low bit.
                speedBias = (sbyte)(ParseSByte(ref pkt.block, ref idx) / 2);
                trailerHitchSpeed = ParseByte(ref pkt.block, ref idx);
                flags = ParseByte(ref pkt.block, ref idx);
                // Bits 0–6 give a delay from 0 to 127 seconds, and bit 7 is the override enable,
                // so 0x85 means enabled with a 5 second delay.
                floorPedalOverrideDelaySec = (byte)(flags & 0x7F);
                floorPedalOverrideEnabled = (flags & 0x80) != 0;
                // The nine mso band bytes arrive lowest band first and are stored without scaling.
                msoValuesinMph0_9 = ParseByte(ref pkt.block, ref idx);
                msoValuesinMph10_19 = ParseByte(ref pkt.block, ref idx);
                msoValuesinMph20_29 = ParseByte(ref pkt.block, ref idx);
                msoValuesinMph30_39 = ParseByte(ref pkt.block, ref idx);
                msoValuesinMph40_49 = ParseByte(ref pkt.block, ref idx);
                msoValuesinMph50_59 = ParseByte(ref pkt.block, ref idx);
                msoValuesinMph60_69 = ParseByte(ref pkt.block, ref idx);
                msoValuesinMph70_79 = ParseByte(ref pkt.block, ref idx);
                msoValuesinMph80 = ParseByte(ref pkt.block, ref idx);
                flags = ParseByte(ref pkt.block, ref idx);
                // The second input switch uses the same packing as the first: function in bits
                // 0–6, raw polarity bit 7 kept as 0 or 0x80.
                inputSwitch2Function = (VmsInputSwitch2Function)((byte)(flags & 0x7F));
                inputSwitch2Polarity = (VmsInputSwitchPolarity)((byte)(flags & 0x80));
                speedLimitLostSpeedLimit = ParseByte(ref pkt.block, ref idx);
                limitedOverrideSpeedAdder = ParseByte(ref pkt.block, ref idx);

                // Miscellaneous configuration
                floorPedalTimeout = ParseByte(ref pkt.block, ref idx);
                // The miscellaneous section reads a 16-bit hmiOverride, two 64-bit ids and a
                // 16-bit jurisdiction id, in that order.
                hmiOverride = ParseUInt16(ref pkt.block, ref idx);
                driverID = ParseUInt64(ref pkt.block, ref idx);
                vehicleId = ParseUInt64(ref pkt.block, ref idx);
                jurisdictionId = ParseUInt16(ref pkt.block, ref idx);

                // For serial use

                if (preamble.layout >= 1)
                {
                    // This group is present only when the received preamble reports layout 1 or
                    // later. If it is absent, these four fields keep whatever values they already
                    // had, such as constructor defaults or an earlier parse.
                    governToMaxSpeed = ParseBool(ref pkt.block, ref idx);
                    hmiOverrideSpeedAdder = ParseByte(ref pkt.block, ref idx);
                    hmiOverrideType = (HmiOverrideType)ParseByte(ref pkt.block, ref idx);
                    hmiOverrideDays = ParseByte(ref pkt.block, ref idx);
                }

                // Layout 2 adds nine hmi adder bands plus stallProtect and invalidSpeedLimitMode,
                // read after the layout 1 group because the index runs straight on from it.
                if (preamble.layout >= 2)
                {
                    hmiAdderValuesinMph0_9 = ParseByte(ref pkt.block, ref idx);
                    hmiAdderValuesinMph10_19 = ParseByte(ref pkt.block, ref idx);
                    hmiAdderValuesinMph20_29 = ParseByte(ref pkt.block, ref idx);
                    hmiAdderValuesinMph30_39 = ParseByte(ref pkt.block, ref idx);
                    hmiAdderValuesinMph40_49 = ParseByte(ref pkt.block, ref idx);
                    hmiAdderValuesinMph50_59 = ParseByte(ref pkt.block, ref idx);
                    hmiAdderValuesinMph60_69 = ParseByte(ref pkt.block, ref idx);
                    hmiAdderValuesinMph70_79 = ParseByte(ref pkt.block, ref idx);
                    hmiAdderValuesinMph80 = ParseByte(ref pkt.block, ref idx);
                    stallProtect = ParseByte(ref pkt.block, ref idx);
                    invalidSpeedLimitMode = (InvalidSpeedLimitMode)ParseByte(ref pkt.block, ref idx);
                }
            }


            //
            // Convert the structure to a byte array
            //
            public byte[] ToByteArray()
            {
                // Fields are appended in exactly the order ParseBlock reads them, and multi-byte
                // values go out little-endian through BinaryWriter. The result is the preamble
                // bytes followed by the payload.
                MemoryStream stream = new MemoryStream();
                BinaryWriter binaryWriter = new BinaryWriter(stream);

                // Pre-amble
                binaryWriter.Write(preamble.ToByteArray());

                // Basic VMS configuration
                byte flags = 0;
                // Bits are set only for enabled features, and the flags byte starts at 0, so bits
                // 5–7 always go out clear.
                if (engineSpeedLimitingEnabled) flags |= 0x1;
                if (roadSpeedLimitingEnabled) flags |= 0x2;
                if (accelerationControlEnabled) flags |= 0x4;
                if (forwardPredictEnabled) flags |= 0x8;
                if (pedalPumpEnabled) flags |= 0x10;
                binaryWriter.Write(flags);
                // This call also updates the stored whole and fraction fields, so after it runs
                // they match the float values. Truncate takes the whole part, and the remainder
                // times 100 is rounded to the hundredths byte. 65.5 gives 65 and 50.
                roadSpeedLimitWhole = (byte)Math.Truncate(roadSpeedLimit);
                // Because of rounding, a remainder close to 1 can produce 100. For example, 8.996
                // gives whole 8 and fraction 100, which ParseBlock reads back as 9.0.
                roadSpeedLimitFraction = (byte)Math.Round((roadSpeedLimit - (float)roadSpeedLimitWhole) * 100f);
                binaryWriter.Write(roadSpeedLimitWhole);
                binaryWriter.Write(roadSpeedLimitFraction);
                roadSpeedPolesWhole = (byte)Math.Truncate(roadSpeedPoles);
                roadSpeedPolesFraction = (byte)Math.Round((roadSpeedPoles - (float)roadSpeedPolesWhole) * 100f);
                binaryWriter.Write(roadSpeedPolesWhole);
                binaryWriter.Write(roadSpeedPolesFraction);
                // The engine speed limit is written in its declared type's width. ParseBlock reads
                // it as 16 bits, so the two widths must stay the same.
                binaryWriter.Write(engineSpeedLimit);
                engineAlternatorPulseWhole = (byte)Math.Truncate(engineAlternatorPulse);
                engineAlternatorPulseFraction = (byte)Math.Round((engineAlternatorPulse - (float)engineAlternatorPulseWhole) * 100f);
                binaryWriter.Write(engineAlternatorPulseWhole);
                binaryWriter.Write(engineAlternatorPulseFraction);
                binaryWriter.Write(roadSpeedLossThrottlePercent);
                binaryWriter.Write(pedalPumpTimeout);
                binaryWriter.Write(accelerationRampCurve);
                // The enum is narrowed to a byte, so only its low 8 bits are sent.
                binaryWriter.Write((byte)vehicleClassification);
                // maxSpeedOffset is written as the field's own type, and ParseBlock reads it back
                // as one signed byte.
                binaryWriter.Write(maxSpeedOffset);
                binaryWriter.Write(pwmIdleLimit);
                // The function value is used as the low bits as it stands, and bit 7 is set only
                // for ACTIVE_HIGH. So a polarity of ACTIVE_LOW, or the raw 0 from parsing, leaves
                // bit 7 clear.
                flags = (byte)inputSwitch1Function;
                if (inputSwitch1Polarity == VmsInputSwitchPolarity.ACTIVE_HIGH)
                    flags |= 0x80;
                binaryWriter.Write(flags);

                // ISA configuration
                flags = 0;
                // Each ISA enum is shifted into its own bit: speed units to bit 1, distance units
                // to bit 2, display style to bit 3. With speed units 1 and control on, the byte is
                // 0x03.
                flags |= (byte)(isaControlEnabled ? 0x1 : 0);
                flags |= (byte)((byte)isaSpeedUnits << 1);
                flags |= (byte)((byte)isaDistanceUnits << 2);
                flags |= (byte)((byte)isaDisplayStyle << 3);
                // Forward predict assist takes bit 4, matching the (flags >> 4) & 0x1 test in
                // ParseBlock.
                flags |= (byte)(isaForwardPredictAssistEnabled ? 0x1 << 4 : 0);
                binaryWriter.Write(flags);
                binaryWriter.Write(range1SpeedLimit);
                binaryWriter.Write(range1RpmAdder);
                binaryWriter.Write(range2SpeedLimit);
                binaryWriter.Write(range2RpmAdder);

                // HMI configuration
                flags = 0;
                // HMI flags use bits 0–2 in the same order ParseBlock tests them: config items,
                // override button, speed hold.
                flags |= (byte)(hmiConfigItemsEnabled ? 0x1 : 0);
                flags |= (byte)(hmiOverrideButton ? 0x1 << 1 : 0);
                flags |= (byte)(hmiSpeedHoldButton ? 0x1 << 2 : 0);
                binaryWriter.Write(flags);
                // The bias is doubled for the wire: 5 is sent as 10. Only biases from -64 to 63
                // fit in the signed byte, and products outside that range wrap when narrowed.
                binaryWriter.Write((sbyte)(speedBias * 2));
                binaryWriter.Write(trailerHitchSpeed);
                // The delay is masked to 7 bits so it cannot reach the enable bit. A delay of 130
                // is sent as 2, and bit 7 then carries the enable.
                flags = (byte)(floorPedalOverrideDelaySec & 0x7F);
                flags |= (byte)(floorPedalOverrideEnabled ? 0x80 : 0);
                binaryWriter.Write(flags);
                binaryWriter.Write(msoValuesinMph0_9);
                binaryWriter.Write(msoValuesinMph10_19);
                binaryWriter.Write(msoValuesinMph20_29);
                binaryWriter.Write(msoValuesinMph30_39);
                binaryWriter.Write(msoValuesinMph40_49);
                binaryWriter.Write(msoValuesinMph50_59);
                binaryWriter.Write(msoValuesinMph60_69);
                binaryWriter.Write(msoValuesinMph70_79);
                binaryWriter.Write(msoValuesinMph80);
                // The same packing as input switch 1: function in the low bits, with bit 7 added
                // only for ACTIVE_HIGH.
                flags = (byte)inputSwitch2Function;
                if (inputSwitch2Polarity == VmsInputSwitchPolarity.ACTIVE_HIGH)
                    flags |= 0x80;
                binaryWriter.Write(flags);
                binaryWriter.Write(speedLimitLostSpeedLimit);
                binaryWriter.Write(limitedOverrideSpeedAdder);

                // Miscellaneous configuration
                binaryWriter.Write(floorPedalTimeout);
                // hmiOverride, the two ids and the jurisdiction id use the widths of their
                // declared types, which ParseBlock expects to be 16, 64, 64 and 16 bits.
                binaryWriter.Write(hmiOverride);
                binaryWriter.Write(driverID);
                binaryWriter.Write(vehicleId);
                binaryWriter.Write(jurisdictionId);

                // For serial use

                if (preamble.layout >= 1)
                {
                    // Gated by this object's own layout, not by any received one. The constructor
                    // sets layout 2, so a new object includes both groups. governToMaxSpeed is
                    // written by BinaryWriter as one byte, 0 or 1.
                    binaryWriter.Write(governToMaxSpeed);
                    binaryWriter.Write(hmiOverrideSpeedAdder);
                    binaryWriter.Write((byte)hmiOverrideType);
                    binaryWriter.Write(hmiOverrideDays);
                }

                // The layout 2 group is written after the layout 1 group, as ParseBlock expects
                // when it reads past it.
                if (preamble.layout >= 2)
                {
                    binaryWriter.Write(hmiAdderValuesinMph0_9);
                    binaryWriter.Write(hmiAdderValuesinMph10_19);
                    binaryWriter.Write(hmiAdderValuesinMph20_29);
                    binaryWriter.Write(hmiAdderValuesinMph30_39);
                    binaryWriter.Write(hmiAdderValuesinMph40_49);
                    binaryWriter.Write(hmiAdderValuesinMph50_59);
                    binaryWriter.Write(hmiAdderValuesinMph60_69);
                    binaryWriter.Write(hmiAdderValuesinMph70_79);
                    binaryWriter.Write(hmiAdderValuesinMph80);
                    binaryWriter.Write(stallProtect);
                    binaryWriter.Write((byte)invalidSpeedLimitMode);
                }

                // ToArray returns a copy of everything written to the memory stream, whatever the
                // stream's current position.
                return stream.ToArray();
            }

            /// <summary>
            /// Compares configuration values field by field; the preamble itself is not compared.
            /// Floats are compared exactly, so 55.5 and a value parsed as 55.49 differ.
            /// </summary>
            public bool Equals(Protocol.VmsConfiguration other)
            {
                // A null argument is unequal instead of throwing on the first member access.
                if (other == null)
                {
                    return false;
                }
                // Every field outside the layout-gated groups must match. The three floats are
                // compared, not their whole and fraction bytes.
                if (engineSpeedLimitingEnabled == other.engineSpeedLimitingEnabled && roadSpeedLimitingEnabled == other.roadSpeedLimitingEnabled && accelerationControlEnabled == other.accelerationControlEnabled && forwardPredictEnabled == other.forwardPredictEnabled && pedalPumpEnabled == other.pedalPumpEnabled && roadSpeedLimit == other.roadSpeedLimit && roadSpeedPoles == other.roadSpeedPoles && engineSpeedLimit == other.engineSpeedLimit && engineAlternatorPulse == other.engineAlternatorPulse && roadSpeedLossThrottlePercent == other.roadSpeedLossThrottlePercent && pedalPumpTimeout == other.pedalPumpTimeout && accelerationRampCurve == other.accelerationRampCurve && vehicleClassification == other.vehicleClassification && maxSpeedOffset == other.maxSpeedOffset && pwmIdleLimit == other.pwmIdleLimit && inputSwitch1Function == other.inputSwitch1Function && inputSwitch1Polarity == other.inputSwitch1Polarity && isaControlEnabled == other.isaControlEnabled && isaSpeedUnits == other.isaSpeedUnits && isaDistanceUnits == other.isaDistanceUnits && isaDisplayStyle == other.isaDisplayStyle && isaForwardPredictAssistEnabled == other.isaForwardPredictAssistEnabled && range1SpeedLimit == other.range1SpeedLimit && range1RpmAdder == other.range1RpmAdder && range2SpeedLimit == other.range2SpeedLimit && range2RpmAdder == other.range2RpmAdder && hmiConfigItemsEnabled == other.hmiConfigItemsEnabled && hmiOverrideButton == other.hmiOverrideButton && hmiSpeedHoldButton == other.hmiSpeedHoldButton && speedBias == other.speedBias && trailerHitchSpeed == other.trailerHitchSpeed && floorPedalOverrideDelaySec == other.floorPedalOverrideDelaySec && floorPedalOverrideEnabled == other.floorPedalOverrideEnabled && msoValuesinMph0_9 == other.msoValuesinMph0_9 && msoValuesinMph10_19 == other.msoValuesinMph10_19 && msoValuesinMph20_29 == other.msoValuesinMph20_29 && msoValuesinMph30_39 == other.msoValuesinMph30_39 && msoValuesinMph40_49 == other.msoValuesinMph40_49 && msoValuesinMph50_59 == other.msoValuesinMph50_59 && msoValuesinMph60_69 == other.msoValuesinMph60_69 && msoValuesinMph70_79 == other.msoValuesinMph70_79 && msoValuesinMph80 == other.msoValuesinMph80 && inputSwitch2Function == other.inputSwitch2Function && inputSwitch2Polarity == other.inputSwitch2Polarity && speedLimitLostSpeedLimit == other.speedLimitLostSpeedLimit && limitedOverrideSpeedAdder == other.limitedOverrideSpeedAdder && floorPedalTimeout == other.floorPedalTimeout && hmiOverride == other.hmiOverride && driverID == other.driverID && vehicleId == other.vehicleId && jurisdictionId == other.jurisdictionId)
                {
                    // The layout 1 fields are compared only when other's preamble exists and
                    // reports layout 1 or above. Otherwise they are skipped, so objects that
                    // differ only there still compare equal.
                    if (other.preamble == null || other.preamble.layout < 1 || (governToMaxSpeed == other.governToMaxSpeed && hmiOverrideSpeedAdder == other.hmiOverrideSpeedAdder && hmiOverrideType == other.hmiOverrideType && hmiOverrideDays == other.hmiOverrideDays))
                    {
                        // The same rule applies to the layout 2 fields, using the other object's
                        // layout and not this object's.
                        if (other.preamble == null || other.preamble.layout < 2 || (hmiAdderValuesinMph0_9 == other.hmiAdderValuesinMph0_9 && hmiAdderValuesinMph10_19 == other.hmiAdderValuesinMph10_19 && hmiAdderValuesinMph20_29 == other.hmiAdderValuesinMph20_29 && hmiAdderValuesinMph30_39 == other.hmiAdderValuesinMph30_39 && hmiAdderValuesinMph40_49 == other.hmiAdderValuesinMph40_49 && hmiAdderValuesinMph50_59 == other.hmiAdderValuesinMph50_59 && hmiAdderValuesinMph60_69 == other.hmiAdderValuesinMph60_69 && hmiAdderValuesinMph70_79 == other.hmiAdderValuesinMph70_79 && hmiAdderValuesinMph80 == other.hmiAdderValuesinMph80 && stallProtect == other.stallProtect && invalidSpeedLimitMode == other.invalidSpeedLimitMode))
                        {
                            return true;
                        }
                    }
                }
                // Reached when any compared field differs.
                return false;
            }

            /// <summary>
            /// Writes one "Name: value" line for each public property, found by reflection.
            /// Properties that hold collections also list their items with an index, and a divider
            /// line ends the text.
            /// </summary>
            public override string ToString()
            {
                // The property list is read on the first call and reused after that, so repeated
                // logging avoids the reflection lookup.
                if (_PropertyInfos == null)
                {
                    _PropertyInfos = GetType().GetProperties();
                }

                StringBuilder stringBuilder = new StringBuilder();
                foreach (PropertyInfo propertyInfo in _PropertyInfos)
                {
                    // A null property value is printed as "(null)" so the ToString call below
                    // never runs on null.
                    object value = propertyInfo.GetValue(this, null) ?? "(null)";
                    stringBuilder.AppendLine(propertyInfo.Name + ": " + value.ToString());
                    // Strings are themselves enumerable, so they are excluded to avoid listing one
                    // line per character.
                    if (value is IEnumerable && propertyInfo.PropertyType != typeof(string))
                    {
                        int index = 0;
                        foreach (object item in value as IEnumerable)
                        {
                            stringBuilder.AppendLine(index++ + ": " + item.ToString());
                        }
                    }
                }

                // The dashed line separates consecutive dumps in a log.
                stringBuilder.AppendLine("----------------------------------------------------------------------");
                return stringBuilder.ToString();
            }
        }

        /// <summary>
        /// Progress and result of a calibration as reported by the device, with an optional ASCII
        /// error message. Only ParseBlock fills it; there is no serializer here.
        /// </summary>
        public class VmsCalibrationStatus
        {
            /// <summary>
            /// Upper bound on the error text length; a length byte above 128 causes the message to
            /// be dropped.
            /// </summary>
            private const int MAX_CAL_ERROR_MSG_LEN = 128;
            /// <summary>
            /// Cache for the property list used by ToString, filled on first use.
            /// </summary>
            private PropertyInfo[] _PropertyInfos;

            public BlockPreamble preamble { get; set; }
            public VmsCalStatus calibrationStatus { get; set; }
            public byte calibrationStepPercent { get; set; }
            public byte calibrationErrorCode { get; set; }
            /// <summary>
            /// The length exactly as received. It is kept even when the message itself is rejected,
            /// so it may not match errorMessage.Length.
            /// </summary>
            public byte errorMessageLength { get; set; }
            public string errorMessage { get; set; }

            /// <summary>
            /// Sets up an empty status whose preamble carries the calibration status magic number
            /// and layout 0. errorMessage starts as an empty string rather than null.
            /// </summary>
            public VmsCalibrationStatus()
            {
                preamble = new BlockPreamble();
                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_VMS_CAL_STATUS;
                preamble.layout = 0;
                errorMessage = string.Empty;
            }

            /// <summary>
            /// Copy constructor
            /// </summary>
            /// <param name="stat"></param>
            public VmsCalibrationStatus(VmsCalibrationStatus stat)
            {
                // Copies every property, including the stored message length, without re-checking
                // it against the message.
                preamble = stat.preamble;
                calibrationStatus = stat.calibrationStatus;
                calibrationStepPercent = stat.calibrationStepPercent;
                calibrationErrorCode = stat.calibrationErrorCode;
                errorMessageLength = stat.errorMessageLength;
                errorMessage = stat.errorMessage;
            }

            //
            // Parse the data part of the packet received from the device into a structure
            //
            public void ParseBlock(ref GenericPkt pkt)
            {
                // Read order after the preamble: status, step percent, error code and message
                // length (one byte each), then the message bytes.
                int idx = 0;

                // Pre-amble
                preamble.Parse(ref pkt.block, ref idx);

                calibrationStatus = (VmsCalStatus)ParseByte(ref pkt.block, ref idx);
                calibrationStepPercent = ParseByte(ref pkt.block, ref idx);
                calibrationErrorCode = ParseByte(ref pkt.block, ref idx);
                // This byte says how many message bytes follow. It is checked before any of them
                // are read.
                errorMessageLength = ParseByte(ref pkt.block, ref idx);
                try
                {
                    // The text is read only if the length is from 1 to 128 and that many bytes
                    // remain in the block. For example, a length of 200 or a length running past
                    // the end gives an empty message.
                    if ((errorMessageLength > 0) && (errorMessageLength <= MAX_CAL_ERROR_MSG_LEN) && ((idx + errorMessageLength) <= pkt.block.Length))
                    {
                        // The message is copied directly from the block rather than through
                        // ParseByte, so idx is moved by hand on the next lines.
                        byte[] buf = new byte[errorMessageLength];
                        Array.Copy(pkt.block, idx, buf, 0, errorMessageLength);
                        idx += errorMessageLength;
                        // ASCII decoding turns any byte above 127 into a question mark and keeps
                        // zero bytes in the string.
                        errorMessage = System.Text.Encoding.ASCII.GetString(buf);
                    }
                    else
                    {
                        // A zero length or a length that fails the checks gives an empty message,
                        // not a partial one.
                        errorMessage = string.Empty;
                    }
                }

                catch
                {
                    // Any exception in the copy or decode is swallowed, and this fixed text
                    // replaces the message, so ParseBlock does not throw at this step.
                    errorMessage = "Failed to parse error message!";
                }
            }


            /// <summary>
            /// The same reflection-based dump as in VmsConfiguration: one "Name: value" line per
            /// public property, with items of non-string collections listed by index.
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null)
                {
                    _PropertyInfos = GetType().GetProperties();
                }

                StringBuilder stringBuilder = new StringBuilder();
                foreach (PropertyInfo propertyInfo in _PropertyInfos)
                {
                    object value = propertyInfo.GetValue(this, null) ?? "(null)";
                    stringBuilder.AppendLine(propertyInfo.Name + ": " + value.ToString());
                    if (value is IEnumerable && propertyInfo.PropertyType != typeof(string))
                    {
                        int index = 0;
                        foreach (object item in value as IEnumerable)
                        {
                            stringBuilder.AppendLine(index++ + ": " + item.ToString());
                        }
                    }
                }

                stringBuilder.AppendLine("----------------------------------------------------------------------");
                return stringBuilder.ToString();
            }
        }

        public partial class VmsUnitInfo
        {
            /// <summary>
            /// Size constants for the unit info response. The serial and part numbers each take
            /// exactly 14 bytes on the wire.
            /// </summary>
            private const int MAX_INFO_RESP_DATA_LEN = 128;
            /// <summary>
            /// ParseBlock reads exactly this many bytes for the serial number, whatever text they
            /// contain.
            /// </summary>
            private const int VMS_SERIAL_NUM_LEN = 14;
            private const int VMS_PART_NUM_LEN = 14;

            private PropertyInfo[] _PropertyInfos;

            /// <summary>
            /// Identity of the unit: serial number, part number, and application and boot versions
            /// as dotted strings.
            /// </summary>
            public BlockPreamble preamble { get; set; }
            public string serialNumber { get; set; }
            public string partNumber { get; set; }
            public string appVersion { get; set; }
            public string bootVersion { get; set; }

            /// <summary>
            /// Sets up an empty block with the unit info magic number, layout 0 and a length of 41.
            /// The string properties stay null until ParseBlock runs.
            /// </summary>
            public VmsUnitInfo()
            {
                preamble = new BlockPreamble();
                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_VMS_UNIT_INFO;
                preamble.layout = 0;
                preamble.length = 41;
            }

            /// <summary>
            /// Copy constructor
            /// </summary>
            /// <param name="info"></param>
            public VmsUnitInfo(VmsUnitInfo info)
            {
                // Copies the preamble and the four strings from info.
                preamble = info.preamble;
                serialNumber = info.serialNumber;
                partNumber = info.partNumber;
                appVersion = info.appVersion;
                bootVersion = info.bootVersion;
            }

            /// <summary>
            /// Reads 14 serial bytes, then 14 part number bytes, then two 3-byte versions,
            /// application first and boot second. All of them are taken one byte at a time through
            /// the shared idx.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
                int idx = 0;
                byte[] buf;
                byte high, mid, low;

                // Pre-amble
                preamble.Parse(ref pkt.block, ref idx);

                // A fresh buffer is used for each field, so the serial bytes are not overwritten
                // when the part number is read.
                buf = new byte[VMS_SERIAL_NUM_LEN];
                for (int i = 0; i < VMS_SERIAL_NUM_LEN; i++)
                {
                    buf[i] = ParseByte(ref pkt.block, ref idx);
                }
                // The fixed 14-byte field is turned into text by ByteArrayToString.
                serialNumber = ByteArrayToString(buf);

                buf = new byte[VMS_PART_NUM_LEN];
                for (int i = 0; i < VMS_PART_NUM_LEN; i++)
                {
                    buf[i] = ParseByte(ref pkt.block, ref idx);
                }
                partNumber = ByteArrayToString(buf);

                // Each version is three bytes, read in the order high, mid, low.
                high = ParseByte(ref pkt.block, ref idx);
                mid = ParseByte(ref pkt.block, ref idx);
                low = ParseByte(ref pkt.block, ref idx);
                // The bytes are printed as decimal numbers joined by dots, so 1, 2 and 10 give
                // "1.2.10"; they are not zero-padded.
                appVersion = high + "." + mid + "." + low;
                // The boot version follows right after the application version, in the same
                // three-byte format.
                high = ParseByte(ref pkt.block, ref idx);
                mid = ParseByte(ref pkt.block, ref idx);
                low = ParseByte(ref pkt.block, ref idx);
                bootVersion = high + "." + mid + "." + low;

            }
        }
    }
}
