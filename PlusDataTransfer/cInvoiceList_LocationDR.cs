/*
 * One invoice row: ID, number, amount, void flag, a first, middle and last name, appointment time,
 * report ID and note.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cInvoiceList_LocationDR
    {
        public int InvoiceID { get; set; }
        public bool Void { get; set; }
        public string FirstName { get; set; }
        public string MiddleName { get; set; }
        public string LastName { get; set; }
        public DateTime ApptTime { get; set; }
        public long InvoiceNumber { get; set; }
        public int ReportID { get; set; }
        public string Note { get; set; }
        public decimal InvoiceAmt { get; set; }
    }
}
