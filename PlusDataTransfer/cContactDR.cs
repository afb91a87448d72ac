/*
 * A contact tied to a client: type, name, postal address with a separate ZipExtra and a country,
 * two phones, and who added and last changed the row and when.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cContactDR
    {
        public int ContactID { get; set; }
        /// <summary>
        /// long, matching the ClientID type used in the other client rows.
        /// </summary>
        public long ClientID { get; set; }
        public int ContactTypeID { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public string ZipExtra { get; set; }
        public string Country { get; set; }
        public string Phone1 { get; set; }
        public string Phone2 { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
    }
}
