/*
 * Serializable user record with its user id and the client, jurisdiction, location and brand it
 * belongs to, plus name and email. LastLoginDate is nullable, so it can hold no date.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cCPUser
    {
        public int UserID { get; set; }
        public long ClientID { get; set; }
        public int JurisdictionID { get; set; }
        public int LocationID { get; set; }
        public int BrandId { get; set; }
        public string Email { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public DateTime? LastLoginDate { get; set; }
    }
}
