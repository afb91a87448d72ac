/*
 * Tests the data-transfer objects without a database. An invoice line is checked through its row
 * and back, and a payment maps its unsaved ids when it becomes a row. Amounts are validated,
 * removal from a detail collection must work while a grid is bound to it, and site-menu links are
 * resolved against a base URL.
 */
using System.Linq;
using PlusDataTransfer;
using Xunit;

namespace Enterprise.Tests
{
    public class PlusDataTransferTests
    {
        [Fact]
        public void InvoiceDetail_TotalsItsLine_AndSavesBackTheRowItCameFrom()
        {
            cInvoiceDetailDR oRow = new cInvoiceDetailDR { InvoiceDetailID = 5, InvoiceID = 9, FeeServiceID = 14, Description = "Monitor", Qty = 3, UnitPrice = 12.5m, Cost = 4m, UnInvoicedID = 77 };
            cInvoiceDetail oItem = new cInvoiceDetail(oRow);
            // The expected 37.5 is Qty times UnitPrice: 3 × 12.5.
            Assert.Equal(37.5m, oItem.LineTotal);

            // A zero quantity is invalid until AllowZeroQuantity is set; the next three lines
            // check it in that order.
            oItem.Qty = 0;
            Assert.False(oItem.IsValid);
            oItem.AllowZeroQuantity = true;
            Assert.True(oItem.IsValid);

            // The save hands the new ID back as the parameter's object value.
            oItem.InvoiceDetailID = 31;
            // Besides the changed ID, fields copied in from the constructor's row, such as
            // FeeServiceID, Cost and UnInvoicedID, must come back unchanged in the row the item
            // builds.
            cInvoiceDetailDR oSaved = oItem.GetInvoiceDetailDR();
            Assert.Equal(31, oSaved.InvoiceDetailID);
            Assert.Equal(14, oSaved.FeeServiceID);
            Assert.Equal(4m, oSaved.Cost);
            Assert.Equal(77, oSaved.UnInvoicedID);
        }

        [Fact]
        public void Payment_UnsavedIdsBecomeMinusOne_AndAZeroAmountIsInvalid()
        {
            cPayment oPayment = new cPayment { PaymentID = null, InvoiceID = System.DBNull.Value, PaymentTypeID = 3, Amt = 0 };
            Assert.False(oPayment.IsValid);
            oPayment.Amt = 25m;
            Assert.True(((cPaymentInt)oPayment).IsValid);

            // A null PaymentID and a DBNull InvoiceID both become -1 in the row.
            cPaymentDR oRow = oPayment.GetPaymentDR();
            Assert.Equal(-1, oRow.PaymentID);
            Assert.Equal(-1, oRow.InvoiceID);
            Assert.Equal(25m, oRow.Amt);

            // Adjustments may be negative; only zero is refused.
            Assert.True(new cAdjustment { Amt = -10m }.IsValid);
            Assert.False(new cAdjustment { Amt = 0m }.IsValid);
        }

        [Fact]
        public void InvoiceDetails_RemovedWhileAGridWithoutColumnsIsBoundToThem()
        {
            // fInvoice binds its detail grid before it makes the grid's columns.
            cInvoiceDetailCollection colDetail = new cInvoiceDetailCollection();
            colDetail.Add(new cInvoiceDetail(new cInvoiceDetailDR { Description = "Monitoring check", Qty = 1, UnitPrice = 45m }));
            colDetail.Add(new cInvoiceDetail(new cInvoiceDetailDR { Description = "Lease (daily)", Qty = 10, UnitPrice = 2.5m }));
            using (System.Windows.Forms.DataGridView dgv = new System.Windows.Forms.DataGridView { AutoGenerateColumns = false, AllowUserToAddRows = false })
            {
                // The grid is bound first and items are removed after. RemoveAll must still report
                // one removed item while a grid with no columns is bound to the collection.
                dgv.DataSource = colDetail;
                Assert.Equal(1, colDetail.RemoveAll(x => x.Description.StartsWith("Lease")));
            }
            Assert.Equal("Monitoring check", colDetail.Single().Description);
        }

        [Fact]
        public void SiteMenu_RelativeLinksGoUnderTheBaseUrl()
        {
            // A leading '~/' is replaced by the base URL, which here ends in a slash. An absolute
            // link comes back unchanged even when the base has no trailing slash.
            Assert.Equal("http://127.0.0.1/plus/Clients/List.aspx", new cSiteMenuDR { NavigateURL = "~/Clients/List.aspx" }.GetNavigationURL("http://127.0.0.1/plus/"));
            Assert.Equal("https://example.org/help", new cSiteMenuDR { NavigateURL = "https://example.org/help" }.GetNavigationURL("http://127.0.0.1/plus"));
        }
    }
}
