using System;

namespace PlusDataTransfer
{
    /// <summary>
    /// One adjustment row of an invoice; Factor (+1 or -1) gives the sign the amount counts with.
    /// </summary>
    [Serializable]
    public class cAdjustment : cAdjustmentInt
    {
        public int AdjustmentID { get; set; }
        public int InvoiceID { get; set; }
        public int? AdjustmentTypeID { get; set; }
        public string Description { get; set; }
        public DateTime? AdjustmentDT { get; set; }
        public string Note { get; set; }
        public decimal? Amt { get; set; }
        public int? Factor { get; set; }

        /// <summary>
        /// An adjustment needs a non-zero amount; the forms store 0 when the amount typed is not a
        /// number.
        /// </summary>
        public bool IsValid
        {
            get { return Amt.GetValueOrDefault() != 0; }
        }

        public cAdjustmentDR GetAdjustmentDR()
        {
            return new cAdjustmentDR
            {
                AdjustmentID = AdjustmentID,
                InvoiceID = InvoiceID,
                AdjustmentTypeID = AdjustmentTypeID.GetValueOrDefault(),
                AdjustmentDT = AdjustmentDT,
                Note = Note,
                Amt = Amt
            };
        }
    }
}
