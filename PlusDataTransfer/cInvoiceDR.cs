/*
 * A whole invoice row: appointment, number and date, the invoice amount with non-taxable, taxable,
 * total tax and SecTax amounts, previous balance, paid-to and next service dates, note, void flag,
 * and the location, service, vehicle, client, odometer, serial and days sold.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cInvoiceDR
    {
        public int InvoiceID { get; set; }
        public int AppointmentID { get; set; }
        public DateTime InvoiceDate { get; set; }
        /// <summary>
        /// InvoiceNumber is long and kept apart from the int InvoiceID key.
        /// </summary>
        public long InvoiceNumber { get; set; }
        public decimal InvoiceAmt { get; set; }
        public decimal NonTaxAmt { get; set; }
        public decimal TaxableAmt { get; set; }
        public decimal TotalTax { get; set; }
        public decimal SecTax { get; set; }
        public decimal PrevBal { get; set; }
        public DateTime PaidToDT { get; set; }
        public DateTime NextServiceDate { get; set; }
        public string Note { get; set; }
        public bool Void { get; set; }
        public int LocationID { get; set; }
        public int ServiceID { get; set; }
        public long VehicleID { get; set; }
        public long ClientID { get; set; }
        public int Odometer { get; set; }
        public string SerialNumber { get; set; }
        public int DaysSold { get; set; }
    }
}
