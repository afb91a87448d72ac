/*
 * A client, jurisdiction, violation date and violation type for an invoice report.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cInvoiceReportRecordGeneric
    {
        public long ClientID { get; set; }
        public int JurisdictionID { get; set; }
        public DateTime ViolationDate { get; set; }
        public string ViolationType { get; set; }
    }
}
