/*
 * Converts the PamV3Options settings block between its byte form and object form, and declares the
 * Engineering settings with attributes that tie each property to a named unified option.
 * ParseBlock walks pkt.block with one running offset: each Protocol helper or nested Parse call
 * reads its field and moves the offset on, so the order of the calls is the byte layout.
 * ToByteArray writes the same fields in the same order through a BinaryWriter, then a bit-packed
 * flags byte and a zero-filled tail. ToString renders public properties by reflection, and Equals
 * compares those renderings rather than bytes. Any field added, removed or resized has to change
 * in ParseBlock and ToByteArray at the same position, or every later field shifts.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Reflection;
using PlusDeviceHandler;

namespace L250_DLL
{
	public partial class Protocol
	{
        public partial class PamV3Options
        {
            /// <summary>
            /// Members carry explicit values 10, 25 and 75, and these numbers are the bytes sent,
            /// through the byte casts in ParseBlock and ToByteArray. A received byte such as 30
            /// still casts without error and is kept as an unnamed enum value.
            /// </summary>
            public enum ImageCompression { LOW = 10, STANDARD = 25, HIGH = 75, }

            /// <summary>
            /// No explicit values, so LOW, MEDIUM and HIGH are 0, 1 and 2 in the byte stream.
            /// Reordering or inserting members would change what each received byte means.
            /// </summary>
            public enum ImageSize { LOW, MEDIUM, HIGH, }

            // Method to parse a Byte Block
            public void ParseBlock(ref GenericPkt pkt)
            {
                // One cursor is shared by every read below, and each call advances it by the
                // amount it consumed. A read of the wrong width therefore misplaces every field
                // after it. Parsing starts at the first byte of pkt.block, with the preamble.
                int offset = 0;

                // The preamble's own Parse decides how many bytes it takes and moves offset past
                // them, so every later field depends on that size.
                this.preamble.Parse(ref pkt.block, ref offset);

                // Thirty-two image masks are read back to back with 32-bit reads, followed by
                // thirty-two transmit masks. Their order must match the writes in ToByteArray
                // exactly.
                this.eventImageMask1 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask2 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask3 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask4 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask5 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask6 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask7 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask8 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask9 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask10 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask11 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask12 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask13 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask14 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask15 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask16 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask17 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask18 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask19 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask20 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask21 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask22 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask23 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask24 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask25 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask26 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask27 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask28 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask29 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask30 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask31 = ParseUInt32(ref pkt.block, ref offset);
                this.eventImageMask32 = ParseUInt32(ref pkt.block, ref offset);

                // The transmit masks follow the last image mask directly, with nothing between the
                // two groups.
                this.eventTransmitMask1 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask2 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask3 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask4 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask5 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask6 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask7 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask8 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask9 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask10 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask11 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask12 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask13 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask14 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask15 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask16 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask17 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask18 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask19 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask20 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask21 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask22 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask23 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask24 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask25 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask26 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask27 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask28 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask29 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask30 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask31 = ParseUInt32(ref pkt.block, ref offset);
                this.eventTransmitMask32 = ParseUInt32(ref pkt.block, ref offset);

                // From here the reads mix widths: three 32-bit intervals, a 16-bit port, then a
                // run of bools. The writes in ToByteArray must take the same widths at the same
                // positions.
                this.dailyServerPingMinutes = Protocol.ParseUInt32(ref pkt.block, ref offset);
                this.failedServerPingMinutes = Protocol.ParseUInt32(ref pkt.block, ref offset);
                this.statusUpdateSeconds = Protocol.ParseUInt32(ref pkt.block, ref offset);
                this.serverPort = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.gpsEnabled = Protocol.ParseBool(ref pkt.block, ref offset);
                this.cellularEnabled = Protocol.ParseBool(ref pkt.block, ref offset);
                this.wdmsDebug = Protocol.ParseBool(ref pkt.block, ref offset);
                this.filesysDebug = Protocol.ParseBool(ref pkt.block, ref offset);
                this.serialDebug = Protocol.ParseBool(ref pkt.block, ref offset);
                this.storeGps = Protocol.ParseBool(ref pkt.block, ref offset);
                // The byte is cast to ImageCompression with no range check. For example, byte 25
                // gives STANDARD, while byte 30 is kept as an unnamed value and goes back out as
                // 30 through ToByteArray's byte cast.
                this.jpegCompressionRatio = (ImageCompression)Protocol.ParseByte(ref pkt.block, ref offset);
                this.ledHeartbeatEnabled = Protocol.ParseBool(ref pkt.block, ref offset);
                // Same unchecked cast as above. Byte 1 gives MEDIUM, and byte 5 is kept as an
                // unnamed value.
                this.imageSize = (ImageSize)Protocol.ParseByte(ref pkt.block, ref offset);
                this.imageFooterEnabled = Protocol.ParseBool(ref pkt.block, ref offset);
                this.systemLogEnabled = Protocol.ParseBool(ref pkt.block, ref offset);
                this.roamingEnabled = Protocol.ParseBool(ref pkt.block, ref offset);

                // The loop count comes from the existing arrays, not from the packet, so both
                // arrays must already have their final lengths before parsing. Each element's
                // Parse consumes its own span. Example: with 4 programTests entries, four
                // consecutive records are read before the first randomTests record.
                for (int i = 0; i < this.programTests.Length; i++)
                {
                    this.programTests[i].Parse(ref pkt.block, ref offset);
                }
                for (int i = 0; i < this.randomTests.Length; i++)
                {
                    this.randomTests[i].Parse(ref pkt.block, ref offset);
                }

                // The face and image-confirmation settings come straight after the last
                // random-test record, so a change in the size of the test records moves them.
                this.humanFaceDetection = Protocol.ParseBool(ref pkt.block, ref offset);
                this.clientFaceRecognition = Protocol.ParseBool(ref pkt.block, ref offset);
                this.imageConfirmationAttempts = Protocol.ParseByte(ref pkt.block, ref offset);
                this.enableManualAlcoholTest = Protocol.ParseBool(ref pkt.block, ref offset);
                this.imageConfirmationTimeout = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.warnLevel = this.warnLevel = Protocol.ParseUInt32(ref pkt.block, ref offset);
                this.failLevel = this.failLevel = Protocol.ParseUInt32(ref pkt.block, ref offset);
                // Together with the two reads above, three 32-bit level values sit back to back
                // here, followed by a one-byte enable and two one-byte maximums.
                this.highBacLevel = Protocol.ParseUInt32(ref pkt.block, ref offset);
                this.highBracEnabled = Protocol.ParseBool(ref pkt.block, ref offset);
                this.maxAborts = Protocol.ParseByte(ref pkt.block, ref offset);
                this.maxVio = Protocol.ParseByte(ref pkt.block, ref offset);
                // Each of these six nested records parses itself and moves offset on. They are
                // read in this fixed order, which ToByteArray repeats.
                this.gracePeriodFailure.Parse(ref pkt.block, ref offset);
                this.gracePeriodServiceDate.Parse(ref pkt.block, ref offset);
                this.gracePeriodEventLogFull.Parse(ref pkt.block, ref offset);
                this.gracePeriodViolation.Parse(ref pkt.block, ref offset);
                this.maxAttemptsResetSetting.Parse(ref pkt.block, ref offset);
                this.periodServiceReminder.Parse(ref pkt.block, ref offset);
                // Each of the next five settings takes one byte. The casts to HumMethod,
                // LanguageSetting, DateFormat and TimeFormat do not check the value against the
                // defined members.
                this.humEnabled = (HumMethod)Protocol.ParseByte(ref pkt.block, ref offset);
                this.audioLevel = Protocol.ParseByte(ref pkt.block, ref offset);
                this.languageSelect = (LanguageSetting)Protocol.ParseByte(ref pkt.block, ref offset);
                this.L250_dateFormat = (DateFormat)Protocol.ParseByte(ref pkt.block, ref offset);
                this.L250_timeFormat = (TimeFormat)Protocol.ParseByte(ref pkt.block, ref offset);
                // The time zone is one byte here, and a separate minutes byte is read much later,
                // after the DST boundary records.
                this.timeZone = Protocol.ParseByte(ref pkt.block, ref offset);
                this.enableBreathTempAbort = Protocol.ParseBool(ref pkt.block, ref offset);
                this.dstEnabled = Protocol.ParseBool(ref pkt.block, ref offset);
                this.highCellTempAbort = Protocol.ParseBool(ref pkt.block, ref offset);
                this.logBreathTempData = Protocol.ParseBool(ref pkt.block, ref offset);
                this.fcBreathSignatureAbortEnable = Protocol.ParseBool(ref pkt.block, ref offset);
                this.humOverrideBreathSignatureAbort = Protocol.ParseBool(ref pkt.block, ref offset);
                this.oneValidBreathSignatureAcceptsSample = Protocol.ParseBool(ref pkt.block, ref offset);
                this.dispPassBrac = Protocol.ParseBool(ref pkt.block, ref offset);
                this.dispWarnBrac = Protocol.ParseBool(ref pkt.block, ref offset);
                this.dispFailBrac = Protocol.ParseBool(ref pkt.block, ref offset);
                this.bracDisplayType = (BracDisplayFormat)Protocol.ParseByte(ref pkt.block, ref offset);
                // The timings mix two 32-bit reads with two 16-bit reads. The 16-bit ones can
                // deliver at most 65535.
                this.mabtWaitAbortsTimeSec = Protocol.ParseUInt32(ref pkt.block, ref offset);
                this.blowWaitSec = Protocol.ParseUInt32(ref pkt.block, ref offset);
                this.initialFailWaitSec = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.abortIntervalSec = Protocol.ParseUInt16(ref pkt.block, ref offset);
                // The only float in the block sits between the 16-bit timings and a one-byte enum.
                // ToByteArray writes it back at the same position.
                this.minBreathSampleVolume = Protocol.ParseFloat(ref pkt.block, ref offset);
                this.overrideBypassSetting = (OverrideSetting)Protocol.ParseByte(ref pkt.block, ref offset);
                // A 64-bit read followed by a 16-bit one, the widest field in the block.
                this.vehicleId = Protocol.ParseUInt64(ref pkt.block, ref offset);
                this.jurisdictionId = Protocol.ParseUInt16(ref pkt.block, ref offset);
                // Four more self-parsing grace-period records, in the same order as in
                // ToByteArray.
                this.gracePeriodProgramTestFailed.Parse(ref pkt.block, ref offset);
                this.gracePeriodProgramTestRefused.Parse(ref pkt.block, ref offset);
                this.gracePeriodRandomTestFailed.Parse(ref pkt.block, ref offset);
                this.gracePeriodRandomTestRefused.Parse(ref pkt.block, ref offset);
                // Four bools, then four one-byte maximums, then five bools. These single-byte
                // groups must keep their order, because nothing in the data marks where one group
                // ends.
                this.vioProgramTestFailedCountToOverall = Protocol.ParseBool(ref pkt.block, ref offset);
                this.vioProgramTestRefusedCountToOverall = Protocol.ParseBool(ref pkt.block, ref offset);
                this.vioRandomTestFailedCountToOverall = Protocol.ParseBool(ref pkt.block, ref offset);
                this.vioRandomTestRefusedCountToOverall = Protocol.ParseBool(ref pkt.block, ref offset);
                this.maxVioProgramTestFailed = Protocol.ParseByte(ref pkt.block, ref offset);
                this.maxVioProgramTestRefused = Protocol.ParseByte(ref pkt.block, ref offset);
                this.maxVioRandomTestFailed = Protocol.ParseByte(ref pkt.block, ref offset);
                this.maxVioRandomTestRefused = Protocol.ParseByte(ref pkt.block, ref offset);
                this.alertRecordedViolation = Protocol.ParseBool(ref pkt.block, ref offset);
                this.alertRecordedProgramTestFailed = Protocol.ParseBool(ref pkt.block, ref offset);
                this.alertRecordedProgramTestRefused = Protocol.ParseBool(ref pkt.block, ref offset);
                this.alertRecordedRandomTestFailed = Protocol.ParseBool(ref pkt.block, ref offset);
                this.alertRecordedRandomTestRefused = Protocol.ParseBool(ref pkt.block, ref offset);
                this.quickTestEnabled = Protocol.ParseBool(ref pkt.block, ref offset);
                this.bracCompensationEnabled = Protocol.ParseBool(ref pkt.block, ref offset);
                this.adjustInternalCalOnStability = Protocol.ParseBool(ref pkt.block, ref offset);
                this.abortIfSuckAfterTest = Protocol.ParseBool(ref pkt.block, ref offset);
                this.alwaysPlayVioAlert = Protocol.ParseBool(ref pkt.block, ref offset);
                this.emiCorrectionAbortEnabled = Protocol.ParseBool(ref pkt.block, ref offset);
                this.recallAfterBypass = Protocol.ParseBool(ref pkt.block, ref offset);
                this.gracePeriodAfterBypass.Parse(ref pkt.block, ref offset);
                // Four DST boundary records, current start and end and then next start and end.
                // Each parses itself.
                this.dstStartCurrent.Parse(ref pkt.block, ref offset);
                this.dstEndCurrent.Parse(ref pkt.block, ref offset);
                this.dstStartNext.Parse(ref pkt.block, ref offset);
                this.dstEndNext.Parse(ref pkt.block, ref offset);
                // This is the minutes byte that goes with the time-zone byte read earlier.
                this.timeZoneMinutes = Protocol.ParseByte(ref pkt.block, ref offset);
                // Ten pairs, each a 16-bit event value followed by a one-byte per-minute count.
                // The pairs are interleaved rather than stored as two lists, and ToByteArray
                // interleaves them the same way.
                this.repeatedEventRecallEvent1 = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.repeatedEventRecallNumPerMin1 = Protocol.ParseByte(ref pkt.block, ref offset);
                this.repeatedEventRecallEvent2 = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.repeatedEventRecallNumPerMin2 = Protocol.ParseByte(ref pkt.block, ref offset);
                this.repeatedEventRecallEvent3 = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.repeatedEventRecallNumPerMin3 = Protocol.ParseByte(ref pkt.block, ref offset);
                this.repeatedEventRecallEvent4 = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.repeatedEventRecallNumPerMin4 = Protocol.ParseByte(ref pkt.block, ref offset);
                this.repeatedEventRecallEvent5 = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.repeatedEventRecallNumPerMin5 = Protocol.ParseByte(ref pkt.block, ref offset);
                this.repeatedEventRecallEvent6 = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.repeatedEventRecallNumPerMin6 = Protocol.ParseByte(ref pkt.block, ref offset);
                this.repeatedEventRecallEvent7 = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.repeatedEventRecallNumPerMin7 = Protocol.ParseByte(ref pkt.block, ref offset);
                this.repeatedEventRecallEvent8 = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.repeatedEventRecallNumPerMin8 = Protocol.ParseByte(ref pkt.block, ref offset);
                this.repeatedEventRecallEvent9 = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.repeatedEventRecallNumPerMin9 = Protocol.ParseByte(ref pkt.block, ref offset);
                this.repeatedEventRecallEvent10 = Protocol.ParseUInt16(ref pkt.block, ref offset);
                this.repeatedEventRecallNumPerMin10 = Protocol.ParseByte(ref pkt.block, ref offset);
                this.networkTimeSync = Protocol.ParseBool(ref pkt.block, ref offset);
                this.cellTriangulationEnabled = Protocol.ParseBool(ref pkt.block, ref offset);

                // The last byte parsed packs boolean options as bits. Parsing stops after it, so
                // the trailing bytes that ToByteArray appends are never consumed here.
                byte flags = Protocol.ParseByte(ref pkt.block, ref offset);

                // Only bit 0 is tested, and all other bits are dropped. Example: flags 0x01 and
                // 0x03 both set warnAsFail to true, while 0x02 sets it to false.
                this.warnAsFail = ((flags & ((byte)(1 << 0))) != 0);
            }

            // Convert from structure to Byte Array
            public byte[] ToByteArray()
            {
                // The in-memory stream grows as fields are written. BinaryWriter writes multi-byte
                // values in little-endian order.
                var byteStream = new System.IO.MemoryStream();
                var binWriter = new System.IO.BinaryWriter(byteStream);

                // Nested parts supply their own byte arrays. Write(byte[]) appends these raw, with
                // no length prefix, so the reading side has to know their sizes.
                binWriter.Write(this.preamble.ToByteArray());

                // Image masks, then transmit masks, written in exactly the order ParseBlock reads
                // them.
                binWriter.Write(this.eventImageMask1);
                binWriter.Write(this.eventImageMask2);
                binWriter.Write(this.eventImageMask3);
                binWriter.Write(this.eventImageMask4);
                binWriter.Write(this.eventImageMask5);
                binWriter.Write(this.eventImageMask6);
                binWriter.Write(this.eventImageMask7);
                binWriter.Write(this.eventImageMask8);
                binWriter.Write(this.eventImageMask9);
                binWriter.Write(this.eventImageMask10);
                binWriter.Write(this.eventImageMask11);
                binWriter.Write(this.eventImageMask12);
                binWriter.Write(this.eventImageMask13);
                binWriter.Write(this.eventImageMask14);
                binWriter.Write(this.eventImageMask15);
                binWriter.Write(this.eventImageMask16);
                binWriter.Write(this.eventImageMask17);
                binWriter.Write(this.eventImageMask18);
                binWriter.Write(this.eventImageMask19);
                binWriter.Write(this.eventImageMask20);
                binWriter.Write(this.eventImageMask21);
                binWriter.Write(this.eventImageMask22);
                binWriter.Write(this.eventImageMask23);
                binWriter.Write(this.eventImageMask24);
                binWriter.Write(this.eventImageMask25);
                binWriter.Write(this.eventImageMask26);
                binWriter.Write(this.eventImageMask27);
                binWriter.Write(this.eventImageMask28);
                binWriter.Write(this.eventImageMask29);
                binWriter.Write(this.eventImageMask30);
                binWriter.Write(this.eventImageMask31);
                binWriter.Write(this.eventImageMask32);

                binWriter.Write(this.eventTransmitMask1);
                binWriter.Write(this.eventTransmitMask2);
                binWriter.Write(this.eventTransmitMask3);
                binWriter.Write(this.eventTransmitMask4);
                binWriter.Write(this.eventTransmitMask5);
                binWriter.Write(this.eventTransmitMask6);
                binWriter.Write(this.eventTransmitMask7);
                binWriter.Write(this.eventTransmitMask8);
                binWriter.Write(this.eventTransmitMask9);
                binWriter.Write(this.eventTransmitMask10);
                binWriter.Write(this.eventTransmitMask11);
                binWriter.Write(this.eventTransmitMask12);
                binWriter.Write(this.eventTransmitMask13);
                binWriter.Write(this.eventTransmitMask14);
                binWriter.Write(this.eventTransmitMask15);
                binWriter.Write(this.eventTransmitMask16);
                binWriter.Write(this.eventTransmitMask17);
                binWriter.Write(this.eventTransmitMask18);
                binWriter.Write(this.eventTransmitMask19);
                binWriter.Write(this.eventTransmitMask20);
                binWriter.Write(this.eventTransmitMask21);
                binWriter.Write(this.eventTransmitMask22);
                binWriter.Write(this.eventTransmitMask23);
                binWriter.Write(this.eventTransmitMask24);
                binWriter.Write(this.eventTransmitMask25);
                binWriter.Write(this.eventTransmitMask26);
                binWriter.Write(this.eventTransmitMask27);
                binWriter.Write(this.eventTransmitMask28);
                binWriter.Write(this.eventTransmitMask29);
                binWriter.Write(this.eventTransmitMask30);
                binWriter.Write(this.eventTransmitMask31);
                binWriter.Write(this.eventTransmitMask32);

                // From here down, order and widths must match ParseBlock one for one. BinaryWriter
                // writes each bool as a single byte, 1 for true and 0 for false.
                binWriter.Write(this.dailyServerPingMinutes);
                binWriter.Write(this.failedServerPingMinutes);
                binWriter.Write(this.statusUpdateSeconds);
                binWriter.Write(this.serverPort);
                binWriter.Write(this.gpsEnabled);
                binWriter.Write(this.cellularEnabled);
                binWriter.Write(this.wdmsDebug);
                binWriter.Write(this.filesysDebug);
                binWriter.Write(this.serialDebug);
                binWriter.Write(this.storeGps);
                // Each enum is cast to byte so it takes exactly one byte, the inverse of the casts
                // in ParseBlock. STANDARD goes out as 25 and HIGH as 75.
                binWriter.Write((byte)this.jpegCompressionRatio);
                binWriter.Write(this.ledHeartbeatEnabled);
                // ImageSize goes out as its position, so HIGH is written as 2.
                binWriter.Write((byte)this.imageSize);
                binWriter.Write(this.imageFooterEnabled);
                binWriter.Write(this.systemLogEnabled);
                binWriter.Write(this.roamingEnabled);

                // Each table record is written in full through its own ToByteArray, for as many
                // elements as the arrays hold. These are the same counts ParseBlock iterates.
                for (int i = 0; i < this.programTests.Length; i++)
                {
                    binWriter.Write(this.programTests[i].ToByteArray());
                }
                for (int i = 0; i < this.randomTests.Length; i++)
                {
                    binWriter.Write(this.randomTests[i].ToByteArray());
                }

                // The face and image settings follow the random-test records immediately, matching
                // the read order.
                binWriter.Write(this.humanFaceDetection);
                binWriter.Write(this.clientFaceRecognition);
                binWriter.Write(this.imageConfirmationAttempts);
                binWriter.Write(this.enableManualAlcoholTest);
                binWriter.Write(this.imageConfirmationTimeout);
                binWriter.Write(this.warnLevel);
                binWriter.Write(this.failLevel);
                binWriter.Write(this.highBacLevel);
                binWriter.Write(this.highBracEnabled);
                binWriter.Write(this.maxAborts);
                binWriter.Write(this.maxVio);
                // The six nested records are appended as raw arrays in the order ParseBlock parses
                // them.
                binWriter.Write(this.gracePeriodFailure.ToByteArray());
                binWriter.Write(this.gracePeriodServiceDate.ToByteArray());
                binWriter.Write(this.gracePeriodEventLogFull.ToByteArray());
                binWriter.Write(this.gracePeriodViolation.ToByteArray());
                binWriter.Write(this.maxAttemptsResetSetting.ToByteArray());
                binWriter.Write(this.periodServiceReminder.ToByteArray());
                // One byte per enum-typed setting, as in ParseBlock. A value kept unnamed by the
                // unchecked casts on input is written back unchanged.
                binWriter.Write((byte)this.humEnabled);
                binWriter.Write(this.audioLevel);
                binWriter.Write((byte)this.languageSelect);
                binWriter.Write((byte)this.L250_dateFormat);
                binWriter.Write((byte)this.L250_timeFormat);
                binWriter.Write(this.timeZone);
                binWriter.Write(this.enableBreathTempAbort);
                binWriter.Write(this.dstEnabled);
                binWriter.Write(this.highCellTempAbort);
                binWriter.Write(this.logBreathTempData);
                binWriter.Write(this.fcBreathSignatureAbortEnable);
                binWriter.Write(this.humOverrideBreathSignatureAbort);
                binWriter.Write(this.oneValidBreathSignatureAcceptsSample);
                binWriter.Write(this.dispPassBrac);
                binWriter.Write(this.dispWarnBrac);
                binWriter.Write(this.dispFailBrac);
                binWriter.Write((byte)this.bracDisplayType);
                // Two 32-bit and two 16-bit timings, in the same order and widths as the reads.
                binWriter.Write(this.mabtWaitAbortsTimeSec);
                binWriter.Write(this.blowWaitSec);
                binWriter.Write(this.initialFailWaitSec);
                binWriter.Write(this.abortIntervalSec);
                binWriter.Write(this.minBreathSampleVolume);
                binWriter.Write((byte)this.overrideBypassSetting);
                // The vehicle ID is written before the jurisdiction ID, matching the read order.
                binWriter.Write(this.vehicleId);
                binWriter.Write(this.jurisdictionId);
                // The four grace-period records go in failed/refused, program/random order, the
                // same order ParseBlock uses.
                binWriter.Write(this.gracePeriodProgramTestFailed.ToByteArray());
                binWriter.Write(this.gracePeriodProgramTestRefused.ToByteArray());
                binWriter.Write(this.gracePeriodRandomTestFailed.ToByteArray());
                binWriter.Write(this.gracePeriodRandomTestRefused.ToByteArray());
                binWriter.Write(this.vioProgramTestFailedCountToOverall);
                binWriter.Write(this.vioProgramTestRefusedCountToOverall);
                binWriter.Write(this.vioRandomTestFailedCountToOverall);
                binWriter.Write(this.vioRandomTestRefusedCountToOverall);
                binWriter.Write(this.maxVioProgramTestFailed);
                binWriter.Write(this.maxVioProgramTestRefused);
                binWriter.Write(this.maxVioRandomTestFailed);
                binWriter.Write(this.maxVioRandomTestRefused);
                binWriter.Write(this.alertRecordedViolation);
                binWriter.Write(this.alertRecordedProgramTestFailed);
                binWriter.Write(this.alertRecordedProgramTestRefused);
                binWriter.Write(this.alertRecordedRandomTestFailed);
                binWriter.Write(this.alertRecordedRandomTestRefused);
                binWriter.Write(this.quickTestEnabled);
                binWriter.Write(this.bracCompensationEnabled);
                binWriter.Write(this.adjustInternalCalOnStability);
                binWriter.Write(this.abortIfSuckAfterTest);
                binWriter.Write(this.alwaysPlayVioAlert);
                binWriter.Write(this.emiCorrectionAbortEnabled);
                binWriter.Write(this.recallAfterBypass);
                // The bypass grace record and the four DST records are appended raw, in the order
                // ParseBlock reads them.
                binWriter.Write(this.gracePeriodAfterBypass.ToByteArray());
                binWriter.Write(this.dstStartCurrent.ToByteArray());
                binWriter.Write(this.dstEndCurrent.ToByteArray());
                binWriter.Write(this.dstStartNext.ToByteArray());
                binWriter.Write(this.dstEndNext.ToByteArray());
                binWriter.Write(this.timeZoneMinutes);
                // The ten event/count pairs are interleaved exactly as ParseBlock reads them:
                // first the event, then its count byte.
                binWriter.Write(this.repeatedEventRecallEvent1);
                binWriter.Write(this.repeatedEventRecallNumPerMin1);
                binWriter.Write(this.repeatedEventRecallEvent2);
                binWriter.Write(this.repeatedEventRecallNumPerMin2);
                binWriter.Write(this.repeatedEventRecallEvent3);
                binWriter.Write(this.repeatedEventRecallNumPerMin3);
                binWriter.Write(this.repeatedEventRecallEvent4);
                binWriter.Write(this.repeatedEventRecallNumPerMin4);
                binWriter.Write(this.repeatedEventRecallEvent5);
                binWriter.Write(this.repeatedEventRecallNumPerMin5);
                binWriter.Write(this.repeatedEventRecallEvent6);
                binWriter.Write(this.repeatedEventRecallNumPerMin6);
                binWriter.Write(this.repeatedEventRecallEvent7);
                binWriter.Write(this.repeatedEventRecallNumPerMin7);
                binWriter.Write(this.repeatedEventRecallEvent8);
                binWriter.Write(this.repeatedEventRecallNumPerMin8);
                binWriter.Write(this.repeatedEventRecallEvent9);
                binWriter.Write(this.repeatedEventRecallNumPerMin9);
                binWriter.Write(this.repeatedEventRecallEvent10);
                binWriter.Write(this.repeatedEventRecallNumPerMin10);
                binWriter.Write(this.networkTimeSync);
                binWriter.Write(this.cellTriangulationEnabled);

                // This rebuilds the bit-packed byte from the booleans. With warnAsFail true the
                // byte is 0x01, otherwise 0x00, and the unused bits stay zero.
                byte flags = 0x00;

                flags |= (byte)((warnAsFail == true) ? (1 << 0) : 0);

                binWriter.Write(flags);

                //*FUTURE PADDING
                byte[] futurePad = new byte[29];
                // Appends 29 zero bytes after the flags byte. ParseBlock stops at the flags byte,
                // so the output ends with 29 bytes beyond the last field it reads.
                binWriter.Write(futurePad);
                // ToArray returns only the bytes actually written, not the stream's unused
                // capacity.
                return byteStream.ToArray();
            }

            /// <summary>
            /// Equality here means matching rendered text: the two objects are equal when their
            /// ToString output is identical. A null argument returns false, and the ref parameter
            /// is never reassigned.
            /// </summary>
            public bool Equals(ref PamV3Options opt)
            {
                if (opt == null) return false;
                // Only what ToString prints takes part in the comparison. A nested value whose
                // type keeps the default ToString shows only its type name, so differences inside
                // it do not count.
                if (this.ToString() == opt.ToString()) return true;

                return false;
            }

            /// <summary>
            /// Lists each property as "name: value", one per line. For any enumerable value other
            /// than a string, each element follows with its zero-based index. Example: an array
            /// property with two elements gives its own line, then "0: …" and "1: …". The dump ends
            /// with a dashed line.
            /// </summary>
            public override string ToString()
            {
                // Reflection runs only on the first call, and later calls reuse the cached array.
                // The parameterless GetProperties returns public properties only.
                if (_PropertyInfos == null)
                    _PropertyInfos = this.GetType().GetProperties();

                StringBuilder sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    // A null property value is printed as "(null)" instead of causing a call on
                    // null.
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());
                    // Strings are enumerable as characters, so they are excluded here to avoid one
                    // line per character.
                    if ((value is System.Collections.IEnumerable) && info.PropertyType != typeof(string))
                    {
                        var i = 0;
                        foreach (var v in value as System.Collections.IEnumerable)
                        {
                            sb.AppendLine(String.Format("{0}: {1}", i++, v.ToString()));
                        }
                    }
                }
                // The dashed separator closes every dump, so several dumps joined together stay
                // readable.
                sb.AppendLine("----------------------------------------------------------------------");
                return sb.ToString();
            }
        }
        [UnifiedOptions]
        public partial class Engineering
        {
            /// <summary>
            /// Cache slot for this type's reflected property list. It stays null until some member
            /// assigns it.
            /// </summary>
            PropertyInfo[] _PropertyInfos;

            /// <summary>
            /// This property has no UnifiedOption attribute, so unlike the properties below it is
            /// not linked to a named option.
            /// </summary>
            public BlockPreamble preamble { get; set; }

            /// <summary>
            /// Stored as ushort although the attribute declares int, so this property can only hold
            /// 0 to 65535. The two baseline limits below have the same limit.
            /// </summary>
            [UnifiedOption("EngineeringSettingsVersion", typeof(int))]
            public ushort engineeringSettingVersion { get; set; }

            [UnifiedOption("BaselineLimitHigh", typeof(int))]
            public ushort baselineLimitHigh { get; set; }

            [UnifiedOption("BaselineLimitLow", typeof(int))]
            public ushort baselineLimitLow { get; set; }

            /// <summary>
            /// Stored as a signed int, unlike the neighbouring ushort limits, so negative values
            /// can be held.
            /// </summary>
            [UnifiedOption("FcMaxBaselineCreepDuringBlowing", typeof(int))]
            public int maxBaselinCreepDuringBlow { get; set; }

            /// <summary>
            /// Stored as byte although declared int, so this and the three hum byte fields below
            /// hold only 0 to 255.
            /// </summary>
            [UnifiedOption("MinBrac", typeof(int))]
            public byte minBrac { get; set; }

            [UnifiedOption("HumMinTone", typeof(int))]
            public byte humMinTone { get; set; }

            [UnifiedOption("HumMaxTone", typeof(int))]
            public byte humMaxTone { get; set; }

            [UnifiedOption("HumMaxVariation", typeof(int))]
            public byte humMaxVariation { get; set; }

            /// <summary>
            /// Stored as uint, so negative values from an int-typed source cannot be held.
            /// </summary>
            [UnifiedOption("HumMinQuality", typeof(int))]
            public uint humMinQuality { get; set; }

            /// <summary>
            /// Declared as a TimeSpan stored in seconds, but with an extra numeric argument that
            /// the seconds-only options below lack. The max blow period uses the same pair.
            /// </summary>
            [UnifiedOption("MinBlowPeriod", typeof(TimeSpan), DbStorageUnitType.Seconds, 1000)]
            public uint minBlowMs { get; set; }

            [UnifiedOption("MaxBlowPeriod", typeof(TimeSpan), DbStorageUnitType.Seconds, 1000)]
            public uint maxBlowMs { get; set; }

            /// <summary>
            /// Both counters are unsigned 32-bit values, so negative values cannot be held.
            /// </summary>
            [UnifiedOption("BlwpSucksMax", typeof(int))]
            public uint sucksMax { get; set; }

            [UnifiedOption("BlwpFlowMissesMax", typeof(int))]
            public uint flowMissMax { get; set; }

            /// <summary>
            /// Both flow thresholds are signed ints and so can hold negative values, unlike the
            /// unsigned counters above.
            /// </summary>
            [UnifiedOption("FlowSuckingThreshSetting", typeof(int))]
            public int suckThreshold { get; set; }

            [UnifiedOption("FlowBlowingThreshSetting", typeof(int))]
            public int blowThreshold { get; set; }

            /// <summary>
            /// A TimeSpan option with seconds as its unit and no extra argument, stored in a uint.
            /// The test interval below follows the same pattern.
            /// </summary>
            [UnifiedOption("CellHeaterLimitPeriod", typeof(TimeSpan), DbStorageUnitType.Seconds)]
            public uint cellHeaterLimitSec { get; set; }

            [UnifiedOption("TestIntervalPeriod", typeof(TimeSpan), DbStorageUnitType.Seconds)]
            public uint testIntervalSec { get; set; }

            /// <summary>
            /// Stored as float while the attribute declares double, so a value taken from a
            /// double-typed source can lose precision.
            /// </summary>
            [UnifiedOption("InputVoltageLowThreshold", typeof(double))]
            public float lowInputVoltageThresh { get; set; }

            /// <summary>
            /// This property has no access modifier, so it is private. A parameterless
            /// Type.GetProperties call does not return it.
            /// </summary>
            [UnifiedOption("Unused", typeof(int))]
            float unused { get; set; }

            /// <summary>
            /// Four temperature settings in a row, each stored as float while the attribute
            /// declares double.
            /// </summary>
            [UnifiedOption("CellTemperatureSetpoint", typeof(double))]
            public float cellTempSetPoint { get; set; }

            [UnifiedOption("CellMinTestTemperature", typeof(double))]
            public float cellMinTestTemp { get; set; }

            [UnifiedOption("CellMaxTestTemperature", typeof(double))]
            public float cellMaxTestTemp { get; set; }

            [UnifiedOption("MinMaintainTemp", typeof(double))]
            public float minMaintainTemp { get; set; }

            /// <summary>
            /// Stored as a signed 16-bit short, so it holds -32768 to 32767.
            /// </summary>
            [UnifiedOption("SolenoidLoosenTemp", typeof(int))]
            public short solenoidLoosenTemp { get; set; }

            /// <summary>
            /// Uses minutes as its storage unit, while the migration period below uses seconds,
            /// even though both are TimeSpan options.
            /// </summary>
            [UnifiedOption("AcsmTimeInStablePeriod", typeof(TimeSpan), DbStorageUnitType.Minutes)]
            public uint acsmTimeInStableMinutes { get; set; }

            [UnifiedOption("AcsmTimeInMigrationPeriod", typeof(TimeSpan), DbStorageUnitType.Seconds)]
            public uint acsmTimeinMigrationSec { get; set; }
        }
    }
}
