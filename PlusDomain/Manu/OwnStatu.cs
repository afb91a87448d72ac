/*
 * Declares a status lookup row with a description and an optional CanShip flag. The entity holds
 * two OwnStatusHistory collections, kept apart so each can follow its own key. The constructor
 * creates both empty.
 */
using System;
using System.Collections.Generic;

namespace PlusDomain.Manu
{
    [Serializable]
    public class OwnStatuDO
    {
        public int OwnStatusID { get; set; }

        public string Description { get; set; }

        public bool? CanShip { get; set; }
    }

    public class OwnStatu : OwnStatuDO
    {
        public OwnStatu()
        {
            this.OwnStatusHistories = new List<OwnStatusHistory>();
            this.OwnStatusHistories1 = new List<OwnStatusHistory>();
        }

        // Referenced-By Tables
        public virtual ICollection<OwnStatusHistory> OwnStatusHistories { get; set; }

        public virtual ICollection<OwnStatusHistory> OwnStatusHistories1 { get; set; }
    }
}
