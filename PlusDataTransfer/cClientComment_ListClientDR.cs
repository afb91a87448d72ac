/*
 * One row of a client's comment list: the comment, its date, a first and last name, Source and
 * Trans texts, the adding user and a jurisdiction.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cClientComment_ListClientDR
    {
        public int ClientCommentID { get; set; }
        public DateTime CommentDT { get; set; }
        public string Comments { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Source { get; set; }
        public string Trans { get; set; }
        public int AddBy { get; set; }
        public int JurisdictionID { get; set; }
    }
}
