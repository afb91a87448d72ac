using System;

namespace PlusDomain
{
    /// <summary>
    /// Forum Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class ForumDO
    {
        public int ForumID { get; set; }
        /// <summary>
        /// LocationID is nullable, so a forum need not belong to a location.
        /// </summary>
        public Nullable<int> LocationID { get; set; }
        public string Description { get; set; }
    }

    /// <summary>
    /// Forum Domain Object, used for data entry.
    /// </summary>
    public class Forum : ForumDO
    {
        public Forum()
        {
            // Starts empty so messages can be added before the forum is saved.
            this.ForumMessages = new System.Collections.Generic.List<ForumMessage>();
        }

        public virtual Location Location { get; set; }
        public virtual System.Collections.Generic.ICollection<ForumMessage> ForumMessages { get; set; }
    }
}
