/*
 * A fee description and payment amount for display, with a display ID.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cFeeForDisplayDR
    {
        public string FeeDescription { get; set; }
        public decimal PaymentAmount { get; set; }
        public int FeeDisplayID { get; set; }
    }
}
