/*
 * Serializable payment line for an invoice report; AddDT is text, TempOrder an int order value.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cRptInvoicePaymentsDR
    {
        public decimal Amt { get; set; }
        public string Description { get; set; }
        public string AddDT { get; set; }
        public string RefNo { get; set; }
        public int TempOrder { get; set; }
    }
}
