/*
 * Serializable link of one web user to a client and a region, with its own MonitorXREFID key.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cMonitorXREF
    {
        public int MonitorXREFID { get; set; }
        public int WebUserID { get; set; }
        public long ClientID { get; set; }
        public int RegionID { get; set; }
    }
}
