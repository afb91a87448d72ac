/*
 * Declares a notification row tied to a lockout and a type. SentDT is nullable, and the entity
 * adds both navigation links.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class MANotifyDO
    {
        public int MANotifyID { get; set; }

        public int MANotifyTypeID { get; set; }

        public int LockoutID { get; set; }

        public DateTime? SentDT { get; set; }
    }

    public class MANotify : MANotifyDO
    {
        public virtual Lockout Lockout { get; set; }
        public virtual MANotifyType MANotifyType { get; set; }
    }
    
}
