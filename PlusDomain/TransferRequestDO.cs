/*
 * A serializable flat record of one client's transfer request from one location ID to another.
 */
using System;

namespace PlusDomain
{
    // TransferRequest
    [Serializable]
    public class TransferRequestDO
    {
        public int TransferRequestID {get; set;}
        public long ClientID {get; set;}
        public int LocationIDFrom {get; set;}
        public int LocationIDTo {get; set;}
        public bool Closed {get; set;}
        /// <summary>
        /// Null when no close time is set.
        /// </summary>
        public Nullable<DateTime> ClosedDt {get; set;}
    }
}
