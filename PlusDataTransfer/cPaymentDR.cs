/*
 * Saved payment row filled by cPayment.GetPaymentDR, which turns the object IDs into ints;
 * PaymentDT and Amt stay nullable.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cPaymentDR
    {
        public int PaymentID { get; set; }
        public int InvoiceID { get; set; }
        public int PaymentTypeID { get; set; }
        public DateTime? PaymentDT { get; set; }
        public string RefNo { get; set; }
        public decimal? Amt { get; set; }
    }
}
