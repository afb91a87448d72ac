/*
 * Defines a notification type record in two layers: a serializable scalar part and a derived class
 * that adds related notifications and receivers.
 */
using System;
using System.Collections.Generic;
namespace PlusDomain
{
    [Serializable]
    public class MANotifyTypeDO
    {
        public int MANotifyTypeID { get; set; }

        public string Description { get; set; }

        public string Subject { get; set; }

        public string Message { get; set; }
    }
    public class MANotifyType : MANotifyTypeDO
    {
        /// <summary>
        /// Both collections start empty rather than null, so callers can Add to them on a fresh
        /// instance without a null check.
        /// </summary>
        public MANotifyType()
        {
            this.MANotifies = new List<MANotify>();
            this.MANotifyReceivers = new List<MANotifyReceiver>();
        }

        public virtual ICollection<MANotify> MANotifies { get; set; }
        public virtual ICollection<MANotifyReceiver> MANotifyReceivers { get; set; }
    }
}
