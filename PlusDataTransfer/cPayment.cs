using System;

namespace PlusDataTransfer
{
    /// <summary>
    /// One payment row of an invoice as the forms edit it. PaymentID and InvoiceID hold whatever
    /// the caller or the database hands back (-1 or null while unsaved); GetPaymentDR turns them
    /// into the saved row.
    /// </summary>
    [Serializable]
    public class cPayment : cPaymentInt
    {
        public object PaymentID { get; set; }
        public object InvoiceID { get; set; }
        public int PaymentTypeID { get; set; }
        public string Description { get; set; }
        public DateTime? PaymentDT { get; set; }
        public string RefNo { get; set; }
        public decimal? Amt { get; set; }

        public cPayment() { }

        public cPayment(object oPaymentID, string sDescription, int iPaymentTypeID, DateTime dPaymentDT, string sRefNo, decimal dAmt)
        {
            PaymentID = oPaymentID;
            Description = sDescription;
            PaymentTypeID = iPaymentTypeID;
            PaymentDT = dPaymentDT;
            RefNo = sRefNo;
            Amt = dAmt;
        }

        /// <summary>
        /// A payment needs an amount above zero; the forms store 0 when the amount typed is not a
        /// number.
        /// </summary>
        public bool IsValid
        {
            get { return Amt.GetValueOrDefault() > 0; }
        }

        public cPaymentDR GetPaymentDR()
        {
            return new cPaymentDR
            {
                PaymentID = cInvoiceDetail.ToID(PaymentID),
                InvoiceID = cInvoiceDetail.ToID(InvoiceID),
                PaymentTypeID = PaymentTypeID,
                PaymentDT = PaymentDT,
                RefNo = RefNo,
                Amt = Amt
            };
        }
    }
}
