/*
 * A report ID and name with its copy count, held as a byte.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cDocument_GetListByServiceDR
    {
        public int ReportID { get; set; }
        public string RptName { get; set; }
        public byte Copies { get; set; }
    }
}
