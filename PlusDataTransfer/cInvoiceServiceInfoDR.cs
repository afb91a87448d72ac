/*
 * Service details of one invoice: number, appointment, client, vehicle, service and odometer, next
 * monitor, next service and paid-to dates, and a fee list and total both held as strings.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cInvoiceServiceInfoDR
    {
        public int InvoiceID { get; set; }
        public long InvoiceNumber { get; set; }
        public int AppointmentID { get; set; }
        public long ClientID { get; set; }
        public long VehicleID { get; set; }
        public int ServiceID { get; set; }
        public int Odometer { get; set; }
        public DateTime NextMonitorDate { get; set; }
        public DateTime NextServiceDate { get; set; }
        public DateTime PaidToDate { get; set; }
        public string FeeList { get; set; }
        public string FeeTotal { get; set; }
    }
}
