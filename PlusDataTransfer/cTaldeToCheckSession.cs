/*
 * Serializable record of one card session: session ID, approval result and gateway reply codes,
 * approved amount, balance, partial card details, decline count, completion flag, and the client,
 * invoice and page fields.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cTaldeToCheckSession
    {
        public int TaldeToCheckSessionID { get; set; }
        public string sessionid { get; set; }
        public string approved { get; set; }
        public string transtype { get; set; }
        public string gateid { get; set; }
        public string authcode { get; set; }
        public string avsreply { get; set; }
        public string cvv2reply { get; set; }
        /// <summary>
        /// approvedamt and bal are decimal, while every reply field is a string.
        /// </summary>
        public decimal approvedamt { get; set; }
        public string invoiceno { get; set; }
        public decimal bal { get; set; }
        public string first6 { get; set; }
        public string last4 { get; set; }
        public string cardtype { get; set; }
        public string cardname { get; set; }
        public string expmonth { get; set; }
        public string expyear { get; set; }
        public string description { get; set; }
        public int declinecount { get; set; }
        public bool completed { get; set; }
        public int JurisdictionID { get; set; }
        /// <summary>
        /// LocationID is nullable, unlike JurisdictionID, so a session can have no location.
        /// </summary>
        public int? LocationID { get; set; }
        public long ClientID { get; set; }
        public int InvoiceID { get; set; }
        public string WebsiteRedirect { get; set; }
        public string CallingPage { get; set; }
        public string NextPage { get; set; }
    }
}
