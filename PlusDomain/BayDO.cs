/*
 * Holds a bay that belongs to a location, with add and modify stamps and an optional OldBayID. Bay
 * adds reference properties and collections for related closings and normal hours.
 */
using System;
using System.Collections.Generic;

namespace PlusDomain
{
    /// <summary>
    /// Bay Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class BayDO
    {
        public int BayID { get; set; }
        public int LocationID { get; set; }
        public string Description { get; set; }
        public int AddBy { get; set; }
        public System.DateTime AddDT { get; set; }
        public int ModBy { get; set; }
        public System.DateTime ModDT { get; set; }
        public Nullable<int> OldBayID { get; set; }
    }

    /// <summary>
    /// Bay Domain Object, used for data entry.
    /// </summary>
    public class Bay : BayDO
    {
        /// <summary>
        /// Starts both collections empty, so code can add closings and normal hours to a new Bay
        /// without null checks.
        /// </summary>
        public Bay()
        {
            this.BayClosings = new System.Collections.Generic.List<BayClosing>();
            this.BayNormalHours = new System.Collections.Generic.List<BayNormalHour>();
        }

        public virtual WebUser WebUser { get; set; }
        public virtual Location Location { get; set; }
        public virtual WebUser WebUser1 { get; set; }
        public virtual System.Collections.Generic.ICollection<BayClosing> BayClosings { get; set; }
        public virtual System.Collections.Generic.ICollection<BayNormalHour> BayNormalHours { get; set; }

    }
}
