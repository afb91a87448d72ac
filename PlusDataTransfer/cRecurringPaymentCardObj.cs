/*
 * Serializable record of one client's card for recurring charges at a location: gateway ID, card
 * type, last four digits, billing days and audit fields.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cRecurringPaymentCardObj
    {
        public int RecurringPaymentCardID { get; set; }
        public long ClientID { get; set; }
        public int LocationID { get; set; }
        public string GateID { get; set; }
        public string CardType { get; set; }
        /// <summary>
        /// String, not int, so leading zeros survive.
        /// </summary>
        public string CCLastFour { get; set; }
        public DateTime SwipeTime { get; set; }
        public int CreditCardStatusId { get; set; }
        public int GARNORENApplicationID { get; set; }
        public int BillingDays { get; set; }
        public int BillingBufferDays { get; set; }
        /// <summary>
        /// Not nullable, so when left unset it reads DateTime.MinValue.
        /// </summary>
        public DateTime LastChargedDate { get; set; }
        public string Description { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
    }
}
