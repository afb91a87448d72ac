/*
 * Runs each jurisdiction's report and invoice classes against the shared PostgreSQL database from
 * DatabaseFixture. Rows are seeded with raw SQL through the fixture's Sql helper. Each test builds
 * a business object from a cJurisdictionInfo and the JurConfig settings, then calls one operation.
 * It checks both what the call returns and the rows it leaves behind. Tests add fresh clients and
 * vehicles and never clear tables, so every query filters by the ids the test itself created.
 */
using System;
using System.Configuration;
using System.IO;
using System.Linq;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;
using Xunit;

namespace Enterprise.Tests
{
    /// <summary>The jurisdiction report families (AZ, SC, NM, MD, FL) against the PostgreSQL cluster.</summary>
    public class JurisdictionReportTests : IClassFixture<DatabaseFixture>
    {
        /// <summary>A program's settings: its config file names the jurisdiction database PlusJurDb.</summary>
        private class JurConfig : cConfigInfo
        {
            /// <summary>
            /// Writes a config file whose one connection string, PlusJurDb, is the fixture's
            /// connection string, then opens it as a mapped exe configuration and stores it in
            /// Config. ConnectionStringBase gets the same string, so both lookups reach one
            /// database. The file sits at a fixed temp path and is rewritten each time a JurConfig
            /// is built.
            /// </summary>
            public JurConfig()
            {
                string sPath = Path.Combine(Path.GetTempPath(), "enterprise-jurtests.config");
                File.WriteAllText(sPath, "<?xml version=\"1.0\"?><configuration><connectionStrings><add name=\"PlusJurDb\" connectionString=\""
                    + DatabaseFixture.ConnectionString + "\" /></connectionStrings></configuration>");
                Config = ConfigurationManager.OpenMappedExeConfiguration(new ExeConfigurationFileMap { ExeConfigFilename = sPath }, ConfigurationUserLevel.None);
                ConnectionStringBase = DatabaseFixture.ConnectionString;
            }
        }

        private readonly DatabaseFixture m_oDb;
        /// <summary>
        /// Built by the field initializer, so every test class instance (xUnit makes one per test)
        /// writes the config file again before its test runs.
        /// </summary>
        private readonly cConfigInfo m_oConfig = new JurConfig();

        /// <summary>
        /// IClassFixture makes xUnit pass the one DatabaseFixture shared by all tests in this
        /// class.
        /// </summary>
        public JurisdictionReportTests(DatabaseFixture oDb) { m_oDb = oDb; }

        private static cJurisdictionInfo Jur(JurisdictionID eJur) { return new cJurisdictionInfo(eJur); }

        /// <summary>
        /// Inserts a client and returns its generated id; Convert.ToInt64 accepts whichever numeric
        /// type Sql hands back for the scalar.
        /// </summary>
        private long NewClient() { return Convert.ToInt64(m_oDb.Sql("INSERT INTO client (firstname, lastname) VALUES ('Ann', 'Lee') RETURNING clientid")); }

        /// <summary>
        /// The VIN is 'VIN' followed by the client id, so vehicles of different clients never share
        /// a VIN.
        /// </summary>
        private long NewVehicle(long lClientID) { return Convert.ToInt64(m_oDb.Sql("INSERT INTO vehicle (clientid, vin) VALUES (@p0, 'VIN' || @p0) RETURNING vehicleid", lClientID)); }

        [Fact]
        public void AZ_ClientList_ShowsReportStatusAndQueuedLogs()
        {
            long lClientID = NewClient();
            int iEventLogID = Convert.ToInt32(m_oDb.Sql("INSERT INTO eventlog (vehicleid) VALUES (@p0) RETURNING eventlogid", NewVehicle(lClientID)));
            // The unapproved azreport row should list as "Not Approved" beside the queued event
            // log's "Queued" entry, two entries in all.
            m_oDb.Sql("INSERT INTO azreport (clientid, approved) VALUES (@p0, false)", lClientID);
            var oAZ = new MELTAVIK.cAZReport(Jur(JurisdictionID.AIAZ), m_oConfig);

            oAZ.QueueAZToReport(iEventLogID);

            var colList = oAZ.GetAZReportListClient(lClientID);
            // Sorting makes the check independent of the list's order; "Not Approved" sorts before
            // "Queued".
            Assert.Equal(new[] { "Not Approved", "Queued" }, colList.ConvertAll(x => x.ReportStatus).OrderBy(x => x));
            Assert.Equal(iEventLogID, colList.Find(x => x.ReportStatus == "Queued").EventLogID);
        }

        [Fact]
        public void SC_ResendOfAnUploadedReport_AddsAReplacingReport()
        {
            long lClientID = NewClient();
            // The seeded report already has an upload time, which marks it as sent.
            int iSent = Convert.ToInt32(m_oDb.Sql("INSERT INTO screport (clientid, vehicleid, uploaddt, serial, dob) VALUES (@p0, @p1, now(), 'S1', '1980-01-01') RETURNING screportid",
                lClientID, NewVehicle(lClientID)));
            var oSC = new RENVIRA.cSCReport(Jur(JurisdictionID.NISC), m_oConfig);
            oSC.LoadSCReport(iSent);

            // Saving a loaded, already uploaded report with these arguments should return no
            // errors and insert a new row; SCReportID then holds that row's id.
            Assert.Empty(oSC.SaveSCReport((WebUserID)1, true, false));

            Assert.NotEqual(iSent, (int)oSC.SCReportID);
            // The new row is unsent and its replaces column names the original, while the original
            // keeps its upload time.
            Assert.Equal(iSent, m_oDb.Sql("SELECT replaces FROM screport WHERE screportid = @p0 AND uploaddt IS NULL", (int)oSC.SCReportID));
            Assert.Equal(1L, m_oDb.Sql("SELECT count(*) FROM screport WHERE screportid = @p0 AND uploaddt IS NOT NULL", iSent));
        }

        [Fact]
        public void WI_ExceptionListReport_DescribesEachErrorOrMarksItUnknown()
        {
            int iReportID = Convert.ToInt32(m_oDb.Sql("INSERT INTO wireport DEFAULT VALUES RETURNING wireportid"));
            // ON CONFLICT DO NOTHING lets the shared code table keep 'T1' from earlier runs
            // without a key error.
            m_oDb.Sql("INSERT INTO wierrorcode (wierrorcode, description) VALUES ('T1', 'Bad VIN') ON CONFLICT DO NOTHING");
            // 'T9' has no row in wierrorcode, so its description is expected to come back as "?".
            m_oDb.Sql("INSERT INTO wierror (wireportid, wierrorcode) VALUES (@p0, 'T1'), (@p0, 'T9')", iReportID);
            var oWI = new JALRARA.cWIReport(Jur(JurisdictionID.NIWI), m_oConfig);

            var colErrors = oWI.GetWIExceptionListReport(iReportID);

            Assert.Equal(new[] { "?", "Bad VIN" }, colErrors.Select(x => x.Description).OrderBy(x => x));
        }

        [Fact]
        public void NM_SavedClient_GetsItsIDAndListsAsPendingUntilSent()
        {
            // NMClientRecordID 0 makes the save an insert; the random DLNum lets Count pick out
            // this client among rows other tests left behind.
            var oNM = new PRITERIX.cNMClient(Jur(JurisdictionID.NM), m_oConfig) { NMClientRecordID = 0, LastName = "Lee", DLNum = "NM" + Guid.NewGuid().ToString("N").Substring(0, 8) };
            // Count lists clients with the given status, passed as an int and cast to
            // NMReportStatusID, and counts those with this DLNum.
            Func<int, int> Count = iStatus => oNM.GetNMClientListSearch((NMReportStatusID)iStatus, 1, 0, new cNMSearchCriteria())
                .FindAll(x => x.DLNum == oNM.DLNum).Count;

            Assert.Empty(oNM.SaveNMClient());

            // After the save the object carries the generated record id.
            int iID = (int)oNM.NMClientRecordID;
            Assert.True(iID > 0);
            Assert.Equal(1, Count((int)ReportStatusID.Pending));
            // Setting datesent directly is what moves the client from the Pending list to the Sent
            // list.
            m_oDb.Sql("UPDATE nmclient SET datesent = now() WHERE nmclientid = @p0", iID);
            Assert.Equal(0, Count((int)ReportStatusID.Pending));
            Assert.Equal(1, Count((int)ReportStatusID.Sent));
        }

        [Fact]
        public void MD_EventFromAFile_SavedAsANewRecordTheOldOnePointsTo()
        {
            // The old event was loaded from file 5, so its mdfileid is set.
            int iOld = Convert.ToInt32(m_oDb.Sql("INSERT INTO mdevent (mdfileid, recordid, clientid, mdeventcode, eventdt, bac) VALUES (5, 1, @p0, '3', now(), 0.05) RETURNING mdeventrecordid", NewClient()));
            var oMD = new MELTEVIK.cMDEvent(Jur(JurisdictionID.NIMD), m_oConfig);
            oMD.LoadMDEvent(iOld);
            oMD.Comment = "corrected";

            // Saving an edited event that came from a file should insert a new record and leave
            // MDEventRecordID pointing at it.
            Assert.Empty(oMD.SaveMDEvent((WebUserID)1));

            int iNew = (int)oMD.MDEventRecordID;
            Assert.NotEqual(iOld, iNew);
            // The old record's newmdeventrecordid points forward; the new record has no mdfileid
            // and carries the comment.
            Assert.Equal(iNew, m_oDb.Sql("SELECT newmdeventrecordid FROM mdevent WHERE mdeventrecordid = @p0", iOld));
            Assert.Equal("corrected", m_oDb.Sql("SELECT comment FROM mdevent WHERE mdeventrecordid = @p0 AND mdfileid IS NULL", iNew));
        }

        [Fact]
        public void FL_LockoutReport_CarriesItsCommentAndTheApprovedCommentGoesToTheClient()
        {
            long lClientID = NewClient();
            long lVehicleID = NewVehicle(lClientID);
            var oFL = new FENNEVIK.cFLReport(Jur(JurisdictionID.FL), m_oConfig);
            // Count filters the queue by this client id as text and by a window from yesterday to
            // tomorrow, so only the report built here is counted; the other filters are empty or
            // DateTime.MinValue.
            Func<DHSMVReportStatusID, int> Count = eStatus => oFL.GetDHSMVQueueList(eStatus, 0, lClientID.ToString(), "", DateTime.MinValue, "", "",
                DateTime.Today.AddDays(-1), DateTime.Today.AddDays(1)).Count;

            // Builds the lockout report for the vehicle with its comment; the next line finds it
            // by vehicleid.
            oFL.BuildLockoutFile(lVehicleID, "Lockout 1", (WebUserID)1);

            int iReportID = Convert.ToInt32(m_oDb.Sql("SELECT dhsmvreportid FROM dhsmvreport WHERE vehicleid = @p0", lVehicleID));
            Assert.Equal("Lockout 1", oFL.GetReportComments(iReportID));
            // A lockout report is expected to be APPROVED at once, never PENDING.
            Assert.Equal(1, Count(DHSMVReportStatusID.APPROVED));
            Assert.Equal(0, Count(DHSMVReportStatusID.PENDING));

            // With the last argument true, the new comment is also expected as a clientcomment row
            // for the client.
            oFL.UpdateDHSMVComment(iReportID, "Lockout 2", (WebUserID)1, true);

            // A fresh object reads the stored report, so the checks cover what was saved; the raw
            // line must still be exactly k_iRecordLength long after the comment is written into
            // it.
            var oFL2 = new FENNEVIK.cFLReport(Jur(JurisdictionID.FL), m_oConfig);
            Assert.Equal("Lockout 2", oFL2.GetReportComments(iReportID));
            Assert.Equal(DHSMVReportDO.k_iRecordLength, oFL2.GetRawReportLine(iReportID).Length);
            Assert.Equal(1L, m_oDb.Sql("SELECT count(*) FROM clientcomment WHERE clientid = @p0 AND comments = 'Lockout 2'", lClientID));
        }

        [Fact]
        public void FL_CommentOnAReportWithoutACommentField_FailsAndIsNeitherApprovedNorSavedToTheClient()
        {
            long lClientID = NewClient();
            // rpttext is only '01', too short to hold a comment field.
            int iReportID = Convert.ToInt32(m_oDb.Sql("INSERT INTO dhsmvreport (clientid, dhsmvreporttypeid, rpttext) VALUES (@p0, 1, '01') RETURNING dhsmvreportid", lClientID));
            var oFL = new FENNEVIK.cFLReport(Jur(JurisdictionID.FL), m_oConfig);

            // The update must throw, and the next checks show it left approved false and wrote no
            // client comment.
            Assert.ThrowsAny<Exception>(() => oFL.UpdateDHSMVComment(iReportID, "Lockout 2", (WebUserID)1, true));

            Assert.Equal(false, m_oDb.Sql("SELECT approved FROM dhsmvreport WHERE dhsmvreportid = @p0", iReportID));
            Assert.Equal(0L, m_oDb.Sql("SELECT count(*) FROM clientcomment WHERE clientid = @p0", lClientID));
        }

        [Fact]
        public void MN_InvoiceSavedTwice_DrawsItsGrantPaymentDownOnce()
        {
            long lClientID = NewClient();
            // The grant itself has nothing left and ended yesterday; only the client's enrollment
            // holds 100.
            int iGrantID = Convert.ToInt32(m_oDb.Sql("INSERT INTO mnhennepincountygrant (grantamountremaining, grantamountperclient, enddate) VALUES (0, 100, now() - interval '1 day') RETURNING hennepincountygrantid"));
            m_oDb.Sql("INSERT INTO mnclientgrantenroll (hennepincountygrantid, clientid, grantamountremaining) VALUES (@p0, @p1, 100)", iGrantID, lClientID);
            var oInvoice = new SELTEZA.cInvoice(Jur(JurisdictionID.MN), m_oConfig) { ClientID = lClientID, InvoiceDate = DateTime.Today };
            oInvoice.DetailItems.Add(new cInvoiceDetail(new cInvoiceDetailDR { Description = "Title", Qty = 1, UnitPrice = 30m, ServiceID = (int)ServiceID.OH_TITLE }));
            // Pays the whole 30 invoice with the grant payment type.
            oInvoice.Payments.Add(new cPayment(-1, SELTEZA.cInvoice.s_sGrantPaymentType, (int)PaymentTypeID.PLUSGRANT, DateTime.Now, "", 30m));

            // Saving twice must draw the grant once: 100 - 30 = 70, not 40.
            Assert.Empty(oInvoice.SaveInvoice((WebUserID)1, false));
            Assert.Empty(oInvoice.SaveInvoice((WebUserID)1, false));

            Assert.Equal(70m, m_oDb.Sql("SELECT grantamountremaining FROM mnclientgrantenroll WHERE clientid = @p0", lClientID));
        }

        [Fact]
        public void MN_GrantWithLessLeftThanItsPerClientAmount_IsNotTaken()
        {
            long lClientID = NewClient();
            // The grant is live but has 50 left against 100 per client, so enrolling must take
            // nothing: the grant stays at 50 and no enrollment row is written.
            int iGrantID = Convert.ToInt32(m_oDb.Sql("INSERT INTO mnhennepincountygrant (grantamountremaining, grantamountperclient, startdate, enddate) VALUES (50, 100, now() - interval '1 day', now() + interval '1 day') RETURNING hennepincountygrantid"));

            new SELTEZA.cClient(Jur(JurisdictionID.MN), m_oConfig).SetGrantEnrollStatus(lClientID, true);

            Assert.Equal(50, m_oDb.Sql("SELECT grantamountremaining FROM mnhennepincountygrant WHERE hennepincountygrantid = @p0", iGrantID));
            Assert.Equal(0L, m_oDb.Sql("SELECT count(*) FROM mnclientgrantenroll WHERE clientid = @p0", lClientID));
        }

        [Fact]
        public void CT_InvoiceThatFailsValidation_SavesNoReport()
        {
            long lClientID = NewClient();
            // Even with a client, a date and ViolationType "A", the save must return errors and
            // write no ctreport row for the client.
            var oInvoice = new SELRILIN.cInvoice(Jur(JurisdictionID.CT), m_oConfig) { ClientID = lClientID,
                JurReportGeneric = new cInvoiceReportRecordGeneric { ClientID = lClientID, ViolationDate = DateTime.Now, ViolationType = "A" } };

            Assert.NotEmpty(oInvoice.SaveInvoice((WebUserID)1, false));

            Assert.Equal(0L, m_oDb.Sql("SELECT count(*) FROM ctreport WHERE clientid = @p0", lClientID));
        }

        [Fact]
        public void AK_InvoiceThatFailsValidation_SavesNoReport()
        {
            long lClientID = NewClient();
            // ViolationType is the client id as text; the row check looks for an akreport whose
            // emailreportid equals that id.
            var oInvoice = new SELLEVEX.cInvoice(Jur(JurisdictionID.AK), m_oConfig) { ClientID = lClientID,
                JurReportGeneric = new cInvoiceReportRecordGeneric { ClientID = lClientID, ViolationDate = DateTime.Now, ViolationType = lClientID.ToString() } };

            Assert.NotEmpty(oInvoice.SaveInvoice((WebUserID)1, false));

            Assert.Equal(0L, m_oDb.Sql("SELECT count(*) FROM akreport WHERE emailreportid = @p0", (int)lClientID));
        }

        [Fact]
        public void Invoice_LoadedByItsID_KeepsTheTaxItWasSavedWith()
        {
            var oInvoice = new PlusBusi.cInvoice(Jur(JurisdictionID.TEST), m_oConfig) { ClientID = NewClient(), InvoiceDate = DateTime.Today };
            // Only the 7.20 line is taxed: 6.25% of 7.20 is 0.45, so the invoice is 7.20 + 40.30 +
            // 0.45 = 47.95.
            oInvoice.DetailItems.Add(new cInvoiceDetail(new cInvoiceDetailDR { Description = "Monitoring", Qty = 1, UnitPrice = 7.20m, Taxed = true }));
            oInvoice.DetailItems.Add(new cInvoiceDetail(new cInvoiceDetailDR { Description = "Lease", Qty = 1, UnitPrice = 40.30m }));
            oInvoice.TaxRates.Add(new cInvoiceTaxDR { TaxRegionID = 25, Rate = 6.25m });
            Assert.Empty(oInvoice.SaveInvoice((WebUserID)1, false));

            // Loads into a new object by id, so the totals are rebuilt from the stored invoice and
            // its tax rate.
            var oLoaded = new PlusBusi.cInvoice(Jur(JurisdictionID.TEST), m_oConfig);
            oLoaded.LoadInvoice(Convert.ToInt32(oInvoice.InvoiceID));
            Assert.Equal(47.95m, oLoaded.InvoiceAmt);
            Assert.Equal(0.45m, oLoaded.TotalTax);
        }
    }
}
