/*
 * Decodes and prints the binary status blocks a handset reports, the block returned from a boot
 * request, and a cell app status block, and holds the handset options tagged with UnifiedOption
 * metadata. Each ParseBlock takes the raw bytes in pkt.block and walks them with one offset that
 * starts at 0. Each field is read in turn through shared Parse helpers or the nested objects' own
 * Parse methods, so the order of the statements is the wire layout. CellAppStatus can also write
 * itself back out, in that same order, through ToByteArray. Copy constructors copy the members by
 * assignment. Each ToString builds a debug dump by reflecting over the public properties once and
 * caching the list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Runtime.CompilerServices;
using System.Collections;
using PlusCommon;
using PlusDeviceHandler;
using PlusDomain;

using System.Reflection;
using System.IO;

namespace L250_DLL
{
    public partial class Protocol
    {
        #region responses



        #region statuses
        public partial class PamV3SamplerStatus : HandsetStatus
        {
            /// <summary>
            /// Builds a copy of stat one member at a time, including counters and lockout flags
            /// that ParseBlock never reads, so a snapshot keeps values set by other code. Plain
            /// assignment is used. Any array or other reference-type member therefore ends up
            /// shared between stat and the new object, and later changes to its contents through
            /// either one show in both.
            /// </summary>
            public PamV3SamplerStatus(PamV3SamplerStatus stat)
            {
                this.preamble = stat.preamble;
                this.failures = stat.failures;
                this.failurePresent = stat.failurePresent;
                this.testActive = stat.testActive;
                this.state = stat.state;
                this.basicState = stat.basicState;
                this.heaterState = stat.heaterState;
                this.cellHeatLevel = stat.cellHeatLevel;
                this.clstStatus = stat.clstStatus;
                this.voltageIn = stat.voltageIn;
                this.lithBattVoltage = stat.lithBattVoltage;
                this.hwRevision = stat.hwRevision;
                this.fcCaseTemp = stat.fcCaseTemp;
                this.breathTemp = stat.breathTemp;
                this.unitCaseTemp = stat.unitCaseTemp;
                this.cellTempSetPoint = stat.cellTempSetPoint;
                this.pressureTemp = stat.pressureTemp;
                this.caseTemp = stat.caseTemp;
                this.restriction = stat.restriction;
                this.overrideActiveType = stat.overrideActiveType;
                this.numHighBacs = stat.numHighBacs;
                this.numAborts = stat.numAborts;
                this.numStartAttempts = stat.numStartAttempts;
                this.numLockouts = stat.numLockouts;
                this.numVio = stat.numVio;
                this.numVioFails = stat.numVioFails;
                this.numVio2ndAttempts = stat.numVio2ndAttempts;
                this.numVioStart = stat.numVioStart;
                this.numVioStartRefused = stat.numVioStartRefused;
                this.numVioStartFailed = stat.numVioStartFailed;
                this.numVioRunningRetest = stat.numVioRunningRetest;
                this.numVioRrtRefused = stat.numVioRrtRefused;
                this.numVioRrtFailed = stat.numVioRrtFailed;
                this.numVioRrtEngineOff = stat.numVioRrtEngineOff;
                this.numVioHighBac = stat.numVioHighBac;
                this.numVioLockout = stat.numVioLockout;
                this.numVioHsDisconnect = stat.numVioHsDisconnect;
                this.numVioRelayDisconnect = stat.numVioRelayDisconnect;
                this.numVioCamDisconnect = stat.numVioCamDisconnect;
                this.numVioArrivalTest = stat.numVioArrivalTest;
                this.numVioTimedFail = stat.numVioTimedFail;
                this.numVioTimedHighBacFail = stat.numVioTimedHighBacFail;
                this.whichLockoutPeriod = stat.whichLockoutPeriod;
                this.bankedLockoutBits = stat.bankedLockoutBits;
                this.numRetestAttempts = stat.numRetestAttempts;
                this.lockoutForRelaySerialMate = stat.lockoutForRelaySerialMate;
                this.lockoutForCamSerialMate = stat.lockoutForCamSerialMate;
                this.lockoutForService = stat.lockoutForService;
                this.lockoutForBypass = stat.lockoutForBypass;
                this.lockoutForVio = stat.lockoutForVio;
                this.lockoutForEventLogFull = stat.lockoutForEventLogFull;
                this.lockoutForFailure = stat.lockoutForFailure;
                this.lockoutTemporary = stat.lockoutTemporary;
                this.drivingRestricted = stat.drivingRestricted;
                this.immobilized = stat.immobilized;
                this.dstActive = stat.dstActive;
                this.currentDateTime = stat.currentDateTime;
                this.lastServiceDate = stat.lastServiceDate;
                this.maxAttemptsResetDate = stat.maxAttemptsResetDate;
                this.tempLockoutDate = stat.tempLockoutDate;
                this.bypassEndDate = stat.bypassEndDate;
                this.lockoutForEventLogFullDate = stat.lockoutForEventLogFullDate;
                this.lockoutForFailureDate = stat.lockoutForFailureDate;
                this.lockoutForBypassDate = stat.lockoutForBypassDate;
                this.lockoutForVioDate = stat.lockoutForVioDate;
                this.lockoutForServiceDate = stat.lockoutForServiceDate;
                this.lastEventFromRelay = stat.lastEventFromRelay;
                this.lastEventLogged = stat.lastEventLogged;
                this.fcBaseLatched = stat.fcBaseLatched;
                this.fcBasePhysical = stat.fcBasePhysical;
                this.testFinished = stat.testFinished;
                this.calFinished = stat.calFinished;
                this.brac = stat.brac;
                this.brac16 = stat.brac16;
                this.humLevel = stat.humLevel;
                this.currentBreathPressure = stat.currentBreathPressure;
                this.currentAmbientPressure = stat.currentAmbientPressure;
                this.initialDeviceFailure = stat.initialDeviceFailure;
                this.keypadStatus = stat.keypadStatus;
                this.solenoidPulled = stat.solenoidPulled;
                this.commStatAddrMatch = stat.commStatAddrMatch;
                this.commStatErrorMagicNum = stat.commStatErrorMagicNum;
                this.commStatErrorPktType = stat.commStatErrorPktType;
                this.commStatMainCycleCount = stat.commStatMainCycleCount;
                this.commStatTxPackets = stat.commStatTxPackets;
                this.commStatErrorStx = stat.commStatErrorStx;
                this.commStatErrorBlockLen = stat.commStatErrorBlockLen;
                this.commStatErrorEtx = stat.commStatErrorEtx;
                this.commStatErrorCrc = stat.commStatErrorCrc;
                this.commStatNumPacketsOk = stat.commStatNumPacketsOk;
                this.commStatErrorSrcDevice = stat.commStatErrorSrcDevice;
                this.commStatErrorDestDevice = stat.commStatErrorDestDevice;
                this.commStatSizeofLastTx = stat.commStatSizeofLastTx;
                this.acsmTimer = stat.acsmTimer;
                this.currentDynamicWarmPerSec = stat.currentDynamicWarmPerSec;
                this.battSaverCount = stat.battSaverCount;
                this.firmwareReset = stat.firmwareReset;
                this.fcGainSetting = stat.fcGainSetting;
                this.fcAlcRespIdx = stat.fcAlcRespIdx;
                this.fcSensorValue = stat.fcSensorValue;
                this.seq = stat.seq;
                this.inverseSeq = stat.inverseSeq;
                this.blockRead = stat.blockRead;
                this.numImages = stat.numImages;
                this.numEvents = stat.numEvents;
                this.newEventForRelay = stat.newEventForRelay;
                this.ackEventForRelay = stat.ackEventForRelay;
                this.newEventForCamera = stat.newEventForCamera;
                this.ackEventForCamera = stat.ackEventForCamera;
                this.newHandsetOptionsRelay = stat.newHandsetOptionsRelay;
                this.newHandsetOptionsCamera = stat.newHandsetOptionsCamera;
                this.newCameraOptionsRelay = stat.newCameraOptionsRelay;
                this.newCameraOptionsCamera = stat.newCameraOptionsCamera;
                this.numVtcStartAttempts = stat.numVtcStartAttempts;
                this.numVtcRetestAttmpts = stat.numVtcRetestAttmpts;
                this.numImages32 = stat.numImages32;
                this.numVioProgramTestFailed = stat.numVioProgramTestFailed;
                this.numVioProgramTestRefused = stat.numVioProgramTestRefused;
                this.numVioRandomTestFailed = stat.numVioRandomTestFailed;
                this.numVioRandomTestRefused = stat.numVioRandomTestRefused;
                this.bootVersion = stat.bootVersion;
                this.lastBlowTime = stat.lastBlowTime;
                this.pumpDetectionValuye = stat.pumpDetectionValuye;
                this.btAppInitState = stat.btAppInitState;
                this.cellAppConnected = stat.cellAppConnected;
                this.bluetoothVersion = stat.bluetoothVersion;
                this.powerBoardVersion = stat.powerBoardVersion;
                this.pamV2BatteryVolt = stat.pamV2BatteryVolt;
                this.blowWaitTime = stat.blowWaitTime;
                this.numVioConsecutiveFails = stat.numVioConsecutiveFails;
                this.numConsecutiveFails = stat.numConsecutiveFails;
                this.localDateTime = stat.localDateTime;
                this.numVtcArrivalAtempts = stat.numVtcArrivalAtempts;
                numVioWarnRetest = stat.numVioWarnRetest;

            }

            #region Methods

            /// <summary>
            /// Decodes a status block from pkt.block into this object. One offset, temp, starts at
            /// 0 and is passed by reference to every helper and nested Parse call, so each read
            /// starts where the last one ended. Moving, adding or removing a line shifts every
            /// field after it. Members not read here keep their previous values.
            /// </summary>
            public override void ParseBlock(ref GenericPkt pkt)
            {
                int temp = 0;

                // The preamble comes first and is read through the same offset, so its size
                // decides where the failure flags begin.
                preamble.Parse(ref pkt.block, ref temp);

                // One flag is read per element of failures. The array's current length, not a
                // constant, sets how many flags are read, so the array must already exist at the
                // right size before parsing.
                for (int i = 0; i < failures.Length; i++)
                {
                    failures[i] = ParseBool(ref pkt.block, ref temp);
                }

                failurePresent = ParseBool(ref pkt.block, ref temp);

                // testActive is read as a 32-bit unsigned value, not as a flag.
                testActive = ParseUInt32(ref pkt.block, ref temp);

                // Enum fields are read as single bytes and cast without a range check. A byte with
                // no named member still becomes a value of the enum type.
                state = (HandsetState)ParseByte(ref pkt.block, ref temp);

                basicState = (HandsetBasicState)ParseByte(ref pkt.block, ref temp);
                heaterState = (eHeaterState)ParseByte(ref pkt.block, ref temp);
                cellHeatLevel = (eCellHeatLevel)ParseByte(ref pkt.block, ref temp);
                clstStatus = (eClstStatus)ParseByte(ref pkt.block, ref temp);
                voltageIn = ParseFloat(ref pkt.block, ref temp);
                lithBattVoltage = ParseFloat(ref pkt.block, ref temp);
                hwRevision = ParseFloat(ref pkt.block, ref temp);

                fcCaseTemp = ParseFloat(ref pkt.block, ref temp);
                breathTemp = ParseFloat(ref pkt.block, ref temp);
                unitCaseTemp = ParseFloat(ref pkt.block, ref temp);
                cellTempSetPoint = ParseFloat(ref pkt.block, ref temp);
                pressureTemp = ParseFloat(ref pkt.block, ref temp);
                // caseTemp is read as a signed integer, while the five temperatures before it are
                // floats. The type used on each line must match the layout, or every later field
                // is misread.
                caseTemp = ParseInt32(ref pkt.block, ref temp);
                restriction = (eRestriction)ParseByte(ref pkt.block, ref temp);
                overrideActiveType = (Override)ParseByte(ref pkt.block, ref temp);

                // Only three counters are read here, in this order: numHighBacs, numAborts,
                // numVio. numStartAttempts, numLockouts and the other violation counters copied by
                // the copy constructor are not refreshed by this method.
                numHighBacs = ParseByte(ref pkt.block, ref temp);
                numAborts = ParseByte(ref pkt.block, ref temp);
                numVio = ParseByte(ref pkt.block, ref temp);
                // The lockout flags come in this order: service, bypass, violation, event log
                // full, failure.
                lockoutForService = ParseBool(ref pkt.block, ref temp);
                lockoutForBypass = ParseBool(ref pkt.block, ref temp);
                lockoutForVio = ParseBool(ref pkt.block, ref temp);
                lockoutForEventLogFull = ParseBool(ref pkt.block, ref temp);
                lockoutForFailure = ParseBool(ref pkt.block, ref temp);

                dstActive = ParseBool(ref pkt.block, ref temp);

                // Ten date-time blocks follow one after another. The lockout dates use a different
                // order from the lockout flags above (event log full, failure, bypass, violation,
                // service), so neither group can be reordered to match the other.
                currentDateTime.Parse(ref pkt.block, ref temp);
                lastServiceDate.Parse(ref pkt.block, ref temp);
                maxAttemptsResetDate.Parse(ref pkt.block, ref temp);
                tempLockoutDate.Parse(ref pkt.block, ref temp);
                bypassEndDate.Parse(ref pkt.block, ref temp);
                lockoutForEventLogFullDate.Parse(ref pkt.block, ref temp);
                lockoutForFailureDate.Parse(ref pkt.block, ref temp);
                lockoutForBypassDate.Parse(ref pkt.block, ref temp);
                lockoutForVioDate.Parse(ref pkt.block, ref temp);
                lockoutForServiceDate.Parse(ref pkt.block, ref temp);

                // Event codes are read as 16-bit values and cast to Events without validation.
                lastEventLogged = (Events)ParseUInt16(ref pkt.block, ref temp);
                fcBaseLatched = ParseFloat(ref pkt.block, ref temp);
                fcBasePhysical = ParseFloat(ref pkt.block, ref temp);
                testFinished = ParseBool(ref pkt.block, ref temp);
                calFinished = ParseBool(ref pkt.block, ref temp);

                // Two forms of the reading are read: brac as a float and brac16 as a 16-bit
                // integer. Nothing here derives one from the other.
                brac = ParseFloat(ref pkt.block, ref temp);
                brac16 = ParseUInt16(ref pkt.block, ref temp);
                humLevel = ParseUInt32(ref pkt.block, ref temp);
                currentBreathPressure = ParseInt32(ref pkt.block, ref temp);
                currentAmbientPressure = ParseInt32(ref pkt.block, ref temp);
                initialDeviceFailure = (Events)ParseUInt16(ref pkt.block, ref temp);
                keypadStatus = ParseByte(ref pkt.block, ref temp);
                solenoidPulled = ParseBool(ref pkt.block, ref temp);
                // Thirteen 32-bit communication counters follow in a fixed order. That order is
                // not the order of the similar counters in BootStatus.
                commStatAddrMatch = ParseUInt32(ref pkt.block, ref temp);
                commStatErrorMagicNum = ParseUInt32(ref pkt.block, ref temp);
                commStatErrorPktType = ParseUInt32(ref pkt.block, ref temp);
                commStatMainCycleCount = ParseUInt32(ref pkt.block, ref temp);
                commStatTxPackets = ParseUInt32(ref pkt.block, ref temp);
                commStatErrorStx = ParseUInt32(ref pkt.block, ref temp);
                commStatErrorBlockLen = ParseUInt32(ref pkt.block, ref temp);
                commStatErrorEtx = ParseUInt32(ref pkt.block, ref temp);
                commStatErrorCrc = ParseUInt32(ref pkt.block, ref temp);
                commStatNumPacketsOk = ParseUInt32(ref pkt.block, ref temp);
                commStatErrorSrcDevice = ParseUInt32(ref pkt.block, ref temp);
                commStatErrorDestDevice = ParseUInt32(ref pkt.block, ref temp);
                commStatSizeofLastTx = ParseUInt32(ref pkt.block, ref temp);

                acsmTimer = ParseUInt32(ref pkt.block, ref temp);
                currentDynamicWarmPerSec = ParseUInt32(ref pkt.block, ref temp);
                firmwareReset = ParseBool(ref pkt.block, ref temp);
                fcGainSetting = (UInt16)ParseUInt16(ref pkt.block, ref temp);
                fcAlcRespIdx = (byte)ParseByte(ref pkt.block, ref temp);
                fcSensorValue = ParseUInt16(ref pkt.block, ref temp);
                
                // seq and inverseSeq are read as two separate bytes. Nothing here checks one
                // against the other.
                seq = ParseByte(ref pkt.block, ref temp);
                inverseSeq = ParseByte(ref pkt.block, ref temp);
                blockRead = ParseByte(ref pkt.block, ref temp);
                
                numImages = ParseUInt16(ref pkt.block, ref temp);
                numEvents = ParseUInt32(ref pkt.block, ref temp);

                // Only the camera-side event pair and newCameraOptionsCamera are read. The
                // relay-side members (newEventForRelay, ackEventForRelay and the other option
                // flags) keep whatever values they had.
                newEventForCamera.Parse(ref pkt.block, ref temp);
                ackEventForCamera.Parse(ref pkt.block, ref temp);

                newCameraOptionsCamera = ParseBool(ref pkt.block, ref temp);

                // numImages32 is a second, 32-bit image count, read separately from the 16-bit
                // numImages earlier in the block.
                numImages32 = ParseUInt32(ref pkt.block, ref temp);

                numVioProgramTestFailed = ParseByte(ref pkt.block, ref temp);
                numVioProgramTestRefused = ParseByte(ref pkt.block, ref temp);
                numVioRandomTestFailed = ParseByte(ref pkt.block, ref temp);
                numVioRandomTestRefused = ParseByte(ref pkt.block, ref temp);
                bootVersion = ParseUInt32(ref pkt.block, ref temp);
                lastBlowTime = ParseUInt16(ref pkt.block, ref temp);
                pumpDetectionValuye = ParseUInt16(ref pkt.block, ref temp);

                // localDateTime is the last value read. Nothing after it is read, so any bytes
                // left in pkt.block are ignored.
                blowWaitTime = ParseUInt32(ref pkt.block, ref temp);
                localDateTime.Parse(ref pkt.block, ref temp);
            }
            

            /// <summary>
            /// returns a list of currently active failures in the status block
            /// </summary>
            public override List<HandsetFailures> GetFailureList()
            {
                // Maps each raised flag to the HandsetFailures member with the same index. If
                // failures[0] and failures[5] are true, the result holds (HandsetFailures)0 and
                // (HandsetFailures)5, in ascending order. The bound is a fixed 54, so failures
                // must hold at least 54 elements, and any flag at index 54 or above is not
                // reported.
                List<HandsetFailures> failureList = new List<HandsetFailures>();
                for (int i = 0; i < 54; i++)
                {
                    if (failures[i])
                    {
                        failureList.Add((HandsetFailures)i);
                    }
                }
                return failureList;
            }

            /// <summary>
            /// Builds a text dump from the public properties found by reflection. The property list
            /// is looked up once per instance and kept in _PropertyInfos, so later calls skip
            /// GetProperties.
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null) {
                    _PropertyInfos = this.GetType().GetProperties();
                }

                StringBuilder sb = new StringBuilder();

                foreach (var info in _PropertyInfos)
                {
                    // A null property value is printed as (null), so calling ToString on it cannot
                    // throw.
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is IEnumerable && info.PropertyType != typeof(string))
                    {
                        int i = 0;
                        foreach (var item in value as IEnumerable)
                        {
                            sb.AppendLine(i++ + ": " + item.ToString());
                        }
                    }
                }

                // A dashed separator ends each dump, so dumps written one after another in a log
                // stay distinct.
                sb.AppendLine("----------------------------------------------------------------------");

                return sb.ToString();
            }

            #endregion
        }
      
        /// <summary>
        /// Status packet returned from a boot request
        /// </summary>
        public class BootStatus
        {
            #region Fields

            /// <summary>
            /// Per-instance cache of this type's public properties, filled on the first call to
            /// ToString.
            /// </summary>
            private PropertyInfo[] _PropertyInfos;
            #endregion
            #region Enumerations

            /// <summary>
            /// APPLICATION_CHECKSUM_A and APPLICATION_CHECKSUM_B take 0 and 1.
            /// FAILED_NUMBER_BOOT_ORDINALS is set to 58 and is used as the number of boot failure
            /// flags, not as a failure index.
            /// </summary>
            public enum BootFailures
            {
                APPLICATION_CHECKSUM_A,
                APPLICATION_CHECKSUM_B,
                FAILED_NUMBER_BOOT_ORDINALS = 58
            };
            #endregion

            #region Properties
            public BlockPreamble preamble { get; set; }
            public UInt16 bootFwVersion { get; set; }
            public Boolean[] failures  { get; set; }
            public UInt32 bootTimeReamining { get; set; }
            public UInt32 statErrorMagNum { get; set; }
            public UInt32 statErrorPktType { get; set; }
            public UInt32 statErrorDestDev { get; set; }
            public UInt32 statErrorSrcDev { get; set; }
            public UInt32 statErrorEtx { get; set; }
            public UInt32 statErrorStx { get; set; }
            public UInt32 statErrorCrc { get; set; }
            public UInt32 statNumPktOk { get; set; }
            public bool firmwareReset { get; set; }

            #endregion

            #region Methods
            
            /// <summary>
            /// Creates the preamble and sizes failures at 58 entries from
            /// FAILED_NUMBER_BOOT_ORDINALS. ParseBlock needs both to exist. The counters and
            /// firmwareReset keep their defaults of zero and false until a block is parsed.
            /// </summary>
            public BootStatus()
            {
                preamble = new BlockPreamble();
                
                bootFwVersion = 0;
                failures = new Boolean[(int)BootFailures.FAILED_NUMBER_BOOT_ORDINALS];
            }

            /// <summary>
            /// Decodes a boot status block from pkt.block, moving one offset through each helper.
            /// The order is: preamble, firmware version, the failure flags, a time value, eight
            /// counters, then the reset flag.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
               int temp = 0;

                preamble.Parse(ref pkt.block, ref temp);
                
                // The helper's result is narrowed to UInt16 to fit bootFwVersion.
                bootFwVersion = (UInt16)ParseUInt16(ref pkt.block, ref temp);

                // The flag count comes from failures.Length, which is 58 after the constructor.
                // Replacing the array through its public setter changes how many flags this loop
                // reads and where every later field starts.
                for (int i = 0; i < failures.Length; i++)
                {
                    failures[i] = (Boolean)ParseBool(ref pkt.block, ref temp);
                }
                bootTimeReamining = ParseUInt32(ref pkt.block, ref temp);

                // The counters are read in wire order, which is not the order the properties are
                // declared in: statNumPktOk comes before statErrorStx and statErrorCrc here. Keep
                // this sequence when editing.
                statErrorMagNum = ParseUInt32(ref pkt.block, ref temp);
                statErrorPktType = ParseUInt32(ref pkt.block, ref temp);
                statErrorDestDev = ParseUInt32(ref pkt.block, ref temp);
                statErrorSrcDev = ParseUInt32(ref pkt.block, ref temp);
                statErrorEtx = ParseUInt32(ref pkt.block, ref temp);
                statNumPktOk = ParseUInt32(ref pkt.block, ref temp);
                statErrorStx = ParseUInt32(ref pkt.block, ref temp);
                statErrorCrc = ParseUInt32(ref pkt.block, ref temp);
                firmwareReset = ParseBool(ref pkt.block, ref temp);
            }

            /// <summary>
            /// Uses the same reflection dump as the status classes, so each of the 58 failure flags
            /// prints on its own indexed line.
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null) {
                    _PropertyInfos = this.GetType().GetProperties();
                }

                StringBuilder sb = new StringBuilder();

                foreach (var info in _PropertyInfos) {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is IEnumerable && info.PropertyType != typeof(string)) {
                        int i = 0;
                        foreach (var item in value as IEnumerable) {
                            sb.AppendLine(i++ + ": " + item.ToString());
                        }
                    }
                }

                sb.AppendLine("----------------------------------------------------------------------");

                return sb.ToString();
            }

            #endregion
        }

        public class CellAppStatus
        {
            /// <summary>
            /// Sent and received as one byte: FIND_NEXT_TEST is 0, counting up to FINISH at 4.
            /// </summary>
            public enum CellAppTestState
            {
                FIND_NEXT_TEST,
                WAIT_FOR_START,
                IN_PROGRESS,
                SERVER_CONFIRMATION,
                FINISH,
            }

            #region Fields
            /// <summary>
            /// Per-instance cache of this type's public properties, filled on the first call to
            /// ToString.
            /// </summary>
            private PropertyInfo[] _PropertyInfos;
            #endregion

            #region Properties

            public BlockPreamble preamble { get; set; }
            public CellAppTestState testState { get; set; }
            public byte batteryLevel { get; set; }
            public Boolean charging { get; set; }
            public DateTime250 nextTestStart { get; set; }
            public DateTime250 nextTestEnd { get; set; }
            public byte nextTestDayOfWeek { get; set; }
            public Event newEventForHs { get; set; }
            public Event ackEventForHs { get; set; }
            public GpsData gps { get; set; }
            public DateTime250 currentTime { get; set; }

            public byte[] macAddress { get; set; } //6 bytes;

            public Boolean cameraReady { get; set; }
            #endregion

            #region Methods

            /// <summary>
            /// Prepares a block for sending. The preamble gets the engineering handset magic
            /// number, layout 1 and length 93, and every nested object and a 6-byte MAC buffer are
            /// created, so ToByteArray and ParseBlock never meet a null member. testState starts at
            /// FIND_NEXT_TEST. batteryLevel, charging, nextTestDayOfWeek and cameraReady stay at
            /// zero or false.
            /// </summary>
            public CellAppStatus()
            {
                preamble = new BlockPreamble();

                preamble.magicNumber = MagicNumber.PRO_MAGIC_NUMBER_HANDSET_ENGINEERING;
                preamble.layout = 1;
                // The length is a fixed value set here. ToByteArray does not recompute it from the
                // bytes it actually writes.
                preamble.length = 93;

                testState = CellAppTestState.FIND_NEXT_TEST;
                nextTestStart = new DateTime250();
                nextTestEnd = new DateTime250();
             
                newEventForHs = new Event();
                ackEventForHs = new Event();
                gps = new GpsData();
                currentTime = new DateTime250();
                macAddress = new byte[6];
            }

            /// <summary>
            /// Copies every member by assignment. macAddress is an array, so the copy and stat
            /// share the same bytes, and ParseBlock on either object overwrites the MAC address
            /// both of them see.
            /// </summary>
            public CellAppStatus(CellAppStatus stat)
            {
                this.preamble = stat.preamble;
                this.testState = stat.testState;
                this.batteryLevel = stat.batteryLevel;
                this.charging = stat.charging;
                this.nextTestStart = stat.nextTestStart;
                this.nextTestEnd = stat.nextTestEnd;
                this.nextTestDayOfWeek = stat.nextTestDayOfWeek;
                this.newEventForHs = stat.newEventForHs;
                this.ackEventForHs = stat.ackEventForHs;
                this.gps = stat.gps;
                this.currentTime = stat.currentTime;
                this.macAddress = stat.macAddress;
                this.cameraReady = stat.cameraReady;
            }

            /// <summary>
            /// Writes the block in exactly the field order ParseBlock reads, so a block produced
            /// here parses back into the same values. Nested objects supply their own bytes. Byte
            /// arrays are written raw with no length prefix, and BinaryWriter writes each Boolean
            /// as one byte.
            /// </summary>
            public byte[] ToByteArray()
            {
                MemoryStream ms = new MemoryStream();
                BinaryWriter bw = new BinaryWriter(ms);

                bw.Write(preamble.ToByteArray());
                // The enum is narrowed to a byte, matching the single byte ParseBlock reads back.
                bw.Write((byte)testState);
                bw.Write(batteryLevel);
                bw.Write(charging);
                bw.Write(nextTestStart.ToByteArray());
                bw.Write(nextTestEnd.ToByteArray());
                bw.Write(nextTestDayOfWeek);
                bw.Write(newEventForHs.ToByteArray());
                bw.Write(ackEventForHs.ToByteArray());
                bw.Write(gps.ToByteArray());
                bw.Write(currentTime.ToByteArray());

                // MAC bytes are written one at a time. The count follows macAddress.Length, which
                // is six after the default constructor.
                for (int i = 0; i < macAddress.Length; i++)
                {
                    bw.Write(macAddress[i]);
                }

                bw.Write(cameraReady);

                // ToArray returns only the bytes written so far, not the stream's spare capacity.
                return ms.ToArray();
            }

            /// <summary>
            /// Reads a cell app block from pkt.block into the existing members, moving one shared
            /// offset. Nested objects are filled in place through their own Parse methods, so they
            /// must already exist, as the default constructor ensures.
            /// </summary>
            public void ParseBlock(ref GenericPkt pkt)
            {
                int temp = 0;

                preamble.Parse(ref pkt.block, ref temp);

                // There is no range check, so a byte above 4 gives an unnamed CellAppTestState
                // value.
                testState = (CellAppTestState)ParseByte(ref pkt.block, ref temp);
                batteryLevel = ParseByte(ref pkt.block, ref temp);
                charging = ParseBool(ref pkt.block, ref temp);

                nextTestStart.Parse(ref pkt.block, ref temp);
                nextTestEnd.Parse(ref pkt.block, ref temp);
                nextTestDayOfWeek = ParseByte(ref pkt.block, ref temp);

                newEventForHs.Parse(ref pkt.block, ref temp);
                ackEventForHs.Parse(ref pkt.block, ref temp);

                gps.Parse(ref pkt.block, ref temp);
                currentTime.Parse(ref pkt.block, ref temp);

                // Reads as many MAC bytes as the array holds. An array of another length changes
                // how far the offset moves before cameraReady is read.
                for (int i = 0; i < macAddress.Length; i++)
                {
                    macAddress[i] = ParseByte(ref pkt.block, ref temp);
                }

                cameraReady = ParseBool(ref pkt.block, ref temp);
            }
            /// <summary>
            /// Same reflection dump as the other status classes. macAddress prints its type name,
            /// then one indexed line per byte.
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null) {
                    _PropertyInfos = this.GetType().GetProperties();
                }

                StringBuilder sb = new StringBuilder();

                foreach (var info in _PropertyInfos) {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is IEnumerable && info.PropertyType != typeof(string)) {
                        int i = 0;
                        foreach (var item in value as IEnumerable) {
                            sb.AppendLine(i++ + ": " + item.ToString());
                        }
                    }
                }

                sb.AppendLine("----------------------------------------------------------------------");

                return sb.ToString();
            }
            #endregion
        }

        public class HandsetBluetoothStatus
        {
            /// <summary>
            /// Number of bytes stored into unused after the three decoded fields of a Bluetooth
            /// status message.
            /// </summary>
            private const byte UNUSED_COUNT = 13;

            /// <summary>
            /// A public field rather than a property, so the reflection dump in ToString does not
            /// list it.
            /// </summary>
            public byte[] unused = new byte[UNUSED_COUNT];

            public HandsetStatus.HandsetState state { get; set; }
            public HandsetStatus.HandsetBasicState basicState { get; set; }
            public Boolean inLockout { get; set; }

            //used to build a status packet from bluetooth message
            public void Parse(byte[] arr)
            {
                // Reads from the start of arr in this order: the state byte, the basic state byte,
                // the lockout flag, then thirteen bytes into unused. The enum values are cast from
                // raw bytes without checks.
                int temp = 0;

                state = (HandsetStatus.HandsetState)ParseByte(ref arr, ref temp); 
                basicState = (HandsetStatus.HandsetBasicState)ParseByte(ref arr, ref temp);
                inLockout = ParseBool(ref arr, ref temp);

                // The remaining bytes are still read and stored, so the message is walked through
                // to the end even though no property exposes them.
                for (int i = 0; i < UNUSED_COUNT; i++)
                {
                    unused[i] = ParseByte(ref arr, ref temp);
                }

            }

            #region Methods

            /// <summary>
            /// Per-instance cache of this type's public properties, filled on the first call to
            /// ToString.
            /// </summary>
            private PropertyInfo[] _PropertyInfos;

            /// <summary>
            /// The dump covers only state, basicState and inLockout.
            /// </summary>
            public override string ToString()
            {
                if (_PropertyInfos == null) {
                    _PropertyInfos = this.GetType().GetProperties();
                }

                StringBuilder sb = new StringBuilder();

                foreach (var info in _PropertyInfos) {
                    var value = info.GetValue(this, null) ?? "(null)";
                    sb.AppendLine(info.Name + ": " + value.ToString());

                    if (value is IEnumerable && info.PropertyType != typeof(string)) {
                        int i = 0;
                        foreach (var item in value as IEnumerable) {
                            sb.AppendLine(i++ + ": " + item.ToString());
                        }
                    }
                }

                sb.AppendLine("----------------------------------------------------------------------");

                return sb.ToString();
            }

            #endregion
        }

        #endregion

        #region options

        [UnifiedOptions]
        public partial class HandsetOptions
        {
            #region Constants

            private const byte MAX_REPEATED_RECALL_EVENTS = 10;
            private const int NUMBER_RESTRICTED_TIMES = 8;
            private const int NUMBER_RESTRICTED_DAYS = 14;
            private const int NUM_WARMUP_TIMES = 3;
            /// <summary>
            /// VIO_DISABLED equals 255, the largest value a byte can hold.
            /// </summary>
            private const Byte VIO_DISABLED = 255;
            /// <summary>
            /// The two bank values use separate bits, 0x01 and 0x10, so both can be set in one byte
            /// and tested independently.
            /// </summary>
            private const Byte BANK_HIGH_BAC_LOCKOUT = 0x01;
            private const Byte BANK_NORMAL_LOCKOUT = 0x10;

            #endregion

            #region Fields

            /// <summary>
            /// Per-instance cache of this type's public properties.
            /// </summary>
            private PropertyInfo[] _PropertyInfos;

            #endregion
            #region Properties
            public BlockPreamble preamble { get; set; }

            #region Critical Paths
            /// <summary>
            /// Each UnifiedOption attribute pairs a property with a label, an option type, a
            /// storage-unit kind and a number. For the Brac levels the option type is double while
            /// the stored property is a uint, with the Mult1000 unit kind and 10000.
            /// </summary>
            [UnifiedOption("Brac Warn Level", typeof(double), DbStorageUnitType.Mult1000, 10000)]
            public uint warnLevel { get; set; }

            [UnifiedOption("Brac Fail Level", typeof(double), DbStorageUnitType.Mult1000, 10000)]
            public uint failLevel { get; set; }

            [UnifiedOption("Running Test Fail Level", typeof(double), DbStorageUnitType.Mult1000, 10000)]
            public uint failLevelRrt { get; set; }

            [UnifiedOption("High Brac Level", typeof(double), DbStorageUnitType.Mult1000, 10000)]
            public uint highBacLevel { get; set; }

            /// <summary>
            /// The flags are tagged as bool options with the Default unit kind and 1.
            /// </summary>
            [UnifiedOption("High Brac Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public Boolean highBracEnabled { get; set; }

            [UnifiedOption("Lockout Violation Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public Boolean lockoutViolationEnabled { get; set; }

            [UnifiedOption("Lockout After Retest Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public Boolean lockoutAfterRetestEnabled { get; set; }

            [UnifiedOption("High Brac Lockout Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public Boolean highBracLockoutEnabled { get; set; }

            [UnifiedOption("Count Aborts As Attempts Enabled", typeof(bool), DbStorageUnitType.Default, 1)]
            public Boolean countAbortsAsAttempts { get; set; }

            /// <summary>
            /// The counts are stored as bytes, so each ranges from 0 to 255, even though the
            /// attribute declares them as int options.
            /// </summary>
            [UnifiedOption("Max High Brac Temp Lockout", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxLockoutHighBacs { get; set; }

            [UnifiedOption("Max Aborts", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxAborts { get; set; }

            [UnifiedOption("Max Attempts", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxStartupAttempts { get; set; }

            [UnifiedOption("Max Retest Attempts", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxRetestAttempts { get; set; }

            [UnifiedOption("Max Lockouts", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxLockouts { get; set; }

            [UnifiedOption("Fail Brac Count", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxTimedFails { get; set; }

            [UnifiedOption("High Brac Count IL", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxTimedHighBracFails { get; set; }

            [UnifiedOption("Max Violations", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVio { get; set; }

            [UnifiedOption("Too Many Fails", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioFails { get; set; }

            [UnifiedOption("Max Subsequent Lockouts", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVio2ndAttempts { get; set; }

            [UnifiedOption("Max Violations Start", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioStart { get; set; }

            [UnifiedOption("Startup Test Refused List", typeof(int), DbStorageUnitType.Default, 1)]
            public byte maxVioStartRefused { get; set; }
            #endregion
            #endregion
        }

        #endregion
        #endregion
    }
}
