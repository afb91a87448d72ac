/*
 * Serializable settings row linking a web user to a monitor type and entity, with separate e-mail
 * and text flags.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cMonitorDetail
    {
        public int WebUserID { get; set; }
        public int MonitorTypeID { get; set; }
        public string EntityName { get; set; }
        public bool RealTimeEmail { get; set; }
        public bool RealTimeText { get; set; }
        public int AddBy { get; set; }
    }
}
