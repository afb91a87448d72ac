/*
 * Serializable report list entry with name, file, file type and the ClientSignature and
 * TechSignature flags.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cReport_ListDR
    {
        public int ReportID { get; set; }
        public string RptName { get; set; }
        public string RptFile { get; set; }
        public string FileType { get; set; }
        public bool ClientSignature { get; set; }
        public bool TechSignature { get; set; }
    }
}
