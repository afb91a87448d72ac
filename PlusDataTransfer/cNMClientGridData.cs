/*
 * Serializable grid row of client data sent on DateSent: names, licence, address and phones,
 * mostly as strings, plus an int Exception value.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cNMClientGridData
    {
        public int NMClientID { get; set; }
        public DateTime DateSent { get; set; }
        public long ClientID { get; set; }
        public string FirstName { get; set; }
        public string MiddleName { get; set; }
        public string LastName { get; set; }
        public string Suffix { get; set; }
        /// <summary>
        /// DOB is text, not DateTime, so the row parses and checks nothing.
        /// </summary>
        public string DOB { get; set; }
        public string Sex { get; set; }
        public string DLJurisdiction { get; set; }
        public string DLNum { get; set; }
        public string PIN { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string County { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string Phone1 { get; set; }
        public string Phone2 { get; set; }
        public string IndigentStatus { get; set; }
        /// <summary>
        /// Exception is an int, not a .NET exception; its meaning is set by whoever fills the row.
        /// </summary>
        public int Exception { get; set; }
    }
}
