/*
 * Serializable invoice report line: item text, short quantity, unit price and short ServiceID.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cRptInvoiceDetailDR
    {
        public string itemdesc { get; set; }
        public short qty { get; set; }
        public decimal unitprice { get; set; }
        public short ServiceID { get; set; }
    }
}
