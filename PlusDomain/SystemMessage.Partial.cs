/*
 * Declares a system message row and its entity. The text sits in SystemMessage1, alongside a
 * subject and a type. It also has a long RecipientID, a Viewed flag, an optional Repeat flag and
 * an optional ReplyToSystemMessageID. The entity has two links back to SystemMessage:
 * SystemMessage2 holds one message and SystemMessage11 a collection. The constructor creates that
 * collection and SystemMessageViews empty.
 */
namespace PlusDomain
{
    using System;
    using System.Collections.Generic;

    [Serializable]
    public class SystemMessageDO
    {
        public int SystemMessageID { get; set; }

        public string SystemMessage1 { get; set; }

        public int SystemMessageTypeID { get; set; }

        public long RecipientID { get; set; }

        public bool Viewed { get; set; }

        public int AddBy { get; set; }

        public DateTime AddDT { get; set; }

        public int ModBy { get; set; }

        public DateTime ModDT { get; set; }

        public DateTime? SentDT { get; set; }

        public string Subject { get; set; }

        public bool? Repeat { get; set; }

        public int? ReplyToSystemMessageID { get; set; }
    }

    public class SystemMessage : SystemMessageDO
    {
        public SystemMessage()
        {
            this.SystemMessage11 = new List<SystemMessage>();
            this.SystemMessageViews = new List<SystemMessageView>();
        }

        // Referenced Tables
        public virtual WebUser WebUser { get; set; }
        /// <summary>
        /// A second WebUser link, kept apart from WebUser so each follows its own key.
        /// </summary>
        public virtual WebUser WebUser1 { get; set; }
        public virtual ICollection<SystemMessage> SystemMessage11 { get; set; }
        public virtual SystemMessage SystemMessage2 { get; set; }
        public virtual SystemMessageType SystemMessageType { get; set; }

        // Referenced-By Tables
        public virtual ICollection<SystemMessageView> SystemMessageViews { get; set; }
    }
}
