/*
 * Saved form of one invoice detail line; cInvoiceDetail loads from it and builds a fresh one,
 * carrying Cost, UnInvoicedID and QtyLinked over from the loaded row.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cInvoiceDetailDR
    {
        /// <summary>
        /// cInvoiceDetail.GetInvoiceDetailDR puts -1 here when the line's ID is null or DBNull.
        /// </summary>
        public int InvoiceDetailID { get; set; }
        public int InvoiceID { get; set; }
        public int FeeID { get; set; }
        public int ServiceID { get; set; }
        public int FeeServiceID { get; set; }
        public string Description { get; set; }
        public short Qty { get; set; }
        public decimal UnitPrice { get; set; }
        public decimal BasePrice { get; set; }
        public decimal Cost { get; set; }
        public bool Taxed { get; set; }
        /// <summary>
        /// Set to -1 by cInvoiceDetail.GetInvoiceDetailDR for a line not loaded from a saved row.
        /// </summary>
        public int UnInvoicedID { get; set; }
        public bool AutoPopulated { get; set; }
        public bool AllowZeroQuantity { get; set; }
        public bool QtyLinked { get; set; }
    }
}
