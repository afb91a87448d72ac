/*
 * Serializable invoice report header: customer and vehicle details, appointment and program text,
 * invoice number, date and amounts, notes, and one more name-and-address block under the sp
 * prefix.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cRptInvoiceDR
    {
        public long custID { get; set; }
        public string Name { get; set; }
        public string Address { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string County { get; set; }
        public string Phone { get; set; }
        public string WorkPhone { get; set; }
        public string WorkExtension { get; set; }
        /// <summary>
        /// dob, like InvoiceDate, ApptTime and the next appointment and service dates, is a string,
        /// so the row holds them as given without parsing.
        /// </summary>
        public string dob { get; set; }
        public string License { get; set; }
        public string cProbationOfficer { get; set; }
        public string cProgramID { get; set; }
        public string cProgType { get; set; }
        public int BrandID { get; set; }
        public int ClientTypeID { get; set; }
        public int LanguageID { get; set; }
        /// <summary>
        /// AcctBal and the invoice amounts are decimal, so money is exact rather than rounded
        /// binary floating point.
        /// </summary>
        public decimal AcctBal { get; set; }
        public string ApptTime { get; set; }
        public string AReason { get; set; }
        public string ATransType { get; set; }
        public string VIN { get; set; }
        public string vLicense { get; set; }
        public string vMake { get; set; }
        public string vModel { get; set; }
        public string vYear { get; set; }
        public string vOdometer { get; set; }
        public string cNextSchedAppt { get; set; }
        public string cNextSvcDt { get; set; }
        public string cSerialNum { get; set; }
        /// <summary>
        /// Grace periods are plain ints with no unit stated in this row.
        /// </summary>
        public int GracePeriodBeforeServ { get; set; }
        public int GracePeriodAfterServ { get; set; }
        public long InvoiceNumber { get; set; }
        public string InvoiceDate { get; set; }
        public decimal InvoiceAmt { get; set; }
        /// <summary>
        /// NonTaxAmt, TaxableAmt and TotalTax are separate values; the row derives none of them
        /// from InvoiceAmt.
        /// </summary>
        public decimal NonTaxAmt { get; set; }
        public decimal TaxableAmt { get; set; }
        public decimal TotalTax { get; set; }
        public string Notes { get; set; }
        /// <summary>
        /// spid keys the sp-prefixed block that follows.
        /// </summary>
        public int spid { get; set; }
        public string spName { get; set; }
        public string spAdd1 { get; set; }
        public string spAdd2 { get; set; }
        public string spCity { get; set; }
        public string spState { get; set; }
        public string spZip { get; set; }
        public string spPhone { get; set; }
        public string spRegistrationID { get; set; }
    }
}
