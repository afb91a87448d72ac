/*
 * Flat record of one invoice line under an invoice, with an optional fee, quantity, prices, cost
 * and tax flag, plus add and modify stamps.
 */
using System;

namespace PlusDomain
{
	[Serializable]
	public partial class InvoiceDetailDO
	{
        public int InvoiceDetailID { get; set; }
        public int InvoiceID { get; set; }
        /// <summary>
        /// Nullable, so a line may carry only its Description with no fee.
        /// </summary>
        public int? FeeID { get; set; }
        public string Description { get; set; }
        /// <summary>
        /// A short, so quantities above 32767 do not fit.
        /// </summary>
        public short? Qty { get; set; }
        public decimal? UnitPrice { get; set; }
        public decimal? BasePrice { get; set; }
        public bool? Taxed { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        public decimal? Cost { get; set; }
        public int? UnInvoicedID { get; set; }
	}
}
