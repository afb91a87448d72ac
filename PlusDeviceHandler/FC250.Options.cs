/*
 * Turns a client/location option set plus legacy client and device records into the handset,
 * camera, engineering and PAM v2 option blocks, and writes those blocks, the time zone and the
 * device dates to whatever hardware is connected. buildOptions fills the caller's blocks through
 * ref parameters and SetAllOptions pushes them. SetAllOptions recomputes the time zone from the
 * location record, so it replaces the value buildOptions stored. The rest wraps single device
 * actions: wave file upload, alcohol and speaker tests, the solenoid flag, and moving option
 * blocks to and from a flat dictionary. Every step reads and writes the shared m_oDevice
 * connection and its connection flags.
 */
using FTD2XX_NET;
using L250_DLL;
using static L250_DLL.Protocol;
using RandomTestTime = L250_DLL.Protocol.RandomTestTime;
using LSA_DeviceCommon;
using Newtonsoft.Json;
using PlusClientData;
using PlusDataTransfer;
using PlusDomain;
using PlusResource;
using SerDeviceComm;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.IO.Ports;
using System.Linq;
using System.Management;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using static UnifiedBusiness.FirmwareRevision;

namespace PlusDeviceHandler
{
    public partial class FC250 : Device
    {
        /// <summary>
        /// Returns false when a connected handset or camera gave a null block, when the vehicle ID
        /// is zero, or when the option dictionary is null or holds five entries or fewer. All three
        /// checks run before any ref parameter is reassigned, so on failure the caller's blocks are
        /// untouched. On success each block is rebuilt from the dictionary, then overlaid with the
        /// device's warm-up times, the time zone and DST transitions, the legacy client and device
        /// records when given, the test schedule and the server port.
        /// </summary>
        private bool buildOptions(ref HandsetOptions hsOptions, ref CameraOptions camOptions, ref Engineering engOptions, ref MmuOptions mmuV2Options, SystemType sysType, int jurID, long lVehicleID, cClientOptionDR oldClientOptions, cDeviceOptionDR oldDeviceOptions, List<cProgramTestTime> oTestTimes, SortedDictionary<string, object> OptionsDict = null)
        {
            WriteLLF("DBG - ENTERED BuildOptions PAMv2", true);
            Engineering.ManufacturingConfig mfgCfg = engOptions.L250_manufacturingConfig;     // save this off so we can slam it in after we create a new engOptions

            // if we are connected to a device, ensure that we have non-null handset and camera blocks
            // that we can retrieve from the device. If we are connected, having null options implies an error.

            // Only check handset and camera options if we are connected to a handset or camera
            if (m_oDevice.handsetInfo.isConnected || m_oDevice.cameraInfo.isConnected)
            {
                // Ensure we have valid options
                if (hsOptions == null || camOptions == null)
                {
                    DeviceStatus("No options returned from device.");
                    return false;
                }
            }

            // Ensure we have a valid VehicleID
            if (lVehicleID == 0)
            {
                // A zero vehicle ID is rejected here, before the repository lookup.
                DeviceStatus("VehicleID was zero in setOptions, cannot continue.");
                return false;
            }

            // Do not use LocationIDCur since AdOptions is using KOD_OPTION_SUITE records and setting the LocaionID = ClientLocationId
            SortedDictionary<string, object> dict;
            // A dictionary passed in by the caller skips the repository lookup entirely.
            if (OptionsDict == null)
                dict = UnifiedLocalRepository.Options.GetAllOptions(UnifiedOptionId, Convert.ToInt32(ClientLocationId));
            else
                dict = OptionsDict;

            // Five entries or fewer counts as no option set: a dictionary of 5 fails and one of 6
            // passes.
            if (dict == null || dict.Count <= 5)
            {
                DeviceStatus("No options found for this client / location.");
                return false;
            }

            // Each block is replaced by the object DeviceOptionsFromDictionary returns, so the
            // caller sees the new objects through its ref parameters.
            hsOptions = DeviceOptionsFromDictionary<HandsetOptions>(dict, hsOptions);
            camOptions = DeviceOptionsFromDictionary<CameraOptions>(dict, camOptions);
            engOptions = DeviceOptionsFromDictionary<Engineering>(dict, engOptions);
            mmuV2Options = DeviceOptionsFromDictionary<MmuOptions>(dict, mmuV2Options);
            engOptions.L250_manufacturingConfig = mfgCfg;       // slam our mfgCfg variable back into the new object.
            engOptions.baselineEmiLimit = 0;        // always reset this value, the user shouldn't set it.

            // Convert throws OverflowException for a negative vehicle ID, or for a jurisdiction ID
            // outside 0..65535.
            hsOptions.vehicleId = Convert.ToUInt64(lVehicleID);
            hsOptions.jurisdictionId = Convert.ToUInt16(jurID);
            // The warm-up times always come from the device. Values in the dictionary are ignored.
            // A PAMv3 MMU has no handset: its block keeps the option set's times.
            HandsetOptions actualHsOptions = m_oDevice.GetHandsetOptions() ?? hsOptions;
            // When the device returns no handset block, actualHsOptions is hsOptions itself, so
            // these three lines copy the values onto themselves and change nothing.
            hsOptions.warmupTime1 = actualHsOptions.warmupTime1;
            hsOptions.warmupTime2 = actualHsOptions.warmupTime2;
            hsOptions.warmupTime3 = actualHsOptions.warmupTime3;

            if (m_bHandsetOnlyMode)
            {
                DateTime clientTime = DateTime.Now;
                // Eventually the two values below will be settable in the Unified Client and Eom will do this when dumping clients so they won't be set manually
                hsOptions.eventClearStart = new DateTime250(0, 1, 1, 1, 1, 1);
                // The year byte is the current year minus 1999, one more than the year-minus-2000
                // form used for the DST dates below. In 2025 this gives 26, i.e. January 1 of the
                // next year. A client record replaces this window again further down.
                hsOptions.eventClearEnd = new DateTime250(Convert.ToByte(clientTime.Year - 1999), 1, 1, 0, 0, 0);
                hsOptions.clearRelayLog = true;
                hsOptions.clearCameraLog = true;
            }
            hsOptions.L250_systemType = sysType;

            // Calculate timezone adjustment from the local time zone
            short tzos = Convert.ToInt16(TimeZoneInfo.Local.BaseUtcOffset.TotalHours);

            byte tz = 0;

            // HS is not always connected. In PAMV3, an SB will tell us the timezone.
            WriteLLF("DBG - Handset fw version for timezone adjustment: " + HandsetFirmwareVersion.ToString(), true);
            // BaseUtcOffset ignores daylight saving. Convert.ToInt16 rounds TotalHours to the
            // nearest whole hour with ties to even, so +5.5 becomes 6 and +4.5 becomes 4.
            if (HandsetFirmwareVersion >= 1110 || SamplerBoardConnected)
            {
                WriteLLF("DBG - Firmware version >= 1110 detected for timezone adjustment", true);
                // The magnitude goes in the low seven bits and the sign in bit 7. Tracing -5: 5 &
                // 0x7f = 5, plus 0x80 gives 0x85 (133). +3 stays 3.
                tz = Convert.ToByte(Math.Abs(tzos) & 0x7f);
                if (tzos < 0)
                    tz += 0x80;
            }
            else    // pre 1110 is only unsigned timezones
            {
                WriteLLF("DBG - Firmware version PRE >= 1110 detected for timezone adjustment", true);
                // Older firmware gets only the magnitude, so -5 and +5 both encode as 5.
                tz = Convert.ToByte(Math.Abs(tzos));
            }

            hsOptions.timeZone = tz;

            // The DST flag comes from the client data's current location record.
            hsOptions.dstEnabled = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur()).DaylightSavingsTime;
            // The list needs at least four entries: index 0 and 1 are read as this period's DST
            // start and end, and 2 and 3 as the next period's. A shorter list throws
            // ArgumentOutOfRangeException.
            List<DateTime> trDates = getTransitionTimes().ToList();
            DateTime now = trDates[0];
            // Each date is packed as two-digit year from 2000, then month, day, hour, minute,
            // second. For example 2025-03-09 02:00:00 becomes (25, 3, 9, 2, 0, 0).
            hsOptions.dstStartCurrent = new DateTime250((byte)(now.Year - 2000), (byte)now.Month, (byte)now.Day, (byte)now.Hour, (byte)now.Minute, (byte)now.Second);
            now = trDates[1];
            hsOptions.dstEndCurrent = new DateTime250((byte)(now.Year - 2000), (byte)now.Month, (byte)now.Day, (byte)now.Hour, (byte)now.Minute, (byte)now.Second);
            now = trDates[2];
            hsOptions.dstStartNext = new DateTime250((byte)(now.Year - 2000), (byte)now.Month, (byte)now.Day, (byte)now.Hour, (byte)now.Minute, (byte)now.Second);
            now = trDates[3];
            hsOptions.dstEndNext = new DateTime250((byte)(now.Year - 2000), (byte)now.Month, (byte)now.Day, (byte)now.Hour, (byte)now.Minute, (byte)now.Second);

            // Values from the legacy client record override whatever the dictionary supplied for
            // the same handset fields.
            if (oldClientOptions != null)
            {
                Fc250HumID thisHum = Fc250HumID.NotPresent;     // Set to NotPresent

                // The stored value is translated by enum name, not by number. A value HumID does
                // not define leaves NotPresent. A HumID name with no Fc250HumID counterpart makes
                // Enum.Parse throw ArgumentException.
                if (Enum.IsDefined(typeof(HumID), (int)oldClientOptions.Hum))       // Check if value is one that we know of
                {
                    string sConvert = Enum.GetName(typeof(HumID), (int)oldClientOptions.Hum);
                    thisHum = (Fc250HumID)Enum.Parse(typeof(Fc250HumID), sConvert);
                }

                // The Fc250HumID value is then cast to HumMethod by its underlying number.
                hsOptions.humEnabled = (HumMethod)thisHum;
                hsOptions.hornEnabled = oldClientOptions.Horn;
                hsOptions.runningRetestEnabled = oldClientOptions.RunningRetest;
                hsOptions.immobilizationEnabled = oldClientOptions.ImmobileEnable;

                // Rebuilding the DateTime from its parts drops any sub-second part and leaves the
                // Kind as Unspecified.
                hsOptions.immobilizationEndTime = hsOptions.immobilizationEndTime.FromSystemDateTime(new DateTime(oldClientOptions.ImmobileDT.Year,
                                                                                                                  oldClientOptions.ImmobileDT.Month,
                                                                                                                  oldClientOptions.ImmobileDT.Day,
                                                                                                                  oldClientOptions.ImmobileDT.Hour,
                                                                                                                  oldClientOptions.ImmobileDT.Minute,
                                                                                                                  oldClientOptions.ImmobileDT.Second));

                // This rewrites FlowAmount on the caller's record object, not on a copy.
                if (oldClientOptions.FlowAmount == 13)     // make sure that we don't set this value to 13...ever.
                    oldClientOptions.FlowAmount = 15;

                // The stored amount is in tenths, so 15 gives 1.5.
                hsOptions.minBreathSampleVolume = Convert.ToSingle(oldClientOptions.FlowAmount) / 10;
                // In handset-only mode this replaces the window set earlier: the start becomes
                // year 0 at midnight, and the end becomes the current UTC time. For 2025-06-01
                // 14:30:05 UTC the end is (25, 6, 1, 14, 30, 5).
                if (m_bHandsetOnlyMode)
                {
                    hsOptions.eventClearStart = new DateTime250(0, 1, 1, 0, 0, 0);
                    DateTime utcTime = DateTime.UtcNow;
                    hsOptions.eventClearEnd = new DateTime250(Convert.ToByte(utcTime.Year - 2000), Convert.ToByte(utcTime.Month), Convert.ToByte(utcTime.Day), Convert.ToByte(utcTime.Hour), Convert.ToByte(utcTime.Minute), Convert.ToByte(utcTime.Second));
                    WriteLLF("DBG - HS only mode. Setting eventClearEnd to " + utcTime.ToString() + " UTC", true);
                }

                /*
	        No Bypass	No Override	== OFF
	        No Bypass	Yes Override	== EMERGENCY ONLY
	        Yes Bypass	No Override	    == OVERRIDE ONLY
	        Yes Bypass	Yes Override	== OVERRIDE or EMERGENCY
                */
                int value = 3;                                  // 3 == OVERRIDE OR EMERGENCY
                // Any nonzero value counts as set. Tracing Bypass 1 and Override 0: the first two
                // tests fail, the third passes, and value becomes 2.
                if (oldClientOptions.EmergencyBypass == 0 && oldClientOptions.EmergencyOverride == 0)
                    value = 0;                                  // 0 == OFF
                else if (oldClientOptions.EmergencyBypass == 0)
                    value = 1;                                  // 1 == EMERGENCY ONLY
                else if (oldClientOptions.EmergencyOverride == 0)
                    value = 2;                                  // 2 == OVERRIDE ONLY

                // The integer is cast straight to OverrideSetting, so 0..3 must line up with that
                // enum's members.
                hsOptions.overrideBypassSetting = (OverrideSetting)value;
                hsOptions.restrictedEnabled = oldClientOptions.RestrictEnable;
                // Convert.ToByte throws OverflowException for any day value outside 0..255.
                hsOptions.restrictedDaysMon1 = Convert.ToByte(oldClientOptions.RestrictMondayA);
                hsOptions.restrictedDaysMon2 = Convert.ToByte(oldClientOptions.RestrictMondayB);
                hsOptions.restrictedDaysTue1 = Convert.ToByte(oldClientOptions.RestrictTuesdayA);
                hsOptions.restrictedDaysTue2 = Convert.ToByte(oldClientOptions.RestrictTuesdayB);
                hsOptions.restrictedDaysWed1 = Convert.ToByte(oldClientOptions.RestrictWednesdayA);
                hsOptions.restrictedDaysWed2 = Convert.ToByte(oldClientOptions.RestrictWednesdayB);
                hsOptions.restrictedDaysThu1 = Convert.ToByte(oldClientOptions.RestrictThursdayA);
                hsOptions.restrictedDaysThu2 = Convert.ToByte(oldClientOptions.RestrictThursdayB);
                hsOptions.restrictedDaysFri1 = Convert.ToByte(oldClientOptions.RestrictFridayA);
                hsOptions.restrictedDaysFri2 = Convert.ToByte(oldClientOptions.RestrictFridayB);
                hsOptions.restrictedDaysSat1 = Convert.ToByte(oldClientOptions.RestrictSaturdayA);
                hsOptions.restrictedDaysSat2 = Convert.ToByte(oldClientOptions.RestrictSaturdayB);
                hsOptions.restrictedDaysSun1 = Convert.ToByte(oldClientOptions.RestrictSundayA);
                hsOptions.restrictedDaysSun2 = Convert.ToByte(oldClientOptions.RestrictSundayB);

                // The A schedule fills time slots 1 to 3.
                hsOptions.restrictedOnTime1 = hsOptions.restrictedOnTime1.FromSystemDateTime(oldClientOptions.RestrictStartTimeA1);
                hsOptions.restrictedOffTime1 = hsOptions.restrictedOffTime1.FromSystemDateTime(oldClientOptions.RestrictEndTimeA1);
                hsOptions.restrictedOnTime2 = hsOptions.restrictedOnTime2.FromSystemDateTime(oldClientOptions.RestrictStartTimeA2);
                hsOptions.restrictedOffTime2 = hsOptions.restrictedOffTime2.FromSystemDateTime(oldClientOptions.RestrictEndTimeA2);
                hsOptions.restrictedOnTime3 = hsOptions.restrictedOnTime3.FromSystemDateTime(oldClientOptions.RestrictStartTimeA3);
                hsOptions.restrictedOffTime3 = hsOptions.restrictedOffTime3.FromSystemDateTime(oldClientOptions.RestrictEndTimeA3);

                // The B schedule fills slots 5 to 7. Slot 4 is not assigned in this method, so it
                // keeps the dictionary's value.
                hsOptions.restrictedOnTime5 = hsOptions.restrictedOnTime5.FromSystemDateTime(oldClientOptions.RestrictStartTimeB1);
                hsOptions.restrictedOffTime5 = hsOptions.restrictedOffTime5.FromSystemDateTime(oldClientOptions.RestrictEndTimeB1);
                hsOptions.restrictedOnTime6 = hsOptions.restrictedOnTime6.FromSystemDateTime(oldClientOptions.RestrictStartTimeB2);
                hsOptions.restrictedOffTime6 = hsOptions.restrictedOffTime6.FromSystemDateTime(oldClientOptions.RestrictEndTimeB2);
                hsOptions.restrictedOnTime7 = hsOptions.restrictedOnTime7.FromSystemDateTime(oldClientOptions.RestrictStartTimeB3);
                hsOptions.restrictedOffTime7 = hsOptions.restrictedOffTime7.FromSystemDateTime(oldClientOptions.RestrictEndTimeB3);

                // -1 gives an all-zero duration. Any other value goes into the minutes field, so
                // 30 gives (0, 0, 0, 0, 30, 0). A value above 255 makes Convert.ToByte throw.
                hsOptions.restrictedServiceSetting = (oldClientOptions.RestrictAllowDriveTime == -1) ? new DateTime250(0, 0, 0, 0, 0, 0) : new DateTime250(0, 0, 0, 0, Convert.ToByte(oldClientOptions.RestrictAllowDriveTime), 0);
            }

            // The legacy device record overrides the engine-running detection voltages and method.
            if (oldDeviceOptions != null)
            {
                hsOptions.engineRunRiseVolt = (float)oldDeviceOptions.RunRise;
                hsOptions.run12VoltAltLevel = (float)oldDeviceOptions.RunLevel;
                hsOptions.L250_runMethod = (RunMethod)(oldDeviceOptions.EngineRun);
            }

            // This runs whether or not a client record was applied, so it also covers a value that
            // came straight from the dictionary.
            if (hsOptions.minBreathSampleVolume == 13)
                hsOptions.minBreathSampleVolume = 15;

            // Program Tests
            if (oTestTimes != null)
            {
                // Each kind holds at most 24 entries. A 25th test of one kind overflows its array
                // and throws IndexOutOfRangeException.
                var pTests = new ProgramTestTime[24];
                var randomTests = new RandomTestTime[24];

                // clear out old values
                Array.Clear(pTests, 0, pTests.Length);
                Array.Clear(randomTests, 0, randomTests.Length);

                // These counters serve as the next free index in each array.
                Int16 pCount = 0;
                Int16 rCount = 0;

                // Tests are split by IsRandom and keep their input order within each array.
                foreach (cProgramTestTime t in oTestTimes)
                {
                    if (t.IsRandom)
                    {
                        RandomTestTime temp = new RandomTestTime();
                        temp.startHour = Convert.ToByte(t.StartTime.Hour);
                        temp.startMinute = Convert.ToByte(t.StartTime.Minute);
                        temp.window = Convert.ToUInt16(t.Window);
                        temp.endHour = Convert.ToByte(t.EndTime.Hour);
                        temp.endMinute = Convert.ToByte(t.EndTime.Minute);
                        temp.dayMask = Convert.ToByte(t.Days);
                        temp.noPrompt = t.NoPrompt;
                        // Random tests also carry an end time and the no-prompt flag. Fixed tests
                        // below keep only a start time, window and day mask.
                        randomTests[rCount++] = temp;
                    }
                    else
                    {
                        ProgramTestTime temp = new ProgramTestTime();
                        temp.hour = Convert.ToByte(t.StartTime.Hour);
                        temp.minute = Convert.ToByte(t.StartTime.Minute);
                        temp.window = Convert.ToUInt16(t.Window);
                        temp.dayMask = Convert.ToByte(t.Days);
                        pTests[pCount++] = temp;
                    }
                }

                // Write out blank entries
                while (rCount < randomTests.Length)
                    randomTests[rCount++] = new RandomTestTime();
                // Every slot after the last real test gets a new default entry. With three random
                // tests, slots 3 to 23 of randomTests are blank entries.
                while (pCount < pTests.Length)
                    pTests[pCount++] = new ProgramTestTime();

                // Only the PAM v2 block receives the schedule. When oTestTimes is null, that block
                // keeps whatever the dictionary gave it.
                mmuV2Options.programTests = pTests;
                mmuV2Options.randomTests = randomTests;
            }

            // When parsing fails, port is 0. The camera block then keeps its port, but the PAM v2
            // block below is still set to 0.
            if (ushort.TryParse(m_oClientData.getWirelessPort(), out ushort port)) {
                camOptions.serverPort = port;
            }
            mmuV2Options.serverPort = port;

            WriteLLF("DBG - Exit BuildOptions PAMv2", true);
            return true;
        }

        /// <summary>
        /// Order: clear the service variables, re-encode the time zone, write the handset and
        /// camera blocks if a handset is connected, write engineering, write a PAM block, upload
        /// the wave file, then zero the next appointment date. The first failing write returns
        /// false. Blocks already sent are not undone. Progress is reported at 30, 60 and 90.
        /// </summary>
        private bool SetAllOptions(ref HandsetOptions hsOptions, ref CameraOptions camOptions, ref Engineering engOptions, ref PamV3Options pamV3Options, MmuOptions pamV2Options = null)
        {
            WriteLLF("DBG - Enter SetAllOptions", true);
            // The lambda passed to Utils.Retry succeeds only when ClearServiceVariables returns a
            // positive value.
            if (!Utils.Retry(func => !(m_oDevice.ClearServiceVariables() <= 0), 3, 5000))
            {
                DeviceStatus("Failed to revert service variables.");
                return false;
            }
            else
            {
                // The flag stays set even if a later step in this method fails.
                m_bServiceWasRun = true;
            }
            // Service variables are cleared now, forge ahead...

            short tmzone = 0;
            try
            {
                // Any exception while reading the location record, such as a missing record, falls
                // through to the local zone.
                tmzone = (short)m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur()).TimeZoneAdjust;
            }
            catch (Exception)
            {
                WriteLLF("DBG - Location offset not found, falling back to local time zone", true);
                // Hours truncates instead of rounding, so +5:30 gives 5 here. TotalHours in
                // buildOptions gives 6 for the same zone.
                tmzone = Convert.ToInt16(TimeZoneInfo.Local.BaseUtcOffset.Hours);
            }

            // The zone is encoded again here from the location record, so it replaces whatever
            // buildOptions put in timeZone. On the pre-1110 path tmzone is reduced to its absolute
            // value before it is written into hsOptions.
            if (HandsetFirmwareVersion < 1110 && !SamplerBoardConnected)  // pre-1110 is absolute value
            {
                tmzone = Math.Abs(tmzone);
                hsOptions.timeZone = Convert.ToByte(tmzone);
            }
            else
            {
                // negative offsets are flagged with bit 7 (128)
                if (tmzone < 0)
                {
                    // Take absolute value and bit-or with 0x80 incase someone is negative 0 (shouldnt happen but why leave it up to chance)
                    int bit7 = 128;
                    // Tracing -8: Math.Abs gives 8, OR 128 gives 136 (0x88).
                    int tmzoneInt = Math.Abs(tmzone);
                    tmzoneInt |= bit7;
                    hsOptions.timeZone = Convert.ToByte(tmzoneInt);
                }
                else
                {
                    hsOptions.timeZone = Convert.ToByte(tmzone);
                }
            }

            // This can only turn camera-log clearing on. A block that already asks for it is left
            // alone.
            if (m_bClearCameraLog)
            {
                hsOptions.clearCameraLog = true;
            }

            // Both blocks are sent only when a handset is connected, and the camera block is
            // addressed to the handset device type.
            if (m_oDevice.handsetInfo.isConnected)
            {
                if (m_oDevice.SetHandsetOptions(ref hsOptions) <= 0)
                {
                    DeviceStatus("Failed to set handset options.");
                    return false;
                }
                OnUpdateProgress(new ProgressChangedEventArgs(30, 0));

                // Camera block is for the HS (FC-250) case
                if (m_oDevice.SetCameraOptions(ref camOptions, L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE) <= 0)
                {
                    DeviceStatus("Failed to set camera options.");
                    return false;
                }
            }
            // Reported at 60 whether or not the handset and camera blocks were written.
            OnUpdateProgress(new ProgressChangedEventArgs(60, 0));

            // The engineering block is written regardless of which devices are connected.
            if (m_oDevice.SetDefaultEngineering(ref engOptions) <= 0)
            {
                DeviceStatus("Failed to set engineering settings to defaults");
                return false;
            }

            // A PAM block goes out only with an HMB, a cell app or a PAM_V2 system type. If both
            // blocks are given, the v3 block wins. These failures return false without a status
            // message.
            if (HmbConnected || CellAppConnected || hsOptions.L250_systemType == SystemType.PAM_V2)
            {
                // Set either PAM v3 options or PAM v2, based on which is passed in.
                // Only PAM v2 has cell app so we can set it whenever that is connected
                if (pamV3Options != null)
                {
                    // The legacy engineering options are for the HS case, so don't set them in the PAM case
                    if (m_oDevice.SetPAMV3Options(ref pamV3Options, L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE) <= 0)
                        return false;
                }
                else if (pamV2Options != null)
                {
                    // The v2 block is addressed to the handset device type.
                    if (m_oDevice.SetPAMV2Options(ref pamV2Options, L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE) <= 0)
                        return false;

                    if (CellAppConnected)
                    {
                        // Runs only after the v2 block was accepted by the device.
                        StartPamV2OptionsTransfer();
                    }
                }
            }

            OnUpdateProgress(new ProgressChangedEventArgs(90, 0));
            // Upload wav file

            if (m_oDevice.cameraInfo.isConnected && CameraFirmwareversion >= 1100)
            {
                // The upload result is ignored, so a failed upload does not stop the date update.
                UploadWavFile();
            }

            Dates dt = null;
            // Up to three reads are tried. The 500 ms sleep runs even after a successful read, so
            // this takes 0.5 to 1.5 seconds.
            for (int attempts = 3; dt == null && attempts > 0; attempts--)
            {
                // A connected PAM v3 controller decides whether the dates are read from the MMU
                // base or from the handset.
                if (m_oDevice.pamV3ControllerInfo.isConnected)
                {
                    dt = m_oDevice.GetDates(L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE);
                }
                else
                {
                    dt = m_oDevice.GetDates(L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE);
                }
                Thread.Sleep(500); // Wait 500ms between re-tries
            }

            // Handset is not connected, unable to query.
            if (dt == null)
            {
                // No status message is set for this failure.
                return false;
            }
            dt.nextAppointmentDate = new DateTime250(0, 0, 0, 0, 0, 0);

            // With a sampler board the dates go to both the MMU base and the sampler, otherwise to
            // the handset. SetDates results are not checked.
            if (SamplerBoardConnected)
            {
                m_oDevice.SetDates(ref dt, L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE);
                m_oDevice.SetDates(ref dt, L250_DLL.Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE);
            }
            else
            {
                m_oDevice.SetDates(ref dt, L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE);
            }

            WriteLLF("DBG - Exit SetAllOptions", true);
            return true;
        }

        /// <summary>
        /// Two branches differ only in their target. A connected RTU takes priority and is uploaded
        /// to without a firmware check. Otherwise a camera at firmware 1100 or later is used. Each
        /// branch reads the whole file, starts the upload, and polls a flag once a second for up to
        /// 60 seconds until the result event clears it.
        /// </summary>
        public bool UploadWavFile()
        {

            if (RTUConnected)
            {
                DeviceStatus("Uploading wave file");
                string resourcePath = GetNYAlertWavFilePath();
                if (!System.IO.File.Exists(resourcePath))
                {
                    WriteLLF("DBG - NYALERT.wav upload failed. File does not exist at " + resourcePath, true);
                    DeviceStatus("DBG - NYALERT.wav upload failed. File does not exist at " + resourcePath);
                    return false;
                }

                byte[] wavFile = System.IO.File.ReadAllBytes(resourcePath);
                bool isUploading = true;
                // The handler ignores the event arguments, so any reported result ends the wait.
                void h(object sender, L250.WaveFileUploadArgs e)
                {
                    isUploading = false;
                }
                m_oDevice.WaveFileUploadResult += h;
                // Only a negative return counts as a failed start.
                if (m_oDevice.StartWaveFileUpload(ref wavFile, "NYALERT.wav", L250_DLL.Protocol.DeviceType.PRO_FC250_RTU_DEVICE) < 0)
                {
                    WriteLLF("DBG - NYALERT.wav upload failed", true);
                    return false;
                }
                int count = 0;
                while (isUploading && count < 60)
                {
                    count++;
                    System.Threading.Thread.Sleep(1000);
                }

                // count reaches 60 only when the flag was still set at the start of the sixtieth
                // pass, about a minute after the start.
                if (count >= 60)
                {
                    DeviceStatus("Failed to upload wave file (timeout)");
                    return false;
                }
                DeviceStatus("Wave file uploaded");
                return true;
            }
            else if (CameraFirmwareversion >= 1100)
            {
                DeviceStatus("Uploading wave file");
                string resourcePath = GetNYAlertWavFilePath();
                if (!System.IO.File.Exists(resourcePath))
                {
                    WriteLLF("DBG - NYALERT.wav upload failed. File does not exist at " + resourcePath, true);
                    DeviceStatus("DBG - NYALERT.wav upload failed. File does not exist at " + resourcePath);
                    return false;
                }
                byte[] wavFile = System.IO.File.ReadAllBytes(resourcePath);
                bool isUploading = true;
                void h(object sender, L250.WaveFileUploadArgs e)
                {
                    isUploading = false;
                }
                m_oDevice.WaveFileUploadResult += h;
                if (m_oDevice.StartWaveFileUpload(ref wavFile, "NYALERT.wav", L250_DLL.Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE) < 0)
                {
                    WriteLLF("DBG - NYALERT.wav upload failed", true);
                    return false;
                }
                int count = 0;
                while (isUploading && count < 60)
                {
                    count++;
                    System.Threading.Thread.Sleep(1000);
                }

                if (count >= 60)
                {
                    DeviceStatus("Failed to upload wave file (timeout)");
                    return false;
                }
                DeviceStatus("Wave file uploaded");
                return true;
            }
            // Reached when no RTU is connected and the camera firmware is below 1100.
            DeviceStatus("Firmware version less than 1100");
            return false;
        }

        /// <summary>
        /// Resolves the path to NYALERT.wav based on the calling executable.
        /// </summary>
        /// <remarks>
        /// When the entry assembly is Plus_Manufacturing and a Plus-M resources folder can be resolved,
        /// NYALERT.wav is taken from that folder under the application data directory.
        /// Otherwise resources\NYALERT.wav beside this assembly is used.
        /// </remarks>
        private string GetNYAlertWavFilePath()
        {
            // GetEntryAssembly can be null, and the ?. chain then makes the comparison false. The
            // name match ignores case.
            if (string.Equals(Assembly.GetEntryAssembly()?.GetName().Name, "Plus_Manufacturing", StringComparison.OrdinalIgnoreCase))
            {
                // A null or empty folder falls through to the path beside this assembly.
                string plusMResourcesDirectory = GetPlusMResourcesDirectory();
                if (!string.IsNullOrEmpty(plusMResourcesDirectory))
                {
                    return Path.Combine(plusMResourcesDirectory, "NYALERT.wav");
                }
            }

            // Uses the location of the assembly containing this code, not the entry executable.
            string relativeToExecutable = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), @"resources\NYALERT.wav");
            return relativeToExecutable;

        }

        /// <summary>
        /// Returns null for a blank ConfigMode. Otherwise it picks a folder by the mode's prefix
        /// after trimming and uppercasing: " dev1 " starts with DEV and gives "PlusM
        /// (Development)", "Test" gives "PlusM (Test)", and anything else gives "PlusM". The result
        /// is that folder's Resources directory under a fixed subfolder of the roaming application
        /// data folder.
        /// </summary>
        private string GetPlusMResourcesDirectory()
        {
            string configMode = m_oClientData.m_oAppConfig.ConfigMode;
            if (string.IsNullOrWhiteSpace(configMode))
            {
                return null;
            }

            string plusMFolderName = "PlusM";
            string normalizedConfigMode = configMode.Trim().ToUpperInvariant();
            if (normalizedConfigMode.StartsWith("DEV"))
            {
                plusMFolderName = "PlusM (Development)";
            }
            else if (normalizedConfigMode.StartsWith("TEST"))
            {
                plusMFolderName = "PlusM (Test)";
            }

            return Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                "CydeZo",
                plusMFolderName,
                "Resources");
        }

        override public bool VerifyTempSettings()
        {
            // This device type has no temperature settings to check, so it always passes.
            return true;
        }

        /// <summary>
        /// Subscribes the handlers and starts a human alcohol test. It then pumps window messages
        /// every 500 ms until a blow-complete or calibration-complete event clears isWorking, waits
        /// 5 more seconds, and reports the BrAC. Exceptions are swallowed, and the handlers are
        /// always removed in finally.
        /// </summary>
        public override void AlcoholTest()
        {
            decimal BracValue;
            bool isWorking = false;

            BracValue = 0;

            void func(object sender, L250.CalBlowCompleteArgs e)
            {
                L250.CalBlowCompleteArgs ee = e;
                isWorking = false;
                // Only the blow-complete event sets a reading. If calibration-complete ends the
                // wait first, the reported value stays 0.
                BracValue = CalibrationResult(0, ee.fc.brac, new cCalibrationProperties());
            }

            void func2(object sender, L250.CalibrationCompleteArgs e)
            {
                isWorking = false;
            }

            try
            {
                m_oDevice.CalBlowGas += CalBlowGasHandler;
                m_oDevice.CalTimeUntilTest += CalTimeUntilTestHandler;
                m_oDevice.CalBlowComplete += func;
                m_oDevice.CalibrationComplete += func2;

                m_oDevice.StartHumanAlcoholTest();
                isWorking = true;
                while (isWorking)
                {
                    // DoEvents keeps the window message loop running while this method blocks the
                    // calling thread.
                    Application.DoEvents();
                    System.Threading.Thread.Sleep(500);
                }

                System.Threading.Thread.Sleep(5000);

                DeviceStatusMessage("Brac reading:" + BracValue.ToString());
            }
            catch (Exception)
            {

            }
            finally
            {
                m_oDevice.CalBlowGas -= CalBlowGasHandler;
                m_oDevice.CalTimeUntilTest -= CalTimeUntilTestHandler;
                m_oDevice.CalBlowComplete -= func;
                m_oDevice.CalibrationComplete -= func2;
            }

        }

        /// <summary>
        /// The result reflects the last component run, with one exception. The handset branch sets
        /// true even when the tune fails, while the camera and relay branches overwrite the result
        /// with their own outcome. A failed camera followed by a working relay returns true.
        /// Running nothing returns false.
        /// </summary>
        public override bool Fc250SpeakerTest(bool runHs, bool runCam, bool runRel)
        {
            bool testSuccess = false;
            if (HandsetConnected && runHs == true)
            {
                if (m_oDevice.HandsetPlayTune(HandsetTunes.TUNE_SERVICE_DONE) > 0)
                {
                    testSuccess = true;
                }
                testSuccess = true;
            }

            if (CameraConnected && runCam == true)
            {
                if (m_oDevice.L250PlayWave(CameraAudioPhrases.NY_AUDIO_ALERT, L250_DLL.Protocol.DeviceType.PRO_FC250_CAMERA_DEVICE) > 0)
                    testSuccess = true;
                else
                    testSuccess = false;
            }

            if (RelayConnected && runRel == true)
            {
                if (m_oDevice.PlayRelayTone() > 0)
                    testSuccess = true;
                else
                    testSuccess = false;
            }

            return testSuccess;
        }

        public void SetFirmwareRepository(FirmwareRevisionRepository oRepository)
        {
            m_oFirmwareRepository = oRepository;
        }

        public bool ReverseSolenoidDirection
        {
            // Each read fetches the engineering block from the device again.
            get
            {
                return m_oDevice.GetHandsetEngineering().reverseSolenoid;
            }
            set
            {
                // The setter reads the whole engineering block, changes the one flag, and writes
                // the full block back.
                Engineering oEngineering = m_oDevice.GetHandsetEngineering();
                oEngineering.reverseSolenoid = value;
                m_oDevice.SetHandsetEngineering(ref oEngineering, false);
            }
        }

        /// <summary>
        /// Reads the handset, engineering, camera and PAM v3 blocks and flattens every non-null
        /// block into one dictionary. A block the device does not return is skipped instead of
        /// failing the call. A new SortedDictionary copy is returned.
        /// </summary>
        public SortedDictionary<string, object> GetOptionsDictionary()
        {
            IDictionary<string, object> dict = new SortedDictionary<string, object>();
            HandsetOptions hsOpts = m_oDevice.GetHandsetOptions();
            Engineering engBlk = m_oDevice.GetHandsetEngineering();
            CameraOptions camOpts = m_oDevice.GetCameraOptions(L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE);          // GetCameraOptions works for non camera devices as well
            // The PAM v3 block is read from the MMU base device type.
            PamV3Options pamV3Opts = m_oDevice.GetPAMV3Options(L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE);

            if (hsOpts != null)
            {
                DeviceOptionsToDictionary(hsOpts, ref dict);
            }
            if (engBlk != null)
            {
                DeviceOptionsToDictionary(engBlk, ref dict);
            }
            if (camOpts != null)
            {
                DeviceOptionsToDictionary(camOpts, ref dict);
            }
            if (pamV3Opts != null)
            {
                DeviceOptionsToDictionary(pamV3Opts, ref dict);
            }
            return new SortedDictionary<string, object>(dict);
        }

        /// <summary>
        /// The event-clear keys are written into the caller's dictionary, so the caller sees them
        /// afterwards. The handset, engineering and camera blocks are then built from it in that
        /// order. The first failed write returns false, and earlier writes stay on the device.
        /// </summary>
        public bool SetOptionsDictionary(SortedDictionary<string, object> options, bool bSetManufacturingConfig = true)
        {
            // Use this event code on a per-entitlement basis as opposed to a client. Per-client is too quick and SEM transfers aren't clearing before being transfered
            if (m_bHandsetOnlyMode)
            {
                // In handset-only mode the window runs from 2000-01-01 to now in UTC, for example
                // "2025-06-01T14:30:05". Relay-log clearing is forced on only in this branch.
                options["EventClearStart Date"] = "2000-01-01T00:00:00";
                // The "s" format has no offset marker; the value is the UTC clock time.
                options["EventClearEnd Date"] = DateTime.UtcNow.ToString("s");     // ISO 8601, RFC3339 Compliant
                options["ClearRelayLog"] = true;
            }
            else
            {
                // For limiting event retrieval at the home garage
                options["EventClearStart Date"] = "2000-01-01T00:00:00";
                // Start and end are equal, so the window is empty.
                options["EventClearEnd Date"] = "2000-01-01T00:00:00";
            }

            HandsetOptions hsOpts = new HandsetOptions();
            hsOpts = DeviceOptionsFromDictionary(options, hsOpts);
            WriteLLF("DBG - Writing handset block: " + JsonConvert.SerializeObject(hsOpts), true);

            if (m_oDevice.SetHandsetOptions(ref hsOpts) <= 0)
            {
                DeviceStatus("Failed to set handset options.");
                return false;
            }

            Engineering e = new Engineering();
            e = DeviceOptionsFromDictionary(options, e);
            // minBrac is fixed at 6, whatever the dictionary says.
            e.minBrac = 6;
            if (!bSetManufacturingConfig)
            {
                // When the manufacturing config is not to be written, the device's current config
                // is copied in, so the write leaves it unchanged.
                Engineering oEng = m_oDevice.GetHandsetEngineering();
                e.L250_manufacturingConfig = oEng.L250_manufacturingConfig;
            }
            WriteLLF("DBG - Writing engineering block: " + JsonConvert.SerializeObject(e), true);

            if (m_oDevice.SetHandsetEngineering(ref e, false) <= 0)
            {
                DeviceStatus("Failed to set handset engineering.");
                return false;
            }

            CameraOptions camOpts = new CameraOptions();
            camOpts = DeviceOptionsFromDictionary(options, camOpts);
            WriteLLF("DBG - Writing camera options: " + JsonConvert.SerializeObject(camOpts), true);

            if (m_oDevice.SetCameraOptions(ref camOpts, L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE) <= 0)
            {
                DeviceStatus("Failed to set camera options.");
                return false;
            }

            return true;
        }

        public bool MMUtestActive()
        {
            // Passes through the device's report of whether a PAM v3 test is running.
            return m_oDevice.PamV3TestActive();
        }

        /// <summary>
        /// Raises the CountDownTime event to notify subscribers of the remaining countdown duration.
        /// </summary>
        /// <param name="iCount">The remaining duration of the countdown, in seconds.</param>
        public void CatchDeviceCountDownTime(int iCount)
        {
            CountDownTimeArgs c = new CountDownTimeArgs();
            c.iCount = iCount;
            OnCountDownTime(c);
        }
    }
}
