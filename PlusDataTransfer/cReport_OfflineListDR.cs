/*
 * Serializable report list entry with only ID, name and file.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cReport_OfflineListDR
    {
        public int ReportID { get; set; }
        public string RptName { get; set; }
        public string RptFile { get; set; }
    }
}
