/*
 * An email address in a group named by GroupCode, with an active flag and the add and change audit
 * fields.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cGeneralEmailRecipientDR
    {
        public int GeneralEmailRecipientID { get; set; }
        public string GroupCode { get; set; }
        public string Email { get; set; }
        public bool Active { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
    }
}
