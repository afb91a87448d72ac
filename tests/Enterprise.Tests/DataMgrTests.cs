/*
 * Tests the data manager classes against a PostgreSQL database on port 5433. DatabaseFixture runs
 * database/start.sh when a connection cannot be opened. Each test seeds its own rows through the
 * fixture's Sql helper, mostly using RETURNING to get the generated ids, then calls a manager and
 * checks what it reads back or the state it leaves in the tables. Each manager gets a cConfigInfo
 * subclass whose base connection string is the fixture's, and the same string as its second
 * argument. Rows are inserted and never deleted, so the tests depend on fresh ids and random
 * codes, not on an empty database.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using Npgsql;
using PlusCommon;
using PlusDataMgr;
using PlusDataTransfer;
using PlusDomain;
using Xunit;

namespace Enterprise.Tests
{
    /// <summary>
    /// Starts the private PostgreSQL cluster (database/start.sh) when it is not up, once for the data manager tests.
    /// </summary>
    public class DatabaseFixture
    {
        public const string ConnectionString = "Host=127.0.0.1;Port=5433;Database=bridevel_plus_base;Username=plus;Password=plus";

        public DatabaseFixture()
        {
            // Opening a connection serves as the liveness check. Any exception, such as a refused
            // connection, leads to starting the cluster.
            try { using (var c = new NpgsqlConnection(ConnectionString)) c.Open(); }
            catch (Exception)
            {
                string sDir = AppDomain.CurrentDomain.BaseDirectory;
                while (!File.Exists(Path.Combine(sDir, "database", "start.sh"))) sDir = Path.GetDirectoryName(sDir);
                var oStart = Process.Start(new ProcessStartInfo("bash", Path.Combine(sDir, "database", "start.sh")) { UseShellExecute = false });
                oStart.WaitForExit();
                // A nonzero exit from the start script fails the fixture, and with it every test
                // class that uses the fixture.
                Assert.Equal(0, oStart.ExitCode);
            }
        }

        /// <summary>Runs one statement with its values as parameters (@p0, @p1, ...) and returns the first column.</summary>
        public object Sql(string sSql, params object[] aValues)
        {
            // Every call opens and disposes its own connection, so each statement runs on its own
            // and commits on its own.
            using (var c = new NpgsqlConnection(ConnectionString))
            {
                c.Open();
                var cmd = new NpgsqlCommand(sSql, c);
                // Values are bound by position as p0, p1 and so on to match @p0 and @p1 in the
                // SQL. A null is sent as DBNull.Value, so it becomes SQL NULL. For example,
                // Sql("... @p0", 5) binds p0 = 5.
                for (int i = 0; i < aValues.Length; i++) cmd.Parameters.AddWithValue("p" + i, aValues[i] ?? DBNull.Value);
                // ExecuteScalar gives the first column of the first row, or null when the
                // statement returns no rows, as a plain INSERT without RETURNING does.
                return cmd.ExecuteScalar();
            }
        }
    }

    public class DataMgrTests : IClassFixture<DatabaseFixture>
    {
        private class TestConfig : cConfigInfo
        {
            /// <summary>
            /// Points the managers' base connection string at the test database.
            /// </summary>
            public TestConfig() { ConnectionStringBase = DatabaseFixture.ConnectionString; }
        }

        private readonly DatabaseFixture m_oDb;
        private readonly cConfigInfo m_oConfig = new TestConfig();
        /// <summary>
        /// Passed as each manager's second argument. One test appends pool options to it.
        /// </summary>
        private const string Jur = DatabaseFixture.ConnectionString;

        public DataMgrTests(DatabaseFixture oDb) { m_oDb = oDb; }

        private long NewClient(int iConvictionStateID = 0)
        {
            // The generated id comes back as a boxed scalar, and Convert.ToInt64 turns it into a
            // long. The conviction state defaults to 0.
            return Convert.ToInt64(m_oDb.Sql("INSERT INTO client (firstname, lastname, convictionstateid) VALUES ('Ann', 'Lee', @p0) RETURNING clientid", iConvictionStateID));
        }

        /// <summary>
        /// Worked numbers: 2 × 50 plus 6.25 tax gives an invoice of 106.25, and a payment of 30
        /// leaves 76.25. Both balance methods must agree, and voiding the invoice must bring the
        /// live balance to 0.
        /// </summary>
        [Fact]
        public void Invoice_SavedReadBack_BalanceIsTaxedChargeLessPayment_VoidClearsIt()
        {
            long lClientID = NewClient();
            var oMgr = new cInvoiceMgr(m_oConfig, Jur);
            var colDetail = new cInvoiceDetailCollection { new cInvoiceDetail { Description = "Monitoring", Qty = 2, UnitPrice = 50m, BasePrice = 50m } };
            var colPayment = new cPaymentCollection { new cPayment(null, "Cash", 1, DateTime.Now, "R1", 30m) };
            var oInvoice = new cInvoiceDR { ClientID = lClientID, InvoiceAmt = 106.25m, TotalTax = 6.25m, InvoiceNumber = 7 };

            int iInvoiceID = oMgr.SaveInvoice(oInvoice, new System.Collections.Generic.List<cInvoiceTaxDR>(), colDetail, colPayment,
                new cAdjustmentCollection(), (WebUserID)1, false);

            Assert.True(iInvoiceID > 0);
            Assert.Equal(2, oMgr.GetInvoiceDetails(iInvoiceID).Single().Qty);
            Assert.Equal(76.25m, oMgr.getClientCurrentBalance(lClientID));
            Assert.Equal(76.25m, oMgr.GetClientBalanceFromInvoiceSnapshot(lClientID));
            oMgr.VoidInvoice(iInvoiceID, "entered twice", (WebUserID)1);
            Assert.True(oMgr.GetInvoice_ByInvoiceID(iInvoiceID).Single().Void);
            Assert.Equal(0m, oMgr.getClientCurrentBalance(lClientID));
        }

        [Fact]
        public void ClientBalanceAndCreditCardPayment_GiveTheirConnectionBack()
        {
            long lClientID = NewClient();
            int iInvoiceID = Convert.ToInt32(m_oDb.Sql("INSERT INTO invoice (clientid, invoiceamt) VALUES (@p0, 20) RETURNING invoiceid", lClientID));
            // With a pool of one connection and a timeout of 2 seconds, any call that kept its
            // connection would make the next call wait and then fail.
            var oMgr = new cInvoiceMgr(m_oConfig, Jur + ";Maximum Pool Size=1;Timeout=2");

            oMgr.SaveCreditCardPayment(new cPayment(null, "Card", 2, DateTime.Now, "C1", 5m), iInvoiceID, (WebUserID)1);
            // An invoice of 20 less a card payment of 5 leaves 15. The balance is read twice, so
            // the second read depends on the first one having returned its connection.
            Assert.Equal(15m, oMgr.getClientCurrentBalance(lClientID));
            Assert.Equal(15m, oMgr.getClientCurrentBalance(lClientID));
        }

        [Fact]
        public void ClientComment_SavedAndListed_ClientChangesAreAudited()
        {
            long lClientID = NewClient();
            var oMgr = new cClientCommentMgr(m_oConfig, Jur);
            int iID = oMgr.SaveClientComment(new cClientComment { ClientID = lClientID, Comments = "Called about the device", ModBy = 1, ModDT = DateTime.Now, IsSticky = true });

            Assert.Equal("Called about the device", oMgr.GetClientComment(iID).Comments);
            Assert.Equal(iID, oMgr.GetClientCommentListClient(lClientID).Single().ClientCommentID);

            // The client is changed with direct SQL, with no manager call. The audit is then
            // expected to list the old last name and then the new one, in that order.
            m_oDb.Sql("UPDATE client SET lastname = 'Lane', modby = 1 WHERE clientid = @p0", lClientID);
            var colAudit = new cClientAuditMgr(m_oConfig, Jur).GetCClientAuditsByClientID(lClientID, 0);
            Assert.Equal(new[] { "Lee", "Lane" }, colAudit.Select(a => a.LastName));
        }

        [Fact]
        public void ReferenceData_CountryStateZipAndEnrollmentCode()
        {
            // "Q" plus four hex digits makes a five-character code that differs between runs. It
            // is used both as the country code and as the zip code, so each lookup matches only
            // this run's rows.
            string sCode = "Q" + Guid.NewGuid().ToString("N").Substring(0, 4);
            int iCountryID = Convert.ToInt32(m_oDb.Sql("INSERT INTO country (description, code) VALUES ('Testland', @p0) RETURNING countryid", sCode));
            // The state is marked countrydefault, which is the row GetDefaultStateForCountry is
            // expected to return.
            m_oDb.Sql("INSERT INTO state (countryid, name, shortname, countrydefault) VALUES (@p0, 'North', 'NO', true)", iCountryID);
            int iRegionID = Convert.ToInt32(m_oDb.Sql("INSERT INTO region (description) VALUES ('County') RETURNING regionid"));
            m_oDb.Sql("INSERT INTO enrollmentcode (enrollmentcode, description, regionid, locationid) VALUES ('E1', 'Court', @p0, 3)", iRegionID);

            Assert.Equal(iCountryID, new cCountryMgr(m_oConfig, Jur).GetCountryByCountryCode(sCode).CountryID);
            Assert.Equal("North", new cStateMgr(m_oConfig, Jur).GetDefaultStateForCountry(iCountryID).Name);
            var oZipMgr = new cZipCodeMgr(m_oConfig, Jur);
            long lZipID = oZipMgr.SaveZipCode(new cZipCode { ZipCode = sCode, City = "Town", CountryID = iCountryID });
            // Passing the same code as both arguments narrows the zip lookup to that one code.
            Assert.Equal(lZipID, oZipMgr.GetZipCodes(sCode, sCode).Single().ZipCodeID);
            Assert.Equal("Court", new cEnrollmentCodeMgr(m_oConfig, Jur).GetEnrollmentCodesForCountyLocation(iRegionID, 3).Single().Description);
        }

        [Fact]
        public void RegionRule_ValueOrDefault_BypassCountsTheCodesUsed()
        {
            int iStateID = Convert.ToInt32(m_oDb.Sql("INSERT INTO region (description, regiontypeid) VALUES ('Teststate', 1) RETURNING regionid"));
            // The rule id is supplied explicitly and computed as max + 1, with 1 used on an empty
            // table. The rule's default value is '5'.
            int iRuleID = Convert.ToInt32(m_oDb.Sql("INSERT INTO regionrule (regionruleid, defaultvalue) SELECT coalesce(max(regionruleid), 0) + 1, '5' FROM regionrule RETURNING regionruleid"));
            var oMgr = new cRegionRuleMgr(m_oConfig, Jur);
            // With no detail row for this region, the rule's default value is returned.
            Assert.Equal("5", oMgr.GetRegionRuleByRegionIDRuleID(iStateID, iRuleID));
            m_oDb.Sql("INSERT INTO regionruledetail (regionruleid, regionid, value) VALUES (@p0, @p1, '9')", iRuleID, iStateID);
            // A detail row for the region overrides the default, so "9" is returned.
            Assert.Equal("9", oMgr.GetRegionRuleByRegionIDRuleID(iStateID, iRuleID));

            long lClientID = NewClient(iStateID);
            // The rule allows 2 codes in 30 days for the region that the client's conviction state
            // points to.
            m_oDb.Sql("INSERT INTO bypassrule (regionid, numallowed, intervaldays, intervaltext) VALUES (@p0, 2, 30, '30 days')", iStateID);
            m_oDb.Sql("INSERT INTO bypasscode (clientid, serialnum) VALUES (@p0, 'S1')", lClientID);
            var oBypass = oMgr.GetByPassCodeEligibility(lClientID, "S1");
            Assert.Equal(1, oBypass.NumUsed);
            // One code used out of 2 allowed is still eligible.
            Assert.True(oBypass.IsAllowed);
            m_oDb.Sql("INSERT INTO bypasscode (clientid, serialnum) VALUES (@p0, 'S1')", lClientID);
            // With a second code, 2 used out of 2 allowed, the client is no longer eligible.
            Assert.False(oMgr.GetByPassCodeEligibility(lClientID, "S1").IsAllowed);
        }

        [Fact]
        public void Reports_ListedForLocationAndForRegions()
        {
            int iLocationID = Convert.ToInt32(m_oDb.Sql("INSERT INTO location (name) VALUES ('Shop') RETURNING locationid"));
            int iReportID = Convert.ToInt32(m_oDb.Sql("INSERT INTO report (rptname, rptfile, filetype, clientsignature) VALUES ('Agreement', 'agr.rpt', 'RPT', true) RETURNING reportid"));
            m_oDb.Sql("INSERT INTO reportxref (reportid, locationid) VALUES (@p0, @p1)", iReportID, iLocationID);
            int iRegionID = Convert.ToInt32(m_oDb.Sql("INSERT INTO region (description) VALUES ('Court') RETURNING regionid"));
            m_oDb.Sql("INSERT INTO reportregionxref (reportid, regionid) VALUES (@p0, @p1)", iReportID, iRegionID);
            var oMgr = new cReportMgr(m_oConfig, Jur);

            Assert.Equal("agr.rpt", oMgr.GetReportsByLocation(iLocationID, 1, 1).Single().RptFile);
            Assert.True(oMgr.GetReportsByRegionsAndService(iRegionID).Single().ClientSignature);
        }

        [Fact]
        public void InventoryRequest_CreatedWithDetails_CancelledForTheClient()
        {
            long lClientID = NewClient();
            var oMgr = new cInventoryMgr(m_oConfig, Jur);
            int iLocationID = Convert.ToInt32(m_oDb.Sql("INSERT INTO location (name) VALUES ('Shop') RETURNING locationid"));
            int iRequestID = oMgr.CreateInventoryRequest(iLocationID, 1, "rush", 1, false, lClientID);
            var dt = new DataTable();
            // The column names and order must match the values in Rows.Add: request id, unit type
            // 4, NB unit type 0, quantity 1, "Handset" and not over-ordered.
            foreach (var c in new[] { "InventoryRequestId", "UnitTypeId", "NBUnitTypeId", "QuantityRequested" }) dt.Columns.Add(c, typeof(int));
            dt.Columns.Add("Description", typeof(string));
            dt.Columns.Add("OverOrdered", typeof(bool));
            dt.Rows.Add(iRequestID, 4, 0, 1, "Handset", false);
            oMgr.BulkInsertToInventoryRequestDetail(dt);

            // count(*) returns a bigint, so the expected value is 1L. A boxed int 1 would not
            // equal a boxed long.
            Assert.Equal(1L, m_oDb.Sql("SELECT count(*) FROM inventoryrequestdetail WHERE inventoryrequestid = @p0", iRequestID));
            Assert.True(oMgr.CancelInventoryRequestByClientID(lClientID, 0));
            // Cancelling the client's requests is expected to leave status 5 on this request, and
            // the column compares as an int.
            Assert.Equal(5, m_oDb.Sql("SELECT invrequeststatusid FROM inventoryrequest WHERE inventoryrequestid = @p0", iRequestID));
        }

        [Fact]
        public void RecurringPaymentCard_SavedThenDeactivated()
        {
            long lClientID = NewClient();
            var oMgr = new cRecurringPaymentCardMgr(m_oConfig, Jur);
            // Status 1 counts as active, since the card appears in the active list. The
            // description is built from the card type and the last four digits.
            int iCardID = oMgr.Save(new cRecurringPaymentCardObj { ClientID = lClientID, CardType = "VISA", CCLastFour = "4242", GateID = "g", SwipeTime = DateTime.Now, CreditCardStatusId = 1 });

            Assert.Equal("VISA ending in 4242", oMgr.GetClientActiveOnFileCards(lClientID).Single().Description);
            var oCard = oMgr.GetRecurringPaymentCard(iCardID);
            oCard.CreditCardStatusId = 3;
            oMgr.UpdateStatus(oCard);
            // Changing the status to 3 takes the card out of the active list.
            Assert.Empty(oMgr.GetClientActiveOnFileCards(lClientID));
        }

        [Fact]
        public void WebUser_SavedReadBack_ResetLinkIsMadeForAnActiveUserOnly()
        {
            var oMgr = new cWebUserMgr(m_oConfig, Jur);
            // A random six-character suffix keeps the user name from clashing with users saved in
            // earlier runs.
            int iUserID = oMgr.Save(new cWebUserDR { UserName = "tech" + Guid.NewGuid().ToString("N").Substring(0, 6), Active = true, TechNumber = "12" });
            Assert.Equal("12", oMgr.GetWebUser(iUserID).TechNumber);

            int iRetUserID = 0;
            string sLink = new cSecurityMgr(m_oConfig, Jur).CreateResetPasswordLink(iUserID, 0, IPAddress.Loopback, ref iRetUserID);
            // For an active user, the link is a GUID string and the user's id is returned through
            // the ref argument.
            Assert.True(Guid.TryParse(sLink, out _));
            Assert.Equal(iUserID, iRetUserID);

            m_oDb.Sql("UPDATE webuser SET active = false WHERE webuserid = @p0", iUserID);
            iRetUserID = 0;
            // Once the user is inactive, no link is made and an empty string is returned.
            Assert.Equal("", new cSecurityMgr(m_oConfig, Jur).CreateResetPasswordLink(iUserID, 0, IPAddress.Loopback, ref iRetUserID));
        }
    
        [Fact]
        public void EventLog_SavedWithItsDetails_ListedInTheVehicleHistory()
        {
            long lVehicleID = Convert.ToInt64(m_oDb.Sql("INSERT INTO vehicle (clientid) VALUES (@p0) RETURNING vehicleid", NewClient()));
            var oMgr = new ALRIREX.cEventLogMgr(m_oConfig, Jur);
            // The event count of 2 matches the two detail rows that are saved with the log.
            int iEventLogID = oMgr.SaveEventLog(new cEventLogDR { VehicleID = lVehicleID, SerialNumber = "A1", ServiceDate = DateTime.Now, EventCount = 2 },
                new System.Collections.Generic.List<cEventLogDetailDR> { new cEventLogDetailDR(), new cEventLogDetailDR() }, (WebUserID)1);

            Assert.Single(oMgr.GetEventLogHistory(lVehicleID, (WebUserID)1));
            // Both detail rows are expected under report type 0.
            Assert.Equal(2, oMgr.GetEventLogDetailByReportType(iEventLogID, (EventLogReportID)0).Count);
        }
    }
}
