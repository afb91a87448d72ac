/*
 * Pairs a long client ID with an int web user ID.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cClientMonitor_OfflineDR
    {
        public long ClientID { get; set; }
        public int WebUserID { get; set; }
    }
}
