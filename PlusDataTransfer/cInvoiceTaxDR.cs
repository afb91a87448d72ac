/*
 * One tax line on an invoice: its tax region with a decimal rate and amount.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cInvoiceTaxDR
    {
        public int InvoiceTaxID { get; set; }
        public int InvoiceID { get; set; }
        public int TaxRegionID { get; set; }
        public decimal Rate { get; set; }
        public decimal Amt { get; set; }
    }
}
