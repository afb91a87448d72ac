/*
 * Seeds rows into the unified schema and checks two things: option values resolved straight from
 * the database, and a full round trip in which a locally opened back end serves the local
 * repository manager. The manager fills a temporary folder with data and then reads it back. Every
 * SQL statement goes through the shared DatabaseFixture. Ids and names come from a random
 * per-instance key, and xUnit builds a new instance for each test, so each test writes its own
 * rows. The round-trip test sets static manager settings, and its finally block closes the hosts
 * and clears those settings.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using Xunit;
using Manager = UnifiedLocalRepository.UnifiedLocalRepositoryManager;

namespace Enterprise.Tests
{
    /// <summary>
    /// 013 on the database, 007 hosted as the back end hosts it, 009's encrypted cache filled through it. The test
    /// project's App.config holds the connection strings UnifiedContext and PlusBaseDb, CryptKey and 009's endpoint.
    /// </summary>
    public class UnifiedRepositoryTests : IClassFixture<DatabaseFixture>
    {
        /// <summary>
        /// Shared by every test in the class through IClassFixture; runs all seeding SQL.
        /// </summary>
        private readonly DatabaseFixture m_oDb;
        /// <summary>
        /// Random.Next excludes its upper bound, so the key is at most 1999999999 and key + 1 still
        /// fits in an int.
        /// </summary>
        private readonly int m_iKey = new Random().Next(100000, 2000000000);

        public UnifiedRepositoryTests(DatabaseFixture oDb) { m_oDb = oDb; }

        /// <summary>
        /// Runs a statement and converts its scalar result to int; used with RETURNING to obtain
        /// generated ids. A null result converts to 0.
        /// </summary>
        private int Id(string sSql, params object[] aValues)
        {
            return Convert.ToInt32(m_oDb.Sql(sSql, aValues));
        }

        /// <summary>A jurisdiction-level default set holding one stored option value, plus a second option left at its default.</summary>
        private int NewSet(string sJur, string sBool, string sScaled)
        {
            // The set id reuses the key, which is also the boolean option's id.
            int iSet = m_iKey;
            m_oDb.Sql("INSERT INTO unified.unitoption (unitoptionid, unitoptionname, deviceoptionname, defaultvalue, unifiedvaluetype) VALUES (@p0, @p1, @p1, '0', 'System.Boolean')", m_iKey, sBool);
            // Default '40' stored as Mult1000 is expected to read back as 40 / 1000 = 0.04.
            m_oDb.Sql("INSERT INTO unified.unitoption (unitoptionid, unitoptionname, deviceoptionname, defaultvalue, unifiedvaluetype, valuetype, unitoptiondbstorageunit) VALUES (@p0, @p1, @p1, '40', 'System.Double', 'int', 'Mult1000')", m_iKey + 1, sScaled);
            m_oDb.Sql("INSERT INTO unified.unitoptionsetting (unitoptionsettingid, jurisdictionid, locationid, defaultsetting) VALUES (@p0, @p1, 0, true)", iSet, sJur);
            // @p0 serves as both set id and option id, so the stored '1' belongs only to the
            // boolean option. The scaled option (key + 1) has no row here and falls back to its
            // default.
            m_oDb.Sql("INSERT INTO unified.unitoptionsetting_unitoption (unitoptionsettingid, unitoptionid, jurisdictionid, value) VALUES (@p0, @p0, @p1, '1')", iSet, sJur);
            return iSet;
        }

        [Fact]
        public void Options_StoredValueOverDefault_ScaledDefaultConverted()
        {
            string sBool = "TestLockout" + m_iKey, sScaled = "TestBrAC" + m_iKey;
            int iSet = NewSet("TJ" + m_iKey, sBool, sScaled);

            // Single throws unless exactly one set comes back for the one id requested.
            var oSet = new UnifiedBusiness.Options().GetUnitOptionSets(new[] { iSet }).UnitOptionSets.Single();

            // The stored '1' overrides the default '0' and is read as true.
            Assert.Equal(true, oSet.UnitOptionSettings[sBool]);
            Assert.Equal(0.04, oSet.UnitOptionSettings[sScaled]);
        }

        [Fact]
        public void RoundTrip_007Serves_009CachesEncrypted_AndReadsBack()
        {
            string sJur = "TJ" + m_iKey, sBool = "TestLockout" + m_iKey;
            int iJurPlus = m_iKey, iLocPlus = m_iKey + 1, iEvent = m_iKey;
            // The repository is later queried by the extended org ids (iJurPlus, iLocPlus), not by
            // the unified ids.
            m_oDb.Sql("INSERT INTO unified.eventlogcodetype (eventlogcodetypeid, description) VALUES (@p0, 'Test event')", iEvent);
            m_oDb.Sql("INSERT INTO unified.jurisdiction (jurisdictionid, companyid, name, onlinerequired, stateregionid, camerarequired) VALUES (@p0, 2, 'Test', true, 7, true)", sJur);
            m_oDb.Sql("INSERT INTO unified.jurisdictionextended (jurisdictionid, orgdatabaseid) VALUES (@p0, @p1)", sJur, iJurPlus.ToString());
            int iLoc = Id("INSERT INTO unified.location (jurisdictionid, name, timezoneadjust, daylightsavingstime) VALUES (@p0, 'Test centre', -5, true) RETURNING locationid", sJur);
            m_oDb.Sql("INSERT INTO unified.locationextended (locationid, orgdatabaseid) VALUES (@p0, @p1)", iLoc, iLocPlus);
            int iSet = NewSet(sJur, sBool, "TestBrAC" + m_iKey);
            // The file name embeds iJurPlus so the firmware assertion can pick out this row.
            int iFw = Id("INSERT INTO firmwarerevision (actualdescription, displaydescription, filename, firmwarebank) VALUES ('1.2', '1.2', @p0, 'A') RETURNING firmwarerevisionid", "fw" + iJurPlus + ".bin");
            m_oDb.Sql("INSERT INTO firmwarerevisionjurisdictionxref (firmwarerevisionid, jurisdictionid, forceupdate, forcerecall) VALUES (@p0, @p1, true, false)", iFw, iJurPlus);
            string sFolder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(sFolder);
            // Port 0 makes the OS choose a free port. The listener is stopped so the host can bind
            // that port.
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            string sBase = "http://127.0.0.1:" + ((IPEndPoint)l.LocalEndpoint).Port + "/";
            l.Stop();

            // Open returns a collection of hosts; each one is closed in finally.
            var aHosts = BackEnd.Unified.UnifiedHost.Open(sBase);
            try
            {
                // Static settings must be set before the Load calls.
                Manager.UnifiedLocalRepositoryRootFolder = sFolder;
                Manager.UnifiedLocalRepositoryWebService = sBase + "PlusMVC/UnifiedLocalRepositoryWebService.svc";
                // Loads base, location, options, then offline data for the jurisdiction. Each call
                // must report success.
                Assert.True(Manager.LoadBase());
                Assert.True(Manager.LoadLocation(iLocPlus));
                Assert.True(UnifiedLocalRepository.Options.LoadOptionsRepository(new[] { iSet }));
                Assert.True(Manager.LoadOfflineRepositoryData(iJurPlus));

                var oFirmware = new UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository();
                Assert.True(Manager.GetFirmwareRevisionsFromRepository(ref oFirmware));
                Assert.True(oFirmware.FirmwareRevisionItems.Single(f => f.FileName == "fw" + iJurPlus + ".bin").ForceUpdate);
                Assert.Equal("Test event", UnifiedLocalRepository.EventLog.EventDescription(iEvent));
                Assert.True(Manager.getOfflineJurisdictionInfoByID(iJurPlus).OnlineRequired);
                Assert.Equal(iSet, UnifiedLocalRepository.Options.GetDefaultUnifiedOptionId(iLocPlus));
                Assert.Equal(true, UnifiedLocalRepository.Options.GetAllOptions(iSet, iLocPlus)[sBool]);
                // The cached base file must not begin with "{", so it is not stored as plain JSON
                // text.
                Assert.False(File.ReadAllText(Path.Combine(sFolder, "UnifiedBaseLocalRepository.json")).TrimStart().StartsWith("{"));
            }
            finally
            {
                foreach (var h in aHosts) h.Close();
                // Clears the static folder so later tests do not use the deleted directory.
                Manager.UnifiedLocalRepositoryRootFolder = null;
                Directory.Delete(sFolder, true);
            }
        }
    }
}
