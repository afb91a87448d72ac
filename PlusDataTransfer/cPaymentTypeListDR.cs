/*
 * Serializable lookup row for one payment type: description per language, active flag, audit
 * fields, optional function link and display order.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cPaymentTypeListDR
    {
        public int PaymentTypeID { get; set; }
        public string Description { get; set; }
        public int LanguageID { get; set; }
        public bool Active { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
        /// <summary>
        /// Nullable, so a payment type may have no function.
        /// </summary>
        public int? FunctionID { get; set; }
        public string FunctionCode { get; set; }
        public int DisplayOrder { get; set; }
    }
}
