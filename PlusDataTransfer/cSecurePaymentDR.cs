/*
 * Serializable record of one secure payment request: client, vehicle, service, location, day
 * count, amount due, phone number, link, gateway and approval data.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cSecurePaymentDR
    {
        public int SecurePaymentID { get; set; }
        public long ClientID { get; set; }
        public long VehicleID { get; set; }
        public int ServiceID { get; set; }
        public int LocationID { get; set; }
        public int DayQuantity { get; set; }
        public decimal AmountDue { get; set; }
        public string TextPhoneNumber { get; set; }
        public string SecureLink { get; set; }
        public string AuthCode { get; set; }
        public string GateID { get; set; }
        /// <summary>
        /// Nullable, unlike AmountDue and AddDate, so a request can be stored with no approved
        /// amount or paid date.
        /// </summary>
        public decimal? ApprovedAmount { get; set; }
        public DateTime? PaidDate { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDate { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDate { get; set; }
    }
}
