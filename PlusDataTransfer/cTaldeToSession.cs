/*
 * Holds one session's values as plain settable properties: IDs, the transaction type and amount,
 * page strings and two card flags, marked [Serializable] for runtime serialization.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cTaldeToSession
    {
        public string SessionID { get; set; }
        public string TransType { get; set; }
        /// <summary>
        /// Amount is decimal, so a value such as 19.99 is held exactly; unset it reads 0.
        /// </summary>
        public decimal Amount { get; set; }
        public int JurisdictionID { get; set; }
        public int LocationID { get; set; }
        public long ClientID { get; set; }
        public int InvoiceID { get; set; }
        public string WebsiteRedirect { get; set; }
        public string CallingPage { get; set; }
        public string NextPage { get; set; }
        public int AddBy { get; set; }
        public bool RecPayCard { get; set; }
        public bool CardOnFile { get; set; }
    }
}
