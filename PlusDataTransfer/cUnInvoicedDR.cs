/*
 * Holds one un-invoiced record: client, vehicle, fee, quantity and type IDs, its dates and a
 * bill-separately flag, as serializable settable properties that check nothing.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cUnInvoicedDR
    {
        public int UnInvoicedID { get; set; }
        public long ClientID { get; set; }
        public long VehicleID { get; set; }
        public int FeeID { get; set; }
        public int Quantity { get; set; }
        /// <summary>
        /// The DateTime fields are not nullable, so a record with no paid date still carries
        /// DateTime.MinValue there.
        /// </summary>
        public DateTime EffectiveDT { get; set; }
        public DateTime PaidDT { get; set; }
        public bool BillSeparately { get; set; }
        public string PaymentSource { get; set; }
        public int UninvoicedTypeID { get; set; }
        public int RecordSourceTypeID { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
    }
}
