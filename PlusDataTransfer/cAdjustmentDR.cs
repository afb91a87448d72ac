/*
 * Serializable adjustment as it is stored. cAdjustment.GetAdjustmentDR builds it and turns a null
 * type id into 0.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cAdjustmentDR
    {
        public int AdjustmentID { get; set; }
        public int InvoiceID { get; set; }
        public int AdjustmentTypeID { get; set; }
        public DateTime? AdjustmentDT { get; set; }
        public string Note { get; set; }
        public decimal? Amt { get; set; }
    }
}
