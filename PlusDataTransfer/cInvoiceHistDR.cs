/*
 * One entry in an invoice's history: its time and Trans text, invoice number and ID, invoice,
 * credit, refund, debit and payment amounts, a void value, payment type, RefNo and report ID.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cInvoiceHistDR
    {
        public DateTime TransDT { get; set; }
        public string Trans { get; set; }
        public long InvoiceNumber { get; set; }
        public int InvoiceID { get; set; }
        public decimal InvoiceAmt { get; set; }
        public decimal CreditAmt { get; set; }
        public decimal RefundAmt { get; set; }
        public decimal DebitAmt { get; set; }
        /// <summary>
        /// Void is an int here, whereas cInvoiceDR.Void is a bool.
        /// </summary>
        public int Void { get; set; }
        public string PaymentType { get; set; }
        public string RefNo { get; set; }
        public decimal PmtAmt { get; set; }
        public int ReportID { get; set; }
    }
}
