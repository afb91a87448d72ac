/*
 * Tests the jurisdiction factory and the base business classes. cPlusBusiBase.Create picks a
 * subclass from the jurisdiction, and that subclass decides which client fields are required or
 * shown. Invoice totals and VIN checks run in memory. Only the bypass-code test touches the
 * database, through a DatabaseFixture it creates itself.
 */
using System.Collections.Generic;
using System.Linq;
using PlusBusi;
using PlusBusiCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;
using Xunit;

namespace Enterprise.Tests
{
    public class PlusBusiTests
    {
        private static cJurisdictionInfo Jur(JurisdictionID eJur)
        {
            return new cJurisdictionInfo(eJur);
        }

        [Fact]
        public void Factory_GivesEachJurisdictionItsOwnClass()
        {
            // Jurisdictions with their own class get it; TEST, and FL for invoices, get the base
            // type, so a jurisdiction can override some classes and not others.
            Assert.IsType<FENNEVIK.cClient>(cPlusBusiBase.Create<cClient>(Jur(JurisdictionID.FL)));
            Assert.IsType<BELTEVIO.cClient>(cPlusBusiBase.Create<cClient>(Jur(JurisdictionID.AICA)));
            Assert.IsType<SELTEZA.cInvoice>(cPlusBusiBase.Create<cInvoice>(Jur(JurisdictionID.MN)));
            Assert.IsType<MELTEVIK.cVehicle>(cPlusBusiBase.Create<cVehicle>(Jur(JurisdictionID.NIMD)));
            Assert.IsType<cClient>(cPlusBusiBase.Create<cClient>(Jur(JurisdictionID.TEST)));
            Assert.IsType<cInvoice>(cPlusBusiBase.Create<cInvoice>(Jur(JurisdictionID.FL)));
        }

        /// <summary>
        /// Fills the fields every jurisdiction here accepts, loads the jurisdiction's
        /// required-field list and returns the names of the fields that still fail. DLNum and Sex
        /// stay unset, so they appear wherever they are required.
        /// </summary>
        private static List<string> ErrorFields(cClient oClient)
        {
            oClient.FirstName = "Ann";
            oClient.LastName = "Lee";
            oClient.DOB = new System.DateTime(1980, 5, 1);
            oClient.HomeAddr1 = "1 Main St";
            oClient.City = "Town";
            oClient.State = "FL";
            oClient.Zip = "12345";
            oClient.LoadRequiredClientFields();
            return oClient.ValidateClient(new List<string>()).Select(x => x.FieldName).ToList();
        }

        [Fact]
        public void RequiredFields_FollowTheJurisdictionsSubclass()
        {
            // TEST requires DLNum; FL also requires Sex, listed first; AICA requires neither.
            Assert.Equal(new[] { "DLNum" }, ErrorFields(cPlusBusiBase.Create<cClient>(Jur(JurisdictionID.TEST))));
            Assert.Equal(new[] { "Sex", "DLNum" }, ErrorFields(cPlusBusiBase.Create<cClient>(Jur(JurisdictionID.FL))));
            Assert.Empty(ErrorFields(cPlusBusiBase.Create<cClient>(Jur(JurisdictionID.AICA))));
        }

        [Fact]
        public void ShownFields_FollowTheJurisdictionsSubclass()
        {
            cClient oBase = cPlusBusiBase.Create<cClient>(Jur(JurisdictionID.TEST));
            cClient oMN = cPlusBusiBase.Create<cClient>(Jur(JurisdictionID.MN));
            // Shown fields are known only after LoadGetClientFields. MN shows GrantEnroll and the
            // base type does not, while MN still shows base fields such as LastName.
            oBase.LoadGetClientFields();
            oMN.LoadGetClientFields();
            Assert.False(oBase.IsShowField("GrantEnroll"));
            Assert.True(oMN.IsShowField("GrantEnroll"));
            Assert.True(oMN.IsShowField("LastName"));
        }

        [Fact]
        public void InvoiceTotals_FromLinesTaxPaymentsAndAdjustments()
        {
            cInvoice oInvoice = cPlusBusiBase.Create<cInvoice>(Jur(JurisdictionID.TEST));
            oInvoice.DetailItems.Add(new cInvoiceDetail(new cInvoiceDetailDR { Qty = 2, UnitPrice = 40.05m, Taxed = true }));
            oInvoice.DetailItems.Add(new cInvoiceDetail(new cInvoiceDetailDR { Qty = 1, UnitPrice = 50m, Taxed = false }));
            oInvoice.TaxRates.Add(new cInvoiceTaxDR { Rate = 7m });
            // Taxable 2 × 40.05 = 80.10, and 7% of it is 5.607, rounded to 5.61. The invoice is
            // 80.10 + 50 + 5.61 = 135.71; payments and adjustments are totalled apart from it.
            decimal nSeen = 0;
            // nSeen ending at 60 shows PaymentUpdated was raised once TotalPayment already
            // included the payment.
            oInvoice.PaymentUpdated += (s, e) => nSeen = oInvoice.TotalPayment;
            oInvoice.Payments.Add(new cPayment { Amt = 60m });
            // Factor -1 makes the 10 adjustment count as -10.
            oInvoice.Adjustments.Add(new cAdjustment { Amt = 10m, Factor = -1 });
            oInvoice.UpdateTotals();
            Assert.Equal(80.10m, oInvoice.TaxableAmt);
            Assert.Equal(50m, oInvoice.NonTaxAmt);
            Assert.Equal(5.61m, oInvoice.TotalTax);
            Assert.Equal(135.71m, oInvoice.InvoiceAmt);
            Assert.Equal(60m, oInvoice.TotalPayment);
            Assert.Equal(60m, nSeen);
            Assert.Equal(-10m, oInvoice.TotalAdjustment);
        }

        [Fact]
        public void VinFormat_ChecksTheCheckDigitAndGivesTheModelYear()
        {
            string sErr;
            int iYear = -1;
            // A lowercase VIN with a valid check digit, X, comes back uppercased, and iYear
            // receives the model year.
            Assert.Equal("1M8GDM9AXKP042788", cVehicle.Validate_VIN_Format("1m8gdm9axkp042788", ref iYear, out sErr));
            Assert.Equal(2019, iYear);
            iYear = -1;
            // The same VIN with the check digit changed to 1 returns an empty string and fills
            // sErr.
            Assert.Equal("", cVehicle.Validate_VIN_Format("1M8GDM9A1KP042788", ref iYear, out sErr));
            Assert.NotEmpty(sErr);
        }

        [Fact]
        public void BypassCode_IsRecordedWithTheClientsName_OnTheVehicleTheUnitIsInstalledOnOrWithoutOne()
        {
            var oDb = new DatabaseFixture();
            long lClientID = System.Convert.ToInt64(oDb.Sql("INSERT INTO client (firstname, lastname) VALUES ('Ann', 'Lee') RETURNING clientid"));
            long lVehicleID = System.Convert.ToInt64(oDb.Sql("INSERT INTO vehicle (clientid) VALUES (@p0) RETURNING vehicleid", lClientID));
            // Unit "I"+client id is installed on the vehicle; serial "N"+client id has no unit row
            // at all.
            int iUnitID = System.Convert.ToInt32(oDb.Sql("INSERT INTO unit (serial) VALUES (@p0) RETURNING unitid", "I" + lClientID));
            oDb.Sql("INSERT INTO install (vehicleid, unitid) VALUES (@p0, @p1)", lVehicleID, iUnitID);
            foreach (string sSerial in new[] { "I" + lClientID, "N" + lClientID })
            {
                cBypass oBypass = cPlusBusiBase.Create<cBypass>(Jur(JurisdictionID.TEST));
                oBypass.ClientID = lClientID; oBypass.Serial = sSerial; oBypass.CodeType = (int)BypassCodeTypeID.OverrideCode; oBypass.UserID = (WebUserID)1;
                // Each save should write an eventlog row under its serial that carries the
                // client's last name.
                oBypass.SaveBypassCode("123456", System.DateTime.Now);
            }
            // The installed serial's row carries the vehicle id; the other has a null vehicleid,
            // shown here as '-'.
            Assert.Equal("Lee " + lVehicleID, oDb.Sql("SELECT client_lname || ' ' || vehicleid FROM eventlog WHERE serialnumber = @p0", "I" + lClientID));
            Assert.Equal("Lee -", oDb.Sql("SELECT client_lname || ' ' || coalesce(vehicleid::text, '-') FROM eventlog WHERE serialnumber = @p0", "N" + lClientID));
        }
    }
}
