/*
 * Starts a back-end process on a free loopback port, rewrites the client executable's appSettings
 * to point at it, and then exercises cClientData against it: online and offline logins, static
 * data and snapshot downloads, the unified firmware repository and a card-on-file charge. xUnit
 * builds BackEndFixture once for the test class. Its constructor must finish saving the
 * configuration and dropping the cached copy before any cClientData is created, because the client
 * takes its addresses from that configuration. Dispose kills the back end.
 */
using System;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using PlusClientData;
using PlusDomain;
using Xunit;

namespace Enterprise.Tests
{
    /// <summary>Starts stubs/BackEnd on a free loopback port and points the client's settings at it.</summary>
    public class BackEndFixture : IDisposable
    {
        private readonly Process m_oProcess;
        /// <summary>
        /// Each fixture instance gets a new folder name from a Guid in "N" format (32 hex digits,
        /// no hyphens), so data from earlier runs is never reused.
        /// </summary>
        public string DataDir { get; } = Path.Combine(Path.GetTempPath(), "backend_" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// This folder only reaches ClientDataDirectory when that setting has no value yet, because
        /// the setting is marked as shared below.
        /// </summary>
        public string ClientDir { get; } = Path.Combine(Path.GetTempPath(), "client_" + Guid.NewGuid().ToString("N"));

        public BackEndFixture()
        {
            // Binding port 0 makes the OS pick a free port. The listener is stopped straight away
            // so that the back end can bind the same port.
            var oPort = new TcpListener(IPAddress.Loopback, 0);
            oPort.Start();
            int iPort = ((IPEndPoint)oPort.LocalEndpoint).Port;
            oPort.Stop();
            // Standard output is redirected so that the back end's first line can be read as a
            // readiness signal.
            m_oProcess = Process.Start(new ProcessStartInfo("mono", $"BackEnd.exe --port {iPort} --data \"{DataDir}\"")
            {
                WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, UseShellExecute = false, RedirectStandardOutput = true,
            });
            // ReadLine blocks until the back end prints its first line, so no request is sent
            // before it reports that it is listening.
            Assert.StartsWith("BackEnd listening", m_oProcess.StandardOutput.ReadLine());

            string sBase = $"http://127.0.0.1:{iPort}/";
            // Each IOException is caught while iTry is 0 to 4, with a wait of 200 ms. On the sixth
            // attempt the filter is false and the exception propagates, so there are at most six
            // tries.
            for (int iTry = 0; ; iTry++)
            {
                try
                {
                    // Settings other fixtures share (mode, key, folder) keep a value already there; the addresses are this back end's.
                    Configuration oConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
                    foreach (var oSetting in new[] { ("ConfigMode", "TEST", true), ("CryptKey", "test-key", true), ("ClientDataDirectory", ClientDir, true),
                        ("WebServicesURL", sBase + "LSWebService.svc", false), ("Plus2WebServicesURL", sBase + "Plus2/LSA_Service.asmx", false), ("FileTransferURL", sBase + "files", false), ("TaldeToTransURL", sBase, false) })
                    {
                        // Item3 marks a shared setting. For ("CryptKey", "test-key", true), an
                        // existing CryptKey value is kept and "test-key" is used only when there
                        // is none. The address entries have Item3 false, so they always get this
                        // back end's URLs.
                        string sValue = (oSetting.Item3 ? oConfig.AppSettings.Settings[oSetting.Item1]?.Value : null) ?? oSetting.Item2;
                        // Removing the key first makes the following Add write a single entry for
                        // it.
                        oConfig.AppSettings.Settings.Remove(oSetting.Item1);
                        oConfig.AppSettings.Settings.Add(oSetting.Item1, sValue);
                    }
                    oConfig.Save(ConfigurationSaveMode.Modified);
                    // A successful save leaves the retry loop.
                    break;
                }
                catch (IOException) when (iTry < 5)
                {
                    Thread.Sleep(200); // another fixture is saving the same file
                }
            }
            ConfigurationManager.RefreshSection("appSettings");
            // Mono's RefreshSection reloads nothing once the settings were read: drop its cached configuration.
            object oSystem = typeof(ConfigurationManager).GetField("configSystem", BindingFlags.Static | BindingFlags.NonPublic)?.GetValue(null);
            // Each reflection lookup is null-conditional, so if a field is not found nothing is
            // cleared and no exception is thrown.
            oSystem?.GetType().GetField("cfg", BindingFlags.Instance | BindingFlags.NonPublic)?.SetValue(oSystem, null);
        }

        /// <summary>A client logged in as the seeded technician.</summary>
        public cClientData LoggedInClient()
        {
            var oClientData = new cClientData("1.0");
            // Login's result is passed to SetLogin, and the test requires SetLogin to return null
            // for the seeded technician.
            Assert.Null(oClientData.SetLogin(oClientData.Login("tech", "tech123")));
            return oClientData;
        }

        public void Dispose()
        {
            m_oProcess.Kill();
        }
    }

    /// <summary>
    /// The DatabaseFixture is requested only so that the database is started; the constructor does
    /// not keep it.
    /// </summary>
    public class ClientDataTests : IClassFixture<BackEndFixture>, IClassFixture<DatabaseFixture>
    {
        private const LocationID k_Location = LocationID.NEMA_Attleboro;
        private readonly BackEndFixture m_oBackEnd;

        public ClientDataTests(BackEndFixture oBackEnd, DatabaseFixture oDatabase)
        {
            m_oBackEnd = oBackEnd;
        }

        [Fact]
        public void Login_OfflineTakesEachUsersLastOnlineLogin()
        {
            var oClientData = new cClientData("1.0");
            // Both users first log in online on one client. The offline client below can only
            // succeed if these logins left data behind for it.
            Assert.NotNull(oClientData.Login("tech", "tech123"));
            Assert.NotNull(oClientData.Login("admin", "admin123"));

            var oOffline = new cClientData("1.0");
            oOffline.m_oAppConfig.Config.AppSettings.Settings[cClientData.k_Cfg_WebServicesURL].Value = "http://127.0.0.1:1/LSWebService.svc"; // the back end is gone
            // Each user must still log in under their own name after the web service address is
            // broken.
            Assert.Equal("tech", oOffline.Login("tech", "tech123")?.UserName);
            Assert.Equal("admin", oOffline.Login("admin", "admin123")?.UserName);
            Assert.False(oOffline.IsOnline());
        }

        [Fact]
        public void StaticData_IsDownloadedAndReadBack()
        {
            cClientData oClientData = m_oBackEnd.LoggedInClient();
            oClientData.GetDataStatic().UpdateStaticData(k_Location, true);
            // The FeeIDs are sorted before the comparison, so only the set 1 to 33 is checked, not
            // the order in which they are returned.
            Assert.Equal(Enumerable.Range(1, 33), oClientData.GetDataStatic().GetFeeList(k_Location).Select(x => x.FeeID).OrderBy(x => x));
            Assert.Equal(1, (int)oClientData.GetDataStatic().GetEventLogServiceXREF(ServiceID.Monitoring));
            Assert.Equal(JurisdictionID.FL, oClientData.GetJurisdictionID());
        }

        [Fact]
        public void Snapshot_IsWrittenAndReadBackOffline()
        {
            cClientData oClientData = m_oBackEnd.LoggedInClient();
            oClientData.GetDataLocation(k_Location).UpdateSnapshot();
            Assert.Equal(20, oClientData.GetVehicleLocal(500102).ConvictionStateID);

            var oOffline = new cClientData("1.0");
            // With the online state off, the reads below have to be answered from what
            // UpdateSnapshot stored locally, not from the back end.
            oOffline.SetOnlineStateOff();
            var colVehicles = oOffline.GetDataLocation(k_Location).GetSnapshotsForClient(5001);
            Assert.Equal(new long[] { 500101, 500102 }, colVehicles.Select(x => x.VehicleID).OrderBy(x => x));
            Assert.Equal("0250130", colVehicles.Single(x => x.VehicleID == 500101).Serial);
        }

        [Fact]
        public void UnifiedBase_BringsTheJurisdictionsFirmwareRepository()
        {
            cClientData oClientData = m_oBackEnd.LoggedInClient();
            // The JSON file is deleted first, so a successful read afterwards shows that
            // UpdateUnifiedBase wrote it, rather than a file left over from an earlier run.
            File.Delete(Path.Combine(UnifiedLocalRepository.UnifiedLocalRepositoryManager.UnifiedLocalRepositoryRootFolder, "FirmwareRevisions.json"));
            oClientData.GetDataStatic().UpdateUnifiedBase();

            UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository oRepository = null;
            Assert.True(UnifiedLocalRepository.UnifiedLocalRepositoryManager.GetFirmwareRevisionsFromRepository(ref oRepository));
            Assert.Equal((int)JurisdictionID.FL, oRepository.JurisdictionID);
        }

        [Fact]
        public void CardOnFileCharge_IsAnsweredUnpaid()
        {
            // This call needs no logged-in client. The back end is expected to answer this charge
            // with "DECLINED".
            var oReply = new PlusBusi.cServiceCheck().ProcessTaldeToPayment(5001, 25m, 1, 101, "PlusClient");
            Assert.Equal("DECLINED", oReply.response);
        }
    }
}
