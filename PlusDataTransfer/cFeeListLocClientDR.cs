/*
 * A fee row: its group and service, description, quantity, price and cost, flags for tax,
 * scheduling and admin-only use, a duration and a reason.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cFeeListLocClientDR
    {
        public int FeeID { get; set; }
        public int FeeGroupID { get; set; }
        public int ServiceID { get; set; }
        public string Description { get; set; }
        /// <summary>
        /// short, the same type as cInvoiceDetailDR.Qty.
        /// </summary>
        public short Qty { get; set; }
        public decimal Price { get; set; }
        public decimal Cost { get; set; }
        public bool Taxable { get; set; }
        public int Duration { get; set; }
        public bool Schedulable { get; set; }
        public string Reason { get; set; }
        public bool AdminOnly { get; set; }
    }
}
