/*
 * One invoice row with its number, amount and date, appointment, service and its description,
 * paid-to and next monitor dates, odometer, serial and an InvoiceSnaphotID.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cInvoice_ListIncompleteDR
    {
        public int InvoiceID { get; set; }
        public long InvoiceNumber { get; set; }
        public decimal InvoiceAmt { get; set; }
        public DateTime InvoiceDate { get; set; }
        public int AppointmentID { get; set; }
        public int ServiceID { get; set; }
        public DateTime PaidToDt { get; set; }
        public DateTime NextMonitorDate { get; set; }
        public string ServiceDescription { get; set; }
        public int Odometer { get; set; }
        public string SerialNumber { get; set; }
        public int InvoiceSnaphotID { get; set; }
    }
}
