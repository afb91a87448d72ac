using System;

namespace PlusDataTransfer
{
    /// <summary>
    /// One detail line of an invoice as the forms edit it. A line made from a saved row keeps that
    /// row, so the fields the forms never show (Cost, UnInvoicedID, QtyLinked) are saved back
    /// unchanged.
    /// </summary>
    [Serializable]
    public class cInvoiceDetail : cInvoiceDetailInt
    {
        private readonly cInvoiceDetailDR m_oDR;

        public object InvoiceDetailID { get; set; }
        public int InvoiceID { get; set; }
        public int? FeeID { get; set; }
        public int? ServiceID { get; set; }
        public int? ServiceFeeID { get; set; }
        public string Description { get; set; }
        public short? Qty { get; set; }
        public decimal? UnitPrice { get; set; }
        public decimal? BasePrice { get; set; }
        public bool Taxed { get; set; }
        public bool AutoPopulated { get; set; }
        public bool AllowZeroQuantity { get; set; }
        public DateTime? UnInvoicedDate { get; set; }

        public cInvoiceDetail() { }

        public cInvoiceDetail(cInvoiceDetailDR oDR)
        {
            m_oDR = oDR;
            InvoiceDetailID = oDR.InvoiceDetailID;
            InvoiceID = oDR.InvoiceID;
            FeeID = oDR.FeeID;
            ServiceID = oDR.ServiceID;
            ServiceFeeID = oDR.FeeServiceID;
            Description = oDR.Description;
            Qty = oDR.Qty;
            UnitPrice = oDR.UnitPrice;
            BasePrice = oDR.BasePrice;
            Taxed = oDR.Taxed;
            AutoPopulated = oDR.AutoPopulated;
            AllowZeroQuantity = oDR.AllowZeroQuantity;
        }

        /// <summary>Quantity times unit price; a missing value counts as 0.</summary>
        public decimal LineTotal
        {
            get { return Qty.GetValueOrDefault() * UnitPrice.GetValueOrDefault(); }
        }

        /// <summary>A line needs a quantity above zero, or zero where AllowZeroQuantity is set.</summary>
        public bool IsValid
        {
            get { return Qty > 0 || (AllowZeroQuantity && Qty == 0); }
        }

        public cInvoiceDetailDR GetInvoiceDetailDR()
        {
            return new cInvoiceDetailDR
            {
                InvoiceDetailID = ToID(InvoiceDetailID),
                InvoiceID = InvoiceID,
                FeeID = FeeID.GetValueOrDefault(),
                ServiceID = ServiceID.GetValueOrDefault(),
                FeeServiceID = ServiceFeeID.GetValueOrDefault(),
                Description = Description,
                Qty = Qty.GetValueOrDefault(),
                UnitPrice = UnitPrice.GetValueOrDefault(),
                BasePrice = BasePrice.GetValueOrDefault(),
                Taxed = Taxed,
                AutoPopulated = AutoPopulated,
                AllowZeroQuantity = AllowZeroQuantity,
                Cost = m_oDR == null ? 0 : m_oDR.Cost,
                UnInvoicedID = m_oDR == null ? -1 : m_oDR.UnInvoicedID,
                QtyLinked = m_oDR != null && m_oDR.QtyLinked
            };
        }

        /// <summary>An ID held as object: null or DBNull (not saved yet) gives -1.</summary>
        internal static int ToID(object oID)
        {
            return oID == null || oID is DBNull ? -1 : Convert.ToInt32(oID);
        }
    }
}
