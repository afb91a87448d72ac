/*
 * Tests cInvoice's paid-day, next-service and recurring-payment logic in memory, with no database.
 * Each test starts from an invoice dated on one fixed day and usually adds daily monitoring lines.
 * It then calls one update or validation method and checks the resulting days, dates, lines or
 * errors.
 */
using System;
using System.Collections.Generic;
using PlusBusi;
using PlusDataTransfer;
using PlusDomain;
using Xunit;

namespace Enterprise.Tests
{
    public class PlusBusiClientTests
    {
        /// <summary>
        /// The fixed day from which every expected date is counted.
        /// </summary>
        private static readonly DateTime k_dtDay = new DateTime(2026, 3, 1);

        private static cInvoice Invoice()
        {
            return new cInvoice { InvoiceDate = k_dtDay, BeginPaidToDT = k_dtDay };
        }

        private static cInvoiceDetail DailyMonitoring(short iDays)
        {
            // One monitoring line of iDays days at 3 a day.
            return new cInvoiceDetail { ServiceID = (int)ServiceID.Monitoring, Qty = iDays, UnitPrice = 3m };
        }

        [Fact]
        public void NextServiceDate_IsWhereThePaidDaysEnd_ButTheIntervalEndForACardClient()
        {
            // A 30-day monitoring interval, with a stored next service five days after the fixed
            // day.
            cOfflineSnapshotDR oSnapshot = new cOfflineSnapshotDR { MonIntvl = 30, MonIntvlUnit = "d", NextServiceDate = k_dtDay.AddDays(5) };
            cInvoice oInvoice = Invoice();
            oInvoice.DetailItems.Add(DailyMonitoring(10));

            // Ten paid days put PaidToDT and NextServiceDate ten days after the fixed day, and the
            // returned text states that date in the M/d/yyyy format passed in.
            string sText = oInvoice.UpdateNextServiceDate(oSnapshot, false, true, true, "M/d/yyyy");
            Assert.Equal(10, oInvoice.DaysPaid);
            Assert.Equal(k_dtDay.AddDays(10), oInvoice.PaidToDT);
            Assert.Equal(k_dtDay.AddDays(10), oInvoice.NextServiceDate);
            Assert.Contains("paid through 3/11/2026", sText);

            // With the second argument true, which the test name ties to a card client, the next
            // service becomes the interval end, 30 days on.
            oInvoice.UpdateNextServiceDate(oSnapshot, true, true, true, "M/d/yyyy");
            Assert.Equal(k_dtDay.AddDays(30), oInvoice.NextServiceDate);

            // With the third argument false, the snapshot's own next service, five days on, is
            // kept.
            oInvoice.UpdateNextServiceDate(oSnapshot, false, false, true, "M/d/yyyy");
            Assert.Equal(k_dtDay.AddDays(5), oInvoice.NextServiceDate);
        }

        [Fact]
        public void MonitorDaysByCash_BuysWholeDaysAtTheTaxedDailyFee()
        {
            cInvoice oInvoice = Invoice();
            oInvoice.TaxRates.Add(new cInvoiceTaxDR { Rate = 10m });
            // A taxable daily fee of 3 at 10% tax costs 3.30 a day.
            oInvoice.OfflineFeeList = new List<cFeeListLocClientDR> { new cFeeListLocClientDR { FeeID = 7, ServiceID = (int)ServiceID.Monitoring, Price = 3m, Taxable = true } };

            // 50 / 3.30 = 15.15, so 15 whole days go on one line of quantity 15, and the invoice
            // comes to 15 × 3.30 = 49.50.
            oInvoice.UpdateMonitorDaysByCash(50m);

            Assert.Equal(15, oInvoice.DaysPaid);
            Assert.Equal((short)15, Assert.Single(oInvoice.DetailItems).Qty);
            Assert.Equal(49.50m, oInvoice.InvoiceAmt);
        }

        [Fact]
        public void ValidateInvoice_WantsMinServiceDaysToTheNextService_ExceptForErrorLogs()
        {
            cInvoice oInvoice = Invoice();
            oInvoice.ClientID = 5L;
            oInvoice.MinServiceDays = 7;
            // A next service 3 days away against a 7-day minimum gives one error, on
            // NextServiceDate; an ErrorLog service clears it.
            oInvoice.NextServiceDate = k_dtDay.AddDays(3);

            Assert.Equal("NextServiceDate", Assert.Single(oInvoice.ValidateInvoice()).FieldName);
            oInvoice.EventLogServiceID = (int)EventLogServiceID.ErrorLog;
            Assert.Empty(oInvoice.ValidateInvoice());
        }

        [Fact]
        public void RecurringPaymentsOffline_DropDailyMonitoringOnlyWhileTheCardIsCurrent()
        {
            cInvoice oInvoice = Invoice();
            oInvoice.DetailItems.Add(DailyMonitoring(10));

            // With the date five days back the monitoring line stays; with it two days back, same
            // other arguments, the line is dropped.
            oInvoice.UpdateDetailsForRecurringPayments(true, k_dtDay.AddDays(-5), 3, false);
            Assert.Single(oInvoice.DetailItems);
            oInvoice.UpdateDetailsForRecurringPayments(true, k_dtDay.AddDays(-2), 3, false);
            Assert.Empty(oInvoice.DetailItems);
        }
    }
}
