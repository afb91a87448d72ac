/*
 * Serializable link between one web user and one report program filter.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cMonitorProgramFilterXREF
    {
        public int WebUserID { get; set; }
        public int ReportProgramFilterID { get; set; }
    }
}
