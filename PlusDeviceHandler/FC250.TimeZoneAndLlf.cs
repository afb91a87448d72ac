/*
 * Covers several jobs of the FC250 device handler: the unit's time zone, DST transition dates,
 * status and failure reporting, a buffered log writer, firmware revision formatting and lookup,
 * and flex-field JSON exchange with attached units. GetDeviceTimeZone decodes the offset stored on
 * the handset or sampler and builds a custom TimeZoneInfo. SetDstStartEndDates takes the local
 * zone's adjustment rules through GetDstStart/GetDstEnd and GetAdjustmentDate and produces four
 * transition dates. WriteLLF only queues entries in m_oBufferedLLF; the background worker drains
 * that queue under a shared mutex and appends encoded lines to m_sLogFilePath. RefreshFlexField
 * fills m_oFlexFieldCache from a device, and saveFlexField writes that cache back.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.Reflection;
using System.Linq.Expressions;
using System.ComponentModel;
using System.Globalization;
using System.Threading;

using PlusClientData;
using PlusDataTransfer;
using PlusResource;
using PlusDomain;
using LSA_DeviceCommon;

using L250_DLL;
using static L250_DLL.Protocol;
using RandomTestTime = L250_DLL.Protocol.RandomTestTime;
using PlusCommon;
using System.Dynamic;

using Newtonsoft.Json;
using System.Management;
using static UnifiedBusiness.FirmwareRevision;

namespace PlusDeviceHandler
{
    public partial class FC250 : Device
    {
        /// <summary>
        /// Deletes the stored remote firmware file for each of the six remote targets (camera, RTU
        /// and relay, A and B) in turn, and returns true whenever those calls complete without
        /// throwing.
        /// </summary>
        public bool ClearAllRemoteFirmware()
        {
            m_oDevice.DeleteRemoteFirmwareFile(L250.RemoteFirmwareInfo.RemoteDevice.REMOTE_FIRMWARE_DEVICE_CAMERA_A);
            m_oDevice.DeleteRemoteFirmwareFile(L250.RemoteFirmwareInfo.RemoteDevice.REMOTE_FIRMWARE_DEVICE_RTU_A);
            m_oDevice.DeleteRemoteFirmwareFile(L250.RemoteFirmwareInfo.RemoteDevice.REMOTE_FIRMWARE_DEVICE_RELAY_A);
            m_oDevice.DeleteRemoteFirmwareFile(L250.RemoteFirmwareInfo.RemoteDevice.REMOTE_FIRMWARE_DEVICE_CAMERA_B);
            m_oDevice.DeleteRemoteFirmwareFile(L250.RemoteFirmwareInfo.RemoteDevice.REMOTE_FIRMWARE_DEVICE_RTU_B);
            m_oDevice.DeleteRemoteFirmwareFile(L250.RemoteFirmwareInfo.RemoteDevice.REMOTE_FIRMWARE_DEVICE_RELAY_B);
            return true;
        }

        /// <summary>
        /// Builds a TimeZoneInfo from the offset stored on the connected unit, given in minutes
        /// from UTC. It falls back to the PC's local zone when handset options can't be read, or
        /// when a sampler board is connected but its PAM options can't be read.
        /// </summary>
        public TimeZoneInfo GetDeviceTimeZone()
        {
            HandsetOptions oHandsetOptions = m_oDevice.GetHandsetOptions();
            PamV3Options oPamV3Options = m_oDevice.GetPAMV3Options(L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE);

            if (oHandsetOptions == null) return TimeZoneInfo.Local;
            if (SamplerBoardConnected && oPamV3Options == null) return TimeZoneInfo.Local;

            int offset = 0;
            // The first call stores HandsetFirmwareVersion in m_iFwVersionOnConnect, and later
            // calls reuse that stored value to choose the decoding branch below.
            if (!m_iFwVersionOnConnect.HasValue) m_iFwVersionOnConnect = HandsetFirmwareVersion;
            if (m_iFwVersionOnConnect >= 1110)
            {
                // timeZone = first 7 bits for the hours offset, 8th bit is the direction flag
                offset = oHandsetOptions.timeZone & 127;    //010 0101 0
                // Worked example: timeZone 133 gives 133 & 127 = 5 with bit 128 set, so the offset
                // is -5 hours, then -300 minutes, and timeZoneMinutes is added to that.
                if ((oHandsetOptions.timeZone & 128) > 0) offset = offset * -1;
                offset = offset * 60;                       //Offset in terms of hours so we need to multiple by 60
                offset = offset + oHandsetOptions.timeZoneMinutes; //Now we need to adjust for the timezone minutes. Timezone minutes can just be added to the offset because they are either positive or negative
            }
            else if (SamplerBoardConnected)
            {
                // Applies the same sign-magnitude decoding to the sampler options when the handset
                // firmware is older than 1110. oPamV3Options is non-null here because of the
                // earlier SamplerBoardConnected check.
                offset = oPamV3Options.timeZone & 127; //010 0101 0
                if ((oPamV3Options.timeZone & 128) > 0) offset = offset * -1;
                offset = offset * 60;//Offset in terms of hours so we need to multiple by 60
                offset = offset + oPamV3Options.timeZoneMinutes;
            }
            else //MMU only, not sure if we can still get to this point
            {
                // On this path m_iFWUpdateTimeZone, when set, is taken as minutes. Otherwise
                // timeZone is read as a plain hour count and both parts are negated: timeZone 5
                // with 30 minutes gives -330.
                if (m_iFWUpdateTimeZone != null) offset = (int)m_iFWUpdateTimeZone;
                else offset = (oHandsetOptions.timeZone * -1 * 60) + (oHandsetOptions.timeZoneMinutes * -1);
            }

            // Forces the offset's sign to match the PC's side of UTC. On a PC at UTC-5, a device
            // offset of 300 becomes -300. BaseUtcOffset.Hours truncates, so a local zone of -0:30
            // has Hours 0 and takes the positive branch.
            if (TimeZoneInfo.Local.BaseUtcOffset.Hours < 0)//If local is negative
            {
                if (offset > 0) //But remote unit is positive
                {
                    offset = offset * -1;
                }
            }
            else if (offset < 0)
            {
                offset = offset * -1; //Always go positive for PLUS supported timezones
            }

            // The zone id ends in 'D' when DST is disabled and 'S' when it is enabled, for example
            // "UTC-300D". The DST variant copies the PC's local adjustment rules, so its
            // transitions follow the PC's calendar and not any rule read from the unit.
            if (SamplerBoardConnected)
            {
                if (oPamV3Options.dstEnabled == false)
                    return TimeZoneInfo.CreateCustomTimeZone(
                                    String.Format("UTC{0}{1}", offset, 'D'),
                                    TimeSpan.FromMinutes(offset),
                                    String.Format("Custom Time UTC{0}", offset),
                                    String.Format("Standard Time UTC{0}", offset));
                else
                    return TimeZoneInfo.CreateCustomTimeZone(
                                    String.Format("UTC{0}{1}", offset, 'S'),
                                    TimeSpan.FromMinutes(offset),
                                    String.Format("Custom Time UTC{0}", offset),
                                    String.Format("Standard Time UTC{0}", offset),
                                    String.Format("Daylight Time UTC{0}", offset),
                                    TimeZoneInfo.Local.GetAdjustmentRules()); //Shows the unit being DST even when it doesn't necessarily need to be
            }
            else
            {
                if (oHandsetOptions.dstEnabled == false)
                    return TimeZoneInfo.CreateCustomTimeZone(
                                    String.Format("UTC{0}{1}", offset, 'D'),
                                    TimeSpan.FromMinutes(offset),
                                    String.Format("Custom Time UTC{0}", offset),
                                    String.Format("Standard Time UTC{0}", offset));
                else
                    return TimeZoneInfo.CreateCustomTimeZone(
                                    String.Format("UTC{0}{1}", offset, 'S'),
                                    TimeSpan.FromMinutes(offset),
                                    String.Format("Custom Time UTC{0}", offset),
                                    String.Format("Standard Time UTC{0}", offset),
                                    String.Format("Daylight Time UTC{0}", offset),
                                    TimeZoneInfo.Local.GetAdjustmentRules()); //Shows the unit being DST even when it doesn't necessarily need to be
            }
        }

        /// <summary>
        /// Reports the image counts of the handset and camera through status messages, each only
        /// when that unit is connected, and always returns true.
        /// </summary>
        public override bool ImageInformation(ref cEventlogFileDR oPlusEventLog)
        {
            if (HandsetConnected) DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.FC250_DEVICE_HANDSET_IMAGES) +
                                                 GetHandsetStatus().numImages.ToString(), false);
            if (CameraConnected) DeviceStatusMessage(m_oClientData.LangResource.GetTextC(PlusResource.ResTextClient.FC250_DEVICE_CAMERA_IMAGES) +
                                 m_oDevice.GetCameraStatus(false).numImages.ToString());

            return true;
        }

        /// <summary>
        /// Returns true only when every element of both arrays equals a default-constructed
        /// instance on every public property, compared with Object.Equals. Two empty arrays also
        /// give true, and the first difference found returns false.
        /// </summary>
        bool CheckForEmptyTestTimes(ProgramTestTime[] progTimes, RandomTestTime[] randTimes)
        {
            // Default-constructed instances used as the baseline for the property-by-property
            // comparison.
            ProgramTestTime cBlank = new ProgramTestTime();
            RandomTestTime cBlankr = new RandomTestTime();
            foreach (L250_DLL.Protocol.ProgramTestTime cTime1 in progTimes)
            {
                foreach (PropertyInfo propInfo in cTime1.GetType().GetProperties())
                {
                    var blank = propInfo.GetValue(cBlank, null);
                    var current = propInfo.GetValue(cTime1, null);
                    if (!Object.Equals(blank, current))
                    {
                        return false;
                    }
                }
            }
            foreach (L250_DLL.Protocol.RandomTestTime cTime2 in randTimes)
            {
                foreach (PropertyInfo propInfo in cTime2.GetType().GetProperties())
                {
                    var blank = propInfo.GetValue(cBlankr, null);
                    var current = propInfo.GetValue(cTime2, null);
                    if (!Object.Equals(blank, current))
                    {
                        return false;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Passes straight through to the device library's wireless connection state.
        /// </summary>
        public L250.WirelessConnectionState GetWirelessConnectionState()
        {
            return m_oDevice.GetWirelessConnectionState();
        }

        /// <summary>
        /// Get DST transition times.
        /// </summary>
        /// <returns>DateTime[] start end start end</returns>
        protected DateTime[] getTransitionTimes()
        {
            // If SetDstStartEndDates throws, the exception is logged and this array of four
            // DateTime.MinValue entries is returned instead.
            DateTime[] retVal = new DateTime[4];

            try
            {
                retVal = SetDstStartEndDates();
            }
            catch (Exception ex)
            {
                m_oClientData.LogException(ex);
            }

            return retVal;
        }

        /// <summary>
        /// Computes two consecutive DST periods for the PC's local zone as [start1, end1, start2,
        /// end2]. In the southern hemisphere a DST period spans the new year, so its start is
        /// looked up in one year and its end in the next.
        /// </summary>
        protected DateTime[] SetDstStartEndDates()
        {
            DateTime[] transitions = new DateTime[4];

            try
            {
                TimeZoneInfo tz = TimeZoneInfo.Local;
                WriteLLF("DBG - Current time zone: " + tz.DisplayName, true);
                DateTime now;
                DateTime startStart;
                DateTime endStart;
                DateTime startEnd;
                DateTime endEnd;

                // Branches on the January/July offset comparison rather than on the zone's name.
                if (IsSouthernHemisphere(tz))
                {
                    WriteLLF("DBG - Southern Hemisphere.", true);
                    if (tz.IsDaylightSavingTime(TimeZoneInfo.ConvertTimeFromUtc(DateTime.UtcNow, tz)))
                    {
                        WriteLLF("DBG - Is currently DST.", true);
                        // During southern DST in year Y, the first period starts in Y-1 and ends
                        // in Y, and the second starts in Y and ends in Y+1. Each date comes from
                        // the rule that covers that year.
                        now = new DateTime(DateTime.Now.Year - 1, 6, 1);
                        startStart = GetDstStart(now, tz);
                        now = now.AddYears(1);
                        endStart = GetDstEnd(now, tz);
                        now = new DateTime(DateTime.Now.Year, 6, 1);
                        startEnd = GetDstStart(now, tz);
                        now = now.AddYears(1);
                        endEnd = GetDstEnd(now, tz);
                    }
                    else
                    {
                        WriteLLF("DBG - Not currently DST.", true);
                        // When DST is not active in the south, the first period begins this year
                        // and ends next year. The second period begins next year and ends the
                        // year after.
                        now = new DateTime(DateTime.Now.Year, 6, 1);
                        startStart = GetDstStart(now, tz);
                        now = now.AddYears(1);
                        endStart = GetDstEnd(now, tz);
                        startEnd = GetDstStart(now, tz);
                        now = now.AddYears(1);
                        endEnd = GetDstEnd(now, tz);
                    }
                }
                else
                {
                    WriteLLF("DBG - Northern Hemisphere.", true);
                    // Northern DST starts and ends in the same calendar year, so the first period
                    // is taken from this year and the second from next year.
                    now = new DateTime(DateTime.Now.Year, 1, 1);
                    startStart = GetDstStart(now, tz);
                    endStart = GetDstEnd(now, tz);
                    now = now.AddYears(1);
                    startEnd = GetDstStart(now, tz);
                    endEnd = GetDstEnd(now, tz);
                }

                transitions[0] = startStart;
                transitions[1] = endStart;
                transitions[2] = startEnd;
                transitions[3] = endEnd;
            }
            catch (Exception ex)
            {
                // A failure is shown in a dialog instead of the log. The array is then returned
                // with its default DateTime.MinValue entries, because the entries are only
                // assigned after all four dates have been computed.
                MessageBox.Show(ex.ToString(), "Exception Getting DST Dates");
            }

            return transitions;
        }

        /// <summary>
        /// Picks the first adjustment rule whose DateStart year is at or before asOfTime's year and
        /// whose DateEnd year is at or after it, then resolves that rule's DST start in that year.
        /// </summary>
        private DateTime GetDstStart(DateTime asOfTime, TimeZoneInfo timeZone)
        {
            DateTime retVal = DateTime.MinValue;
            // DateTime.MinValue is 0001-01-01, so adding 1999 years gives the 2000-01-01 fallback
            // returned when no rules exist or none covers the year.
            retVal = retVal.AddYears(1999);

            TimeZoneInfo.AdjustmentRule[] rules = timeZone.GetAdjustmentRules();
            if (rules.Length == 0)
                return retVal;

            int year = asOfTime.Year;
            TimeZoneInfo.AdjustmentRule rule = null;

            foreach (TimeZoneInfo.AdjustmentRule x in rules)
            {
                if (x.DateStart.Year <= year)
                {
                    if (x.DateEnd.Year >= year)
                    {
                        rule = x;
                        break;
                    }
                }
            }

            if (rule == null)
                return retVal;

            return GetAdjustmentDate(rule.DaylightTransitionStart, year);
        }

        /// <summary>
        /// Mirrors GetDstStart but resolves DaylightTransitionEnd, with the same rule selection and
        /// the same 2000-01-01 fallback.
        /// </summary>
        private DateTime GetDstEnd(DateTime asOfTime, TimeZoneInfo timeZone)
        {
            DateTime retVal = DateTime.MinValue;
            retVal = retVal.AddYears(1999);

            TimeZoneInfo.AdjustmentRule[] rules = timeZone.GetAdjustmentRules();

            if (rules.Length == 0)
                return retVal;

            int year = asOfTime.Year;
            TimeZoneInfo.AdjustmentRule rule = null;

            foreach (TimeZoneInfo.AdjustmentRule x in rules)
            {
                if (x.DateStart.Year <= year)
                {
                    if (x.DateEnd.Year >= year)
                    {
                        rule = x;
                        break;
                    }
                }
            }

            if (rule == null)
                return retVal;

            return GetAdjustmentDate(rule.DaylightTransitionEnd, year);
        }

        /// <summary>
        /// The zone counts as southern when its offset on 1 January is ahead of its offset on 1
        /// July. For Sydney, +11 minus +10 is one hour, which is greater than zero, so the result
        /// is true. Zones without DST give zero, so the result is false.
        /// </summary>
        private bool IsSouthernHemisphere(TimeZoneInfo timeZone)
        {
            TimeSpan diff = timeZone.GetUtcOffset(new DateTime(DateTime.Now.Year, 1, 1)) -
                          timeZone.GetUtcOffset(new DateTime(DateTime.Now.Year, 7, 1));

            if (diff.TotalDays > 0)
                return true;

            return false;
        }

        /// <summary>
        /// Resolves a TransitionTime to a concrete date in the given year. Fixed-date rules return
        /// midnight of Month/Day and drop TimeOfDay. Floating rules find the Nth DayOfWeek of the
        /// month, and Week 5 means the last one.
        /// </summary>
        private DateTime GetAdjustmentDate(TimeZoneInfo.TransitionTime transitionTime, int year)
        {
            //If this is a fixed date
            if (transitionTime.IsFixedDateRule == true)
                return new DateTime(year, transitionTime.Month, transitionTime.Day);

            // The current culture's calendar supplies the weekday of the first of the month and
            // the month length.
            Calendar cal = CultureInfo.CurrentCulture.Calendar;
            int startOfWeek = transitionTime.Week * 7 - 6;
            int firstDayOfWeek = (int)cal.GetDayOfWeek(new DateTime(year, transitionTime.Month, 1));
            int changeDate;
            int targetDayOfWeek = (int)transitionTime.DayOfWeek;

            // Worked example, second Sunday of March 2025: startOfWeek is 8, 1 March is a Saturday
            // (6), and the target is Sunday (0). Since 6 > 0, the result is 8 + (7 - 6 + 0) = 9,
            // so the date is 9 March.
            if (firstDayOfWeek <= targetDayOfWeek)
                changeDate = startOfWeek + (targetDayOfWeek - firstDayOfWeek);
            else
                changeDate = startOfWeek + (7 - firstDayOfWeek + targetDayOfWeek);

            //Fix for sixth Friday.
            if (changeDate > cal.GetDaysInMonth(year, transitionTime.Month))
                changeDate -= 7;

            // Worked example, last Sunday of October 2025: Week 5 gives startOfWeek 29 and 1
            // October is a Wednesday (3), so 29 + 4 = 33. That is past 31 days, so 7 is subtracted
            // and the result is 26 October.
            return new DateTime(year, transitionTime.Month, changeDate, transitionTime.TimeOfDay.Hour, transitionTime.TimeOfDay.Minute, transitionTime.TimeOfDay.Second);
        }

        /// <summary>
        /// Sends one status message three ways: the log with an "INFO - " prefix, the debug output,
        /// and OnStatusMessage subscribers with the replace-last-line flag.
        /// </summary>
        void DeviceStatus(string sMessage, bool bReplaceLastLine = false)
        {
            WriteLLF("INFO - " + sMessage, true);
            DebugPrintMessage(sMessage);

            StatusMessageEventArgs sm = new StatusMessageEventArgs();
            sm.sMessage = sMessage;
            sm.bReplaceLastLine = bReplaceLastLine;
            OnStatusMessage(sm);
        }
        public override void DeviceStatusMessage(string sMessage, bool bReplaceLastLine = false)
        {
            DeviceStatus(sMessage, bReplaceLastLine);
        }

        /// <summary>
        /// When no detail is given, the current settings location's TerminalId is appended to the
        /// message. The detail, if not empty, goes to the log as a separate formatted entry.
        /// Subscribers then get the final message, the detail and the serial.
        /// </summary>
        protected override void NotifyDeviceFailure(string msg, string det = null, string serial = null)
        {
            if (det == null)
                msg = msg + " TerminalID: " + m_oClientData.GetSettingsLocationCur().TerminalId.ToString();

            DeviceStatus(msg);
            if (!String.IsNullOrEmpty(det))
                WriteLLF(det);
            OnDeviceFailure(new DeviceFailureArgs(msg, det, serial));
        }
        #region LLF Thread
        /// <summary>
        /// Each pass waits up to 250 ms for the shared LLF mutex and records the owning thread. It
        /// then takes a snapshot of the queue, appends every entry encoded to m_sLogFilePath, and
        /// releases the mutex. Exceptions are swallowed, and the loop sleeps 500 ms between passes.
        /// </summary>
        private void m_oLLFwriterWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            List<LLFEntry> lListBufferedLLFCopy = new List<LLFEntry>();
            bool weAcquiredTheMutex = false;
            while (true)
            {
                try
                {
                    if (m_oClientData.LLFMutex().WaitOne(250))
                    {
                        m_oClientData.LLFMutexOwningThread = Thread.CurrentThread;
                        weAcquiredTheMutex = true;

                        lock (m_oBufferedLLF)
                        {
                            // Copying and clearing under the lock keeps WriteLLF callers blocked
                            // only for the copy, not for the file I/O that follows.
                            lListBufferedLLFCopy = new List<LLFEntry>(m_oBufferedLLF);
                            m_oBufferedLLF.Clear();
                        }

                        using (StreamWriter log = File.AppendText(m_sLogFilePath))
                        {
                            // Setting NewLine to NUL makes each WriteLine end its entry with a
                            // zero character instead of CRLF.
                            log.NewLine = "\x00";
                            foreach (LLFEntry entry in lListBufferedLLFCopy)
                            {
                                if (entry.bFormat)
                                    entry.sMessage = string.Format("{0} - {1} - {2}", m_sLastSerial ?? "0000000", DateTime.Now, entry.sMessage);

                                log.WriteLine(LLFEncode.Encode(entry.sMessage, "LLF_ENCODING_KEY_PLACEHOLDER"));
                                m_oBufferedLLF.Remove(new LLFEntry() { sMessage = entry.sMessage, bFormat = true });
                            }
                        }

                        // Clearing the flag here stops the finally block from releasing the mutex
                        // a second time. The finally block covers the path where writing threw.
                        if (weAcquiredTheMutex)
                        {
                            m_oClientData.LLFMutex().ReleaseMutex();
                            m_oClientData.LLFMutexOwningThread = null;
                            weAcquiredTheMutex = false;
                        }
                    }
                }
                catch (Exception) { }
                finally
                {
                    if (weAcquiredTheMutex)
                    {
                        m_oClientData.LLFMutex().ReleaseMutex();
                        m_oClientData.LLFMutexOwningThread = null;
                        weAcquiredTheMutex = false;
                    }
                }

                // The loop ends when the worker reference has been cleared. On cancellation it
                // ends only once the queue is empty, so entries still queued get written first.
                if (m_oLLFwriterWorker == null)
                {
                    e.Cancel = true;
                    return;
                }
                if (m_oBufferedLLF.Count == 0 && m_oLLFwriterWorker.CancellationPending)
                {
                    e.Cancel = true;
                    return;
                }

                Thread.Sleep(500);
            }
        }

        /// <summary>
        /// Only queues the entry under the lock, so nothing reaches the file until the worker's
        /// next pass. Passing bFormat false keeps the message exactly as given, without the serial
        /// and timestamp prefix.
        /// </summary>
        public void WriteLLF(string sMessage, bool bFormat = true)
        {
            // queue up llfs to be processed by LLFwriter thread
            try
            {
                lock (m_oBufferedLLF)
                {
                    m_oBufferedLLF.Add(new LLFEntry() { sMessage = sMessage, bFormat = bFormat });
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Routes log events raised by the device library into the same queue, always with
        /// formatting on.
        /// </summary>
        private void WriteLLFHandler(object sender, L250.WriteLLFArgs e)
        {
            try
            {
                WriteLLF(e.sMessage);
            }
            catch (Exception) { }
        }
        #endregion

        /// <summary>
        /// Keeps the last seven digits, left-padded with zeros: 1234 gives "0001234" and 123456789
        /// gives "3456789".
        /// </summary>
        private string formatSerial(int serial)
        {
            string sSerDefPad = serial.ToString().PadLeft(7, '0');
            return sSerDefPad.Substring(sSerDefPad.Length - 7);
        }

        /// <summary>
        /// Five-digit revisions are read as having four implied decimals and other lengths as
        /// three. For 11124: full gives "1.1124", minor gives "1.112", and the default truncates
        /// 111.24 to 111 and gives "1.11". For 1110 the default gives "1.11" and the other two give
        /// "1.110".
        /// </summary>
        private string formatFwRevision(int fwRevision, bool displayMinorVersion = false, bool displayFullVersion = false)
        {
            if (displayFullVersion)
            {
                if (fwRevision.ToString().Length == 5)
                    return String.Format("{0:f4}", decimal.Divide(fwRevision, 10000));
                else
                    return String.Format("{0:f3}", decimal.Divide(fwRevision, 1000));
            }
            else if (displayMinorVersion)
            {
                if (fwRevision.ToString().Length == 5) //Converting the integer into a decimal formatted string
                    return String.Format("{0:f3}", decimal.Divide(fwRevision, 10000));
                else
                    return String.Format("{0:f3}", decimal.Divide(fwRevision, 1000));
            }
            else
            {
                if (fwRevision.ToString().Length == 5) //Converting the integer into a decimal formatted string
                    return String.Format("{0:f2}", decimal.Divide(Math.Truncate(decimal.Divide(fwRevision, 100)), 100));
                else
                    return String.Format("{0:f2}", decimal.Divide(Math.Truncate(decimal.Divide(fwRevision, 10)), 100));
            }
        }

        /// <summary>
        /// Finds the first repository item whose unit type is the handset's and whose
        /// DeviceDisplayDescription equals the version's decimal text. It gives FW_VERSOIN_UNKNOWN
        /// when there is no match or no repository.
        /// </summary>
        private eFirmwareRevisionID LookupHandsetFwRevisionID(int fwVersionFromDevice)
        {
            if (m_oFirmwareRepository != null)
            {
                FirmwareRevisionItem handsetFwRevisionItem = m_oFirmwareRepository.FirmwareRevisionItems.Where(x => x.UnitTypeID == (int)HandsetUnitType && x.DeviceDisplayDescription == fwVersionFromDevice.ToString()).FirstOrDefault();
                if (handsetFwRevisionItem != null)
                    return (eFirmwareRevisionID)handsetFwRevisionItem.FirmwareRevisionID;
                else
                    return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN;
            }
            else
                return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN;
        }

        /// <summary>
        /// Same lookup as the handset one, matched against RelayUnitType.
        /// </summary>
        private eFirmwareRevisionID LookupRelayFwRevisionID(int fwRevision)
        {
            if (m_oFirmwareRepository != null)
            {
                FirmwareRevisionItem relayFwRevisionItem = m_oFirmwareRepository.FirmwareRevisionItems.Where(x => x.UnitTypeID == (int)RelayUnitType && x.DeviceDisplayDescription == fwRevision.ToString()).FirstOrDefault();
                if (relayFwRevisionItem != null)
                    return (eFirmwareRevisionID)relayFwRevisionItem.FirmwareRevisionID;
                else
                    return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN;
            }
            else
                return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN;
        }

        /// <summary>
        /// Same lookup, matched against CameraUnitType.
        /// </summary>
        private eFirmwareRevisionID LookupCameraFwRevisionID(int fwRevision)
        {
            if (m_oFirmwareRepository != null)
            {
                FirmwareRevisionItem cameraFwRevisionItem = m_oFirmwareRepository.FirmwareRevisionItems.Where(x => x.UnitTypeID == (int)CameraUnitType && x.DeviceDisplayDescription == fwRevision.ToString()).FirstOrDefault();
                if (cameraFwRevisionItem != null)
                    return (eFirmwareRevisionID)cameraFwRevisionItem.FirmwareRevisionID;
                else
                    return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN;
            }
            else
                return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN;
        }

        /// <summary>
        /// Same lookup, matched against PAMv3SamplerUnitType.
        /// </summary>
        private eFirmwareRevisionID LookupPAMv3SamplerFwRevisionID(int fwRevision)
        {
            if (m_oFirmwareRepository != null)
            {
                FirmwareRevisionItem pamSamplerFwRevisionItem = m_oFirmwareRepository.FirmwareRevisionItems.Where(x => x.UnitTypeID == (int)PAMv3SamplerUnitType && x.DeviceDisplayDescription == fwRevision.ToString()).FirstOrDefault();
                if (pamSamplerFwRevisionItem != null)
                    return (eFirmwareRevisionID)pamSamplerFwRevisionItem.FirmwareRevisionID;
                else
                    return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN;
            }
            else
                return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN;
        }

        /// <summary>
        /// Same lookup, matched against PAMv3ControllerUnitType.
        /// </summary>
        private eFirmwareRevisionID LookupPAMv3ControllerFwRevisionID(int fwRevision)
        {
            if (m_oFirmwareRepository != null)
            {
                FirmwareRevisionItem pamControllerFwRevisionItem = m_oFirmwareRepository.FirmwareRevisionItems.Where(x => x.UnitTypeID == (int)PAMv3ControllerUnitType && x.DeviceDisplayDescription == fwRevision.ToString()).FirstOrDefault();
                if (pamControllerFwRevisionItem != null)
                    return (eFirmwareRevisionID)pamControllerFwRevisionItem.FirmwareRevisionID;
                else
                    return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN;
            }
            else
                return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN;
        }

        /// <summary>
        /// Same lookup, matched against RTUUnitType.
        /// </summary>
        private eFirmwareRevisionID LookupRTUFwRevisionID(int fwRevision)
        {
            if (m_oFirmwareRepository != null)
            {
                FirmwareRevisionItem rtuFwRevisionItem = m_oFirmwareRepository.FirmwareRevisionItems.Where(x => x.UnitTypeID == (int)RTUUnitType && x.DeviceDisplayDescription == fwRevision.ToString()).FirstOrDefault();
                if (rtuFwRevisionItem != null)
                    return (eFirmwareRevisionID)rtuFwRevisionItem.FirmwareRevisionID;
                else
                    return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN;
            }
            else
                return eFirmwareRevisionID.FW_VERSOIN_UNKNOWN;
        }
 
        /// <summary>
        /// Connects with an empty first argument and the VMS flag, then reports whether any of the
        /// five connection flags is set.
        /// </summary>
        public bool Any250DeviceConnected(bool bVMS = false)
        {
            m_oDevice.Connect("", bVMS);
            return HandsetConnected || RelayConnected || CameraConnected || HmbConnected || vmsRelayConnected;
        }

        /// <summary>
        /// Reads the flex field into m_oFlexFieldCache, from the handset when one is connected and
        /// otherwise from the MMU base. It returns true only when JSON was parsed, and leaves a
        /// default FlexField with false on every other path.
        /// </summary>
        public bool RefreshFlexField()
        {
            string responseCasted = "{}";
            if (!HandsetConnected)
            {
                responseCasted = m_oDevice.GetFlexField(L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE);
                if (responseCasted == "" || responseCasted == "{}")
                {
                    // An empty or "{}" reply from the MMU base falls back to the PAMv3 sampler.
                    responseCasted = m_oDevice.GetFlexField(L250_DLL.Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE);
                }
            }
            else
            {
                responseCasted = m_oDevice.GetFlexField(L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE);
            }

            WriteLLF("DBG - Flex field downloaded from device:" + responseCasted);
            if (responseCasted != null && responseCasted != string.Empty)
            {
                string sJSON = responseCasted;
                int indexOut = sJSON.IndexOf('{');
                // Keeps the text from the first '{' up to the first '}' after it, so
                // "{\"a\":1}123" becomes "{\"a\":1}". Without a valid brace pair the result is an
                // empty string.
                int indexIn = indexOut == -1 ? -1 : sJSON.IndexOf('}', indexOut);
                string sSanitizedString = (indexOut != -1 && indexIn != -1 && indexIn > indexOut) ? sJSON.Substring(indexOut, (indexIn - indexOut + 1)) : string.Empty;
                WriteLLF("DBG - Flex field after sanitizing:" + sSanitizedString);
                try
                {
                    m_oFlexFieldCache = JsonConvert.DeserializeObject<Utils.FlexField>(sSanitizedString);
                }
                catch (JsonException)
                {
                    m_oFlexFieldCache = null;
                }
                // A malformed string throws JsonException and an empty string deserializes to
                // null; both end here with a default cache.
                if (m_oFlexFieldCache == null)
                {
                    m_oFlexFieldCache = new Utils.FlexField();
                    return false;
                }
                else
                {
                    //Some sequence of commands leaves unwanted and unnecessary sequence of digits after the closing brace, we need to trim and save it back to a device.
                    if (responseCasted.Length > sSanitizedString.Length)
                        m_oDevice.SetFlexField(ref sSanitizedString, L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE);
                    // When trailing characters were trimmed off, the shorter string was written
                    // back to the handset just before this return.
                    return true;
                }
            }
            else
            {
                WriteLLF("DBG - Default Flex Field returned");
                m_oFlexFieldCache = new Utils.FlexField();
                return false;
            }
        }

        private bool saveFlexField()
        {
            // Serializes the current cache and tries targets in order: the handset when no VMS
            // relay is connected, otherwise the VMS device, then the MMU base. A positive result
            // from SetFlexField counts as success.
            string jsonString = JsonConvert.SerializeObject(m_oFlexFieldCache);            
            WriteLLF("DBG - Writing flex field: " + jsonString);
            //we save flexfield first to a handset then any device and at last any device present, if none of these successful then bail
            if (!vmsRelayConnected && (m_oDevice.SetFlexField(ref jsonString, L250_DLL.Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE) > 0))
                return true;
            else if (vmsRelayConnected && (m_oDevice.SetFlexField(ref jsonString, L250_DLL.Protocol.DeviceType.PRO_VMSM_DEVICE) > 0))
                return true;
            else if (m_oDevice.SetFlexField(ref jsonString, L250_DLL.Protocol.DeviceType.PRO_MMU_BASE_DEVICE) > 0)
            {
                // After a successful MMU base write, true is returned only if a sampler board is
                // connected and also accepts the write; otherwise the method falls through to
                // false.
                if (SamplerBoardConnected && m_oDevice.SetFlexField(ref jsonString, L250_DLL.Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE) > 0)
                    return true;
            }
            return false;
        }
    }
}
