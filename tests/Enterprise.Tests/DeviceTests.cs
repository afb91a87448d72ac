/*
 * Integration tests for the FC250 device handler and its L250 link, run against a TCP device
 * simulator. The collection fixture starts one simulator, points the DEVICE_SIMULATOR variable at
 * its port, writes the app settings the handler reads, and connects one factory-built FC250 that
 * most tests share. Tests that need a unit with other properties start their own simulator, swap
 * the variable before the factory and Connect run, and put it back in a finally block. Several
 * tests reach private generic option mappers or the keep-awake timer method by reflection. Tests
 * check results against the simulator's own handset state, such as its event log.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using DeviceSimulator;
using L250_DLL;
using LSA_DeviceCommon;
using PlusDeviceHandler;
using Xunit;

namespace Enterprise.Tests
{
    /// <summary>The device simulator on a free loopback port, and an FC250 handler from the factory connected to it.</summary>
    public class DeviceSimulatorFixture : IDisposable
    {
        /// <summary>
        /// The shared simulator. Tests read its Handset event log to compare what the handler
        /// downloaded or cleared.
        /// </summary>
        public readonly Simulator Sim;
        /// <summary>
        /// One handler for the whole collection. Options, the clock and event handlers that one
        /// test changes on it remain for the next test, so tests that subscribe detach in finally.
        /// </summary>
        public readonly FC250 Device;
        /// <summary>
        /// A fresh GUID folder in the temp directory, so each fixture instance has its own client
        /// data directory.
        /// </summary>
        public readonly string ClientDir = Path.Combine(Path.GetTempPath(), "devclient_" + Guid.NewGuid().ToString("N"));

        public DeviceSimulatorFixture()
        {
            // Port 0 lets the simulator take a free port, read back as Sim.Port after Start.
            // Serial 250777 and firmware 1115 are what the factory test expects, as "0250777" and
            // 1115. The 0.080f is the reading the calibration test gets back as dBrValue.
            Sim = new Simulator(0, 250777, 1115, false, false, 0.080f);
            Sim.Start();
            // This must be set before the factory call and Connect below, so the handler reaches
            // this simulator's port.
            Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" + Sim.Port);
            // The client data the handler logs through and takes its settings from; event logs are encrypted with CryptKey.
            Configuration oConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
            // Each tuple is a key and the default used when the key is absent. ClientDataDirectory
            // points the handler at the per-fixture folder.
            foreach (var oSetting in new[] { ("ConfigMode", "TEST"), ("CryptKey", "test-key"), ("ClientDataDirectory", ClientDir) })
            {
                // A value already there (another fixture's) is kept; each is written again so the section is saved.
                string sValue = oConfig.AppSettings.Settings[oSetting.Item1]?.Value ?? oSetting.Item2;
                // Removing first leaves exactly one entry for the key, holding sValue.
                oConfig.AppSettings.Settings.Remove(oSetting.Item1);
                oConfig.AppSettings.Settings.Add(oSetting.Item1, sValue);
            }
            // Writes the changes to the test host's exe configuration file.
            oConfig.Save(ConfigurationSaveMode.Modified);
            // Asks the manager to read appSettings from the saved file on the next access.
            ConfigurationManager.RefreshSection("appSettings");
            // A null CryptKey after the refresh means the saved settings were not picked up.
            if (ConfigurationManager.AppSettings["CryptKey"] == null)
            {
                // Mono's RefreshSection reloads nothing once the settings were read: drop its cached configuration.
                object oSystem = typeof(ConfigurationManager).GetField("configSystem", BindingFlags.Static | BindingFlags.NonPublic)?.GetValue(null);
                // Clearing the cached field makes the next settings read load the file again. If
                // either field lookup finds nothing, the ?. chain does nothing.
                oSystem?.GetType().GetField("cfg", BindingFlags.Instance | BindingFlags.NonPublic)?.SetValue(oSystem, null);
            }
            // The factory result is cast to FC250 so FC250 members such as EngineRunType and
            // m_oDevice can be reached.
            Device = (FC250)cDeviceFactory.GetFC250(new PlusClientData.cClientData("1.0"), false);
            // The return value is not checked here. The factory test asserts the connected state
            // instead.
            Device.Connect("", "", false, true, true, false);
        }

        public void Dispose()
        {
            // Disconnect and StopLLFWriter run before Sim.Stop, so the handler closes its link
            // while the simulator is still listening.
            Device.Disconnect();
            Device.StopLLFWriter();
            Sim.Stop();
        }
    }

    /// <summary>
    /// The device tests share one simulator and run alone: the fixture writes the program's app settings and the
    /// DEVICE_SIMULATOR variable, which other tests running at the same time would race with.
    /// </summary>
    [CollectionDefinition("Device simulator", DisableParallelization = true)]
    public class DeviceSimulatorCollection : ICollectionFixture<DeviceSimulatorFixture> { }

    /// <summary>
    /// Joins the collection above. xUnit builds one fixture for it and passes that fixture to the
    /// constructor.
    /// </summary>
    [Collection("Device simulator")]
    public class DeviceTests
    {
        /// <summary>
        /// The shared fixture, stored as passed in.
        /// </summary>
        private readonly DeviceSimulatorFixture m_f;

        public DeviceTests(DeviceSimulatorFixture f)
        {
            m_f = f;
        }

        [Fact]
        public void Frame_carries_sum_checksum_and_a_bad_checksum_is_dropped()
        {
            // Builds a handset status packet by hand, so the frame layout can be checked byte by
            // byte.
            Protocol.GenericPkt status = new Protocol.GenericPkt();
            Protocol.PacketPreamble p = status.pktPreamble;
            p.stx = Protocol.STX;
            // Written little-endian after STX. The first assert sees it as 0x13 then 0xC6.
            p.magicNumber = 0xC613;
            p.pktType = Protocol.PacketType.PRO_PKT_TYPE_HANDSET_STATUS;
            p.sourceDevice = Protocol.DeviceType.PRO_FC250_HANDSET_DEVICE;
            p.sourceSerial = 4242;
            p.destDevice = Protocol.DeviceType.PRO_PC_DEVICE;
            p.fwVersion = 1000;
            p.blockLength = 40;
            // The frame is STX, then the body, then a two-byte checksum, then ETX.
            byte[] good = L250.BuildFrame(status);
            int n = good.Length;
            Assert.Equal(new byte[] { 0x02, 0x13, 0xC6 }, good.Take(3));
            Assert.Equal(Protocol.ETX, good[n - 1]);
            // The checksum is the sum of bytes 1 through n-4, skipping STX, the checksum itself
            // and ETX. The sum is truncated to 16 bits and read from n-3 and n-2.
            Assert.Equal((ushort)good.Skip(1).Take(n - 4).Sum(b => b), BitConverter.ToUInt16(good, n - 3));

            byte[] bad = (byte[])good.Clone();
            // Inverts the checksum's low byte. The bad frame matches the good one everywhere else,
            // so only the checksum check can reject it.
            bad[n - 3] ^= 0xFF;
            // A bare loopback listener on a free port plays the unit, so the exact bytes sent can
            // be controlled.
            TcpListener device = new TcpListener(IPAddress.Loopback, 0);
            device.Start();
            // Saves the fixture's value so the finally block can restore it for the tests that
            // follow.
            string saved = Environment.GetEnvironmentVariable("DEVICE_SIMULATOR");
            Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" + ((IPEndPoint)device.LocalEndpoint).Port);
            L250 link = new L250();
            // Turns link logging off for this short-lived link.
            link.SetLogLevel(L250.LogLevel.OFF);
            try
            {
                Thread answer = new Thread(() =>
                {
                    // The first connection is accepted and closed without reading anything.
                    device.AcceptTcpClient().Close();   // the adapter count probe
                    using (TcpClient c = device.AcceptTcpClient())
                    {
                        // Reading before writing makes the replies arrive only after the link has
                        // spoken first.
                        c.GetStream().Read(new byte[16], 0, 16);   // the PC's wake-up bytes
                        // The bad frame goes first. It should be counted and dropped, and the good
                        // frame after it accepted.
                        c.GetStream().Write(bad, 0, n);
                        c.GetStream().Write(good, 0, n);
                        // Holds the socket open, so the link can finish Connect before this end
                        // closes.
                        Thread.Sleep(4000);
                    }
                });
                answer.Start();
                // Connect is expected to return 1 here.
                Assert.Equal(1, link.Connect(""));
                // 4242 comes only from the good frame's sourceSerial, so the good frame was
                // parsed.
                Assert.Equal(4242, link.handsetInfo.serial);
                // Exactly one checksum error: the bad frame, and nothing else.
                Assert.Equal(1u, link.packetStats.errorCrc);
            }
            finally
            {
                // Disconnect runs before the listener stops, and the variable is restored last
                // whether or not the asserts passed.
                link.Disconnect();
                device.Stop();
                Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", saved);
            }
        }

        [Fact]
        public void Factory_FC250_connects_and_reads_the_handset_serial()
        {
            Assert.True(m_f.Device.HandsetConnected);
            // The serial is shown as seven digits with a leading zero: 250777 becomes "0250777".
            Assert.Equal("0250777", m_f.Device.HandsetSerialNumber);
            Assert.Equal(1115, m_f.Device.HandsetFirmwareVersion);
            // Connect drops the link and opens it again at once on the same L250: the unit is found again.
            Assert.True(m_f.Device.Connect("", "", false, true, true, false));
            // The serial is read again after the reconnect, so a stale or cleared value would fail
            // here.
            Assert.Equal("0250777", m_f.Device.HandsetSerialNumber);
        }

        [Fact]
        public void Options_written_are_read_back_from_the_unit()
        {
            // The setter writes to the unit and the getter reads back. Two different values are
            // set in turn, so a getter that kept one fixed value could not pass both checks.
            m_f.Device.EngineRunType = FC250.eEngineRunType.TACH;
            Assert.Equal(FC250.eEngineRunType.TACH, m_f.Device.EngineRunType);
            m_f.Device.EngineRunType = FC250.eEngineRunType.ALT;
            Assert.Equal(FC250.eEngineRunType.ALT, m_f.Device.EngineRunType);
        }

        [Fact]
        public void Options_download_carries_the_units_dates_and_six_program_tests()
        {
            // Reads the unit's current options, changes two fields, and writes the whole struct
            // back. A result above 0 is taken as success.
            Protocol.HandsetOptions hs = m_f.Device.m_oDevice.GetHandsetOptions();
            // Fields run year, month, day, hour, minute, second. Year 27 reads back as 2027 below.
            hs.dstStartCurrent = new Protocol.DateTime250(27, 3, 14, 2, 0, 0);
            // A default DateTime250 is the unit's unset date.
            hs.immobilizationEndTime = new Protocol.DateTime250();
            Assert.True(m_f.Device.m_oDevice.SetHandsetOptions(ref hs) > 0);
            Protocol.MmuOptions mmu = m_f.Device.m_oDevice.GetPAMV2Options();
            // Only slot 1 is changed. Slot 0 keeps what the unit had, and the test expects it
            // disabled.
            mmu.programTests[1] = new Protocol.ProgramTestTime { hour = 7, minute = 30, window = 15, dayMask = 0x02 };
            Assert.True(m_f.Device.m_oDevice.SetPAMV2Options(ref mmu) > 0);

            // Traced: DateTime250(27, 3, 14, 2, 0, 0) becomes 14 March 2027, 02:00.
            Assert.Equal(new DateTime(2027, 3, 14, 2, 0, 0), m_f.Device.DownloadDeviceOptions().Settings.DstStart);
            var c = m_f.Device.DownloadClientOptions();
            Assert.Equal(new DateTime(2000, 1, 1), c.ImmobileDT);   // unset on the unit: a date the option form's picker takes
            // The client view is expected to hold at least six program test entries.
            Assert.True(c.ProgramTestTimes.Count >= 6);
            Assert.False(c.ProgramTestTimes[0].Enable);
            Assert.True(c.ProgramTestTimes[1].Enable);
            // Hour 7 and minute 30 become the entry's time of day. The window is not checked.
            Assert.Equal(new TimeSpan(7, 30, 0), c.ProgramTestTimes[1].StartTime.TimeOfDay);
            // The day mask comes through unchanged as Days.
            Assert.Equal(0x02, c.ProgramTestTimes[1].Days);
        }

        [Fact]
        public void Options_download_carries_the_units_levels_and_violation_settings()
        {
            Protocol.HandsetOptions hs = m_f.Device.m_oDevice.GetHandsetOptions();
            // Worked: 300 is read back as Warn_Level 0.03, that is 300 / 10000.
            hs.warnLevel = 300;
            hs.maxVioHighBac = 255;
            // A nonzero startup violation count turns the startup violation on, with the same
            // count.
            hs.maxVioStart = 2;
            // Only the day field is set: 4 days of grace, read back as Max_Startup_Grace 4.
            hs.gracePeriodStart = new Protocol.DateTime250(0, 0, 4, 0, 0, 0);
            Assert.True(m_f.Device.m_oDevice.SetHandsetOptions(ref hs) > 0);

            var s = m_f.Device.DownloadDeviceOptions().Settings;
            Assert.Equal(0.03m, s.Warn_Level);
            Assert.False(s.Max_High_Brac_OnOff);   // 255: the unit keeps the violation off
            Assert.True(s.Max_Startup_Violation_OnOff);
            Assert.Equal(2, s.Max_Startup_Violation);
            Assert.Equal(4, s.Max_Startup_Grace);
        }

        [Fact]
        public void Options_upload_to_a_handset_below_1110_writes_the_locations_zone()
        {
            // A separate unit with firmware 1100 and serial 250902, so the upload takes the
            // older-handset path.
            Simulator sim = new Simulator(0, 250902, 1100, false, false, 0.080f);
            sim.Start();
            string saved = Environment.GetEnvironmentVariable("DEVICE_SIMULATOR");
            Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" + sim.Port);
            PlusClientData.cClientData oClientData = new PlusClientData.cClientData("1.0");
            // Must match the folder "902\static\" and the LocationID in the file written next, for
            // the handler to find the zone.
            oClientData.SettingsGeneral.LocationID = (PlusDomain.LocationID)902;
            // The location's TimeZoneAdjust of -6 is what the upload writes. The assert reads back
            // 6, the sign dropped.
            File.WriteAllText(Path.Combine(oClientData.GetOfflinePath("902\\static\\"), "Location.json"),
                Newtonsoft.Json.JsonConvert.SerializeObject(new[] { new PlusDataTransfer.cLocationDR { LocationID = 902, TimeZoneAdjust = -6 } }));
            FC250 unit = (FC250)cDeviceFactory.GetFC250(oClientData, false);
            try
            {
                Assert.True(unit.Connect("", "", false, true, true, false));
                unit.VehicleID = 4711;   // the vehicle the unit is serviced for
                // The upload returns true once the options are written. The unit's options are
                // then read straight from the link.
                Assert.True(unit.UploadDeviceOptions());
                Assert.Equal(6, unit.m_oDevice.GetHandsetOptions().timeZone);   // an older handset holds the hour count alone
            }
            finally
            {
                unit.Disconnect();
                unit.StopLLFWriter();
                sim.Stop();
                Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", saved);
            }
        }

        [Fact]
        public void Options_the_back_end_sends_as_text_write_each_period_as_its_length()
        {
            // As the seed holds them: an 8-hour lockout and a 5-day grace period.
            IDictionary<string, object> options = new Dictionary<string, object> { { "High Brac Lockout Period", "08:00:00" }, { "Max Startup Grace Period", "5.00:00:00" } };
            // Calls the private generic DeviceOptionsFromDictionary on the Device base type, with
            // the shared handler as the instance. It fills a new HandsetOptions from the text
            // values and returns the result boxed.
            Protocol.HandsetOptions hs = (Protocol.HandsetOptions)typeof(PlusDeviceHandler.Device).GetMethod("DeviceOptionsFromDictionary", BindingFlags.Instance | BindingFlags.NonPublic)
                .MakeGenericMethod(typeof(Protocol.HandsetOptions)).Invoke(m_f.Device, new object[] { options, new Protocol.HandsetOptions() });
            // Worked: "08:00:00" parses as 8 hours, so day 0, hour 8, minute 0.
            Assert.Equal(new[] { 0, 8, 0 }, new int[] { hs.highBacLockoutDateSetting.day, hs.highBacLockoutDateSetting.hour, hs.highBacLockoutDateSetting.minute });
            // Worked: "5.00:00:00" is 5 days, so day 5, hour 0, minute 0.
            Assert.Equal(new[] { 5, 0, 0 }, new int[] { hs.gracePeriodStart.day, hs.gracePeriodStart.hour, hs.gracePeriodStart.minute });
        }

        [Fact]
        public void Vms_options_saved_and_loaded_keep_the_hmi_adder_apart_from_the_mso_value()
        {
            // Two different values, 5 and 7, so a mix-up between the two fields would show in the
            // asserts.
            Protocol.VmsConfiguration saved = new Protocol.VmsConfiguration { msoValuesinMph0_9 = 5, hmiAdderValuesinMph0_9 = 7 };
            IDictionary<string, object> options = new Dictionary<string, object>();
            // Writes the struct's fields into the dictionary. The load below fills a fresh struct
            // from that same dictionary.
            typeof(PlusDeviceHandler.Device).GetMethod("DeviceOptionsToDictionary", BindingFlags.Instance | BindingFlags.NonPublic)
                .MakeGenericMethod(typeof(Protocol.VmsConfiguration)).Invoke(m_f.Device, new object[] { saved, options });
            Protocol.VmsConfiguration loaded = (Protocol.VmsConfiguration)typeof(PlusDeviceHandler.Device).GetMethod("DeviceOptionsFromDictionary", BindingFlags.Instance | BindingFlags.NonPublic)
                .MakeGenericMethod(typeof(Protocol.VmsConfiguration)).Invoke(m_f.Device, new object[] { options, new Protocol.VmsConfiguration() });
            Assert.Equal(5, loaded.msoValuesinMph0_9);
            Assert.Equal(7, loaded.hmiAdderValuesinMph0_9);
        }

        [Fact]
        public void Flex_field_of_digits_alone_reads_as_the_default()
        {
            // A value made of digits alone.
            string digits = "123";
            try
            {
                // SetFlexField returns 1 when the unit takes the value.
                Assert.Equal(1, m_f.Device.m_oDevice.SetFlexField(ref digits));
                // False means the handler keeps the default rather than taking the digits.
                Assert.False(m_f.Device.RefreshFlexField());
            }
            finally
            {
                // Clears the field on the shared unit, so later tests do not see the digits.
                m_f.Device.m_oDevice.ZapFlexField();
            }
        }

        [Fact]
        public void Event_log_download_writes_the_units_events()
        {
            // A unique temp file, deleted in finally.
            string file = Path.Combine(Path.GetTempPath(), "devtest_" + Guid.NewGuid().ToString("N") + ".ev2");
            try
            {
                // The path is passed by ref, so finally deletes whatever path the download left in
                // file.
                var result = m_f.Device.DownloadEventLog(PlusDomain.EventLogServiceID.Calibration, false, ref file, false, true, true, false, null, false, false, false);
                Assert.Equal(PlusDeviceHandler.Device.eEventLogDownloadResult.Success, result.result);
                cEventLogSerializable log = cEventLogSerializable.DecryptEventlog(file);
                var expected = m_f.Sim.Handset.EventLog;
                Assert.Equal(expected.Count, log.Events.Count);
                // Event codes are compared in order, so a dropped, added or reordered event fails.
                Assert.Equal(expected.Select(e => (int)e.eventId), log.Events.Select(e => e.EventCode));
                // The log carries the handset serial in the same seven-digit form the handler
                // reports.
                Assert.Equal("0250777", log.HandsetSerialNumber);
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void Keep_awake_leaves_commands_and_event_log_downloads_whole()
        {
            // The keep-awake timer's status reads, fired again and again while commands go and the log comes down.
            MethodInfo keepAwake = typeof(L250).GetMethod("KeepDevicesAwake", BindingFlags.Instance | BindingFlags.NonPublic);
            string file = Path.Combine(Path.GetTempPath(), "devtest_" + Guid.NewGuid().ToString("N") + ".ev2");
            bool downloading = true;
            // Calls the private timer method on the shared L250 every 5 ms, with null sender and
            // arguments. These calls overlap the commands and downloads on the main thread.
            Thread tick = new Thread(() => { while (downloading) { keepAwake.Invoke(m_f.Device.m_oDevice, new object[] { null, null }); Thread.Sleep(5); } });
            tick.Start();
            try
            {
                for (int i = 0; i < 5; i++)
                {
                    // Five rounds, each a tune command followed by a full log download. Each must
                    // still give its normal result while the status reads interleave.
                    Assert.Equal(1, m_f.Device.m_oDevice.HandsetPlayTune(Protocol.HandsetTunes.TUNE_SOUND_OF_SILENCE));
                    Assert.Equal(PlusDeviceHandler.Device.eEventLogDownloadResult.Success, m_f.Device.DownloadEventLog(PlusDomain.EventLogServiceID.Calibration, false, ref file, false, true, true, false, null, false, false, false).result);
                }
            }
            finally
            {
                // Clears the flag, then Join waits for the loop to end before the file is removed
                // and the shared link is used by later tests.
                downloading = false;
                tick.Join();
                File.Delete(file);
            }
        }

        [Fact]
        public void Gps_position_reads_the_same_under_a_comma_decimal_culture()
        {
            // Worked: whole -33 with fraction 12345 should read as -33.12345. Whole 151 with
            // fraction 20931 should read as 151.20931.
            Protocol.GpsData sent = new Protocol.GpsData { latitudeWhole = -33, latitudeFraction = 12345, longitudeWhole = 151, longitudeFraction = 20931 };
            // Serialised before the culture change, so only Parse runs under de-DE.
            byte[] block = sent.ToByteArray();
            int index = 0;
            Protocol.GpsData got = new Protocol.GpsData();
            CultureInfo saved = Thread.CurrentThread.CurrentCulture;
            // de-DE writes a comma as the decimal separator, so a culture-bound number parse would
            // go wrong here.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                got.Parse(ref block, ref index);
            }
            finally
            {
                // Restored in finally, so later tests on this thread keep their culture.
                Thread.CurrentThread.CurrentCulture = saved;
            }
            // Exact equality: the parsed doubles must equal these literals, not just lie near
            // them.
            Assert.Equal(-33.12345, got.latitude);
            Assert.Equal(151.20931, got.longitude);
        }

        [Fact]
        public void Event_parsed_and_written_again_keeps_its_detail_word()
        {
            // Three event types, each with its own detail word. The last has the top bit of its
            // 16-bit word set.
            foreach (var (id, raw) in new[] { (Protocol.Events.EVENT_HS_BRAC, 0x4123), (Protocol.Events.EVENT_HS_CAR_BATTERY_VOLTAGE, 125), (Protocol.Events.EVENT_HS_BREATH_TEMP_DATA, 0x80C8) })
            {
                byte[] block = new Protocol.Event { eventId = id, details = raw, referenceNumber = 7 }.ToByteArray();
                int index = 0;
                Protocol.Event parsed = new Protocol.Event();
                parsed.Parse(ref block, ref index);
                // Byte-for-byte equality: parsing and writing again must not change any byte, the
                // detail word included.
                Assert.Equal(block, parsed.ToByteArray());
            }
        }

        [Fact]
        public void Clock_sync_sets_the_units_clock()
        {
            // Sets the unit's clock far from now, so the sync's effect can be seen.
            Assert.True(m_f.Device.m_oDevice.SetCurrentTime(new DateTime(2030, 1, 2, 3, 4, 5)) > 0);
            Assert.Equal(2030, m_f.Device.DeviceTime.Year);
            Assert.True(m_f.Device.SyncClock());
            // After the sync, the unit's time must be within ten seconds of the PC's local time.
            Assert.InRange((m_f.Device.DeviceTime - DateTime.Now).TotalSeconds, -10, 10);
        }

        [Fact]
        public void Install_check_pulses_the_relay_horn_and_takes_the_technicians_answer()
        {
            // The fourth flag is true here, and the unit reports a relay connected.
            Simulator sim = new Simulator(0, 250888, 1115, true, false, 0.080f);
            sim.Start();
            string saved = Environment.GetEnvironmentVariable("DEVICE_SIMULATOR");
            Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" + sim.Port);
            FC250 unit = (FC250)cDeviceFactory.GetFC250(new PlusClientData.cClientData("1.0"), false);
            try
            {
                Assert.True(unit.Connect("", "", false, true, true, false));
                Assert.True(unit.RelayConnected);
                unit.HornRelay = true;
                Assert.True(unit.HornRelay);   // the relay reports the output its command closed
                var answer = System.Windows.Forms.DialogResult.Yes;
                // The handler reads the captured variable each time it runs, so changing answer
                // later changes the reply the checks get.
                unit.ShowMessageBox += (s, e) => e.DialogResult = answer;
                // With Yes as the answer, this check is expected to pass.
                Assert.True(unit.VerifyInstallation(false, true, false));
                Assert.False(unit.HornRelay);   // the pulse ends with the output open
                answer = System.Windows.Forms.DialogResult.No;
                Assert.False(unit.VerifyInstallation(true, false, false));   // no ignition seen, the engine did not start
            }
            finally
            {
                unit.Disconnect();
                unit.StopLLFWriter();
                sim.Stop();
                Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", saved);
            }
        }

        [Fact]
        public void Mmu_is_found_as_base_and_sampler_and_services_through_the_sampler()
        {
            // The seventh flag is true. The unit then comes up as an MMU, and the sampler and base
            // report different serials.
            Simulator sim = new Simulator(0, 250900, 1115, false, false, 0.080f, true);
            sim.Start();
            string saved = Environment.GetEnvironmentVariable("DEVICE_SIMULATOR");
            Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" + sim.Port);
            FC250 unit = (FC250)cDeviceFactory.GetFC250(new PlusClientData.cClientData("1.0"), false);
            string file = Path.Combine(Path.GetTempPath(), "mmutest_" + Guid.NewGuid().ToString("N") + ".ev2");
            try
            {
                Assert.True(unit.Connect("", "", false, true, true, false));
                Assert.True(unit.IsHmu());
                Assert.False(unit.HandsetConnected);
                Assert.Equal("0250900", unit.HandsetSerialNumber);   // the sampler takes the handset's place
                Assert.Equal("0250903", unit.MMUBaseSerialNumber);
                Assert.Equal("0250900", unit.PAMSerialNumber);
                // The client's vehicle goes into the base's PAMv3 options, which the base hands on to its sampler.
                Assert.True(unit.MMU_WriteClientInfo(new PlusDeviceHandler.Device.MMUServiceArgs { ClientID = 42, VehicleID = 4711, JurisdictionID = 7 }));
                // 4711 is read back from the sampler's PAMv3 options.
                Assert.Equal(4711ul, unit.m_oDevice.GetPAMV3Options(Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE).vehicleId);
                var result = unit.DownloadEventLog(PlusDomain.EventLogServiceID.Calibration, false, ref file, false, true, true, false, null, false, false, false);
                Assert.Equal(PlusDeviceHandler.Device.eEventLogDownloadResult.Success, result.result);
                // The MMU download must carry as many events as the simulator holds.
                Assert.Equal(sim.Handset.EventLog.Count, cEventLogSerializable.DecryptEventlog(file).Events.Count);
                // The MMU's photo step: the base's camera takes the client's picture and the base hands it over.
                Assert.True(unit.TakePicture());
                Assert.NotNull(unit.GetPicture());
                Assert.True(unit.ClearEventLog());
                // The clear reaches the simulator's own log, not just a copy the handler holds.
                Assert.Empty(sim.Handset.EventLog);
                Assert.True(unit.ClearClientInfo());
                // Clearing the client info sets the sampler's vehicle id back to 0.
                Assert.Equal(0ul, unit.m_oDevice.GetPAMV3Options(Protocol.DeviceType.PRO_PAMV3_SAMPLER_DEVICE).vehicleId);
                // A solution of 0.080 matches the simulator's reading, within 0.005.
                var props = new SerDeviceComm.cCalibrationProperties { Solution = 0.080m, Tolerance = 0.005m, DryGasEnable = true };
                Assert.Equal(PlusDeviceHandler.Device.eCalibrationResult.Success, unit.Calibrate(props));
                // The stability test that follows runs on the sampler (it logs its own result), not on the base's status.
                int logged = sim.Handset.EventLog.Count;
                Assert.Equal(PlusDeviceHandler.Device.eCalibrationResult.Success, unit.StabilityTest(props));
                // Exactly one new event, the stability test's own result.
                Assert.Equal(logged + 1, sim.Handset.EventLog.Count);
            }
            finally
            {
                unit.Disconnect();
                unit.StopLLFWriter();
                sim.Stop();
                Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", saved);
                File.Delete(file);
            }
        }

        [Fact]
        public void Wave_file_shorter_than_a_packet_goes_in_one_packet()
        {
            // The fifth flag is true here. The other simulators in this class leave it false.
            Simulator sim = new Simulator(0, 250902, 1115, false, true, 0.080f);
            sim.Start();
            string saved = Environment.GetEnvironmentVariable("DEVICE_SIMULATOR");
            Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" + sim.Port);
            FC250 unit = (FC250)cDeviceFactory.GetFC250(new PlusClientData.cClientData("1.0"), false);
            // The result event is raised on another thread. The blocking collection lets the test
            // wait for it.
            var result = new System.Collections.Concurrent.BlockingCollection<L250.WaveFileUploadResults>();
            unit.m_oDevice.WaveFileUploadResult += (s, e) => result.Add(e.result);
            try
            {
                Assert.True(unit.Connect("", "", false, true, true, false));
                byte[] wave = new byte[100];
                // A return of 1 only means the upload started. Its result arrives later through
                // the event above.
                Assert.Equal(1, unit.m_oDevice.StartWaveFileUpload(ref wave, "SHORT.wav"));
                L250.WaveFileUploadResults got;
                // Waits up to 10 seconds. Timing out fails the test rather than hanging it.
                Assert.True(result.TryTake(out got, 10000));
                Assert.Equal(L250.WaveFileUploadResults.SUCCESS, got);
            }
            finally
            {
                unit.Disconnect();
                unit.StopLLFWriter();
                sim.Stop();
                Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", saved);
            }
        }

        [Fact]
        public void Mmu_base_status_is_read_on_demand()
        {
            Simulator sim = new Simulator(0, 250910, 1115, false, false, 0.080f, true);
            sim.Start();
            string saved = Environment.GetEnvironmentVariable("DEVICE_SIMULATOR");
            Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" + sim.Port);
            FC250 unit = (FC250)cDeviceFactory.GetFC250(new PlusClientData.cClientData("1.0"), false);
            try
            {
                Assert.True(unit.Connect("", "", false, true, true, false));
                // Called right after Connect, the status read must return an object rather than
                // null.
                Assert.NotNull(unit.m_oDevice.GetPamv3ControllerStatus(true, 0));
            }
            finally
            {
                unit.Disconnect();
                unit.StopLLFWriter();
                sim.Stop();
                Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", saved);
            }
        }

        [Fact]
        public void Calibration_passes_within_tolerance_and_fails_outside()
        {
            PlusDeviceHandler.Device.CalibrateResultArgs reported = null;
            // The handler keeps the last result. It is removed in finally, so later runs on the
            // shared device do not write to this local.
            EventHandler<PlusDeviceHandler.Device.CalibrateResultArgs> h = (s, e) => reported = e;
            m_f.Device.CalibrateResult += h;
            try
            {
                var props = new SerDeviceComm.cCalibrationProperties { Solution = 0.080m, Tolerance = 0.005m, DryGasEnable = true };
                Assert.Equal(PlusDeviceHandler.Device.eCalibrationResult.Success, m_f.Device.Calibrate(props));
                // The reported value is the simulator's reading, 0.080.
                Assert.Equal(0.080m, reported.dBrValue);
                Assert.True(reported.IsPass);
                // With DryGasEnable set, the calibration reports the dry blow test type. The
                // stability test below reports the dry stability type.
                Assert.Equal((int)PlusDomain.CalibrationTypeID.CALBLOW_DRY, reported.iTestType);
                // The unit's calibration event carries the reading the event-log report shows.
                string file = Path.Combine(Path.GetTempPath(), "caltest_" + Guid.NewGuid().ToString("N") + ".ev2");
                m_f.Device.DownloadEventLog(PlusDomain.EventLogServiceID.Calibration, false, ref file, false, true, true, false, null, false, false, false);
                // The last calibration event's value is compared to 0.080, to three decimal
                // places.
                Assert.Equal(0.080, cEventLogSerializable.DecryptEventlog(file).Events.Last(e => e.EventCode == (int)Protocol.Events.EVENT_HS_CALIBRATION).EventValue, 3);
                File.Delete(file);
                Assert.Equal(PlusDeviceHandler.Device.eCalibrationResult.Success, m_f.Device.StabilityTest(props));
                Assert.Equal((int)PlusDomain.CalibrationTypeID.STABILITY_DRY, reported.iTestType);

                props.Solution = 0.100m;
                // Worked: the expected 0.100 against the reading 0.080 is a gap of 0.020, beyond
                // the 0.005 tolerance, so the result is Failure.
                Assert.Equal(PlusDeviceHandler.Device.eCalibrationResult.Failure, m_f.Device.Calibrate(props));
                Assert.False(reported.IsPass);
            }
            finally
            {
                m_f.Device.CalibrateResult -= h;
            }
        }

        [Fact]
        public void Calibration_the_unit_fails_is_reported_failed()
        {
            // A simulator whose reading is 0, used to check a calibration the unit itself fails.
            Simulator sim = new Simulator(0, 250901, 1115, false, false, 0f);
            sim.Start();
            string saved = Environment.GetEnvironmentVariable("DEVICE_SIMULATOR");
            Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", "127.0.0.1:" + sim.Port);
            FC250 unit = (FC250)cDeviceFactory.GetFC250(new PlusClientData.cClientData("1.0"), false);
            PlusDeviceHandler.Device.CalibrateResultArgs reported = null;
            unit.CalibrateResult += (s, e) => reported = e;
            try
            {
                Assert.True(unit.Connect("", "", false, true, true, false));
                // No solution given: the reading alone would pass, the unit's failure decides.
                Assert.Equal(PlusDeviceHandler.Device.eCalibrationResult.Failure, unit.Calibrate(new SerDeviceComm.cCalibrationProperties { DryGasEnable = true }));
                // The reported result agrees with the returned Failure.
                Assert.False(reported.IsPass);
            }
            finally
            {
                unit.Disconnect();
                unit.StopLLFWriter();
                sim.Stop();
                Environment.SetEnvironmentVariable("DEVICE_SIMULATOR", saved);
            }
        }
    }
}
