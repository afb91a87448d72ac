/*
 * A serializable comment on a client, with a type, public and sticky flags, and who added and last
 * changed it and when.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cClientComment
    {
        public int ClientCommentID { get; set; }
        public long ClientID { get; set; }
        public string Comments { get; set; }
        /// <summary>
        /// Nullable, so a comment may carry no type at all, which is not the same as 0.
        /// </summary>
        public int? ClientCommentTypeID { get; set; }
        public bool PublicComment { get; set; }
        public bool IsSticky { get; set; }
        public int AddBy { get; set; }
        public DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public DateTime ModDT { get; set; }
    }
}
