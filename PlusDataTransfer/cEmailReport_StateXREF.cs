/*
 * Links an email report to a conviction state, a DL state with its required flag, and a reporting
 * agency.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cEmailReport_StateXREF
    {
        public int EmailReportID { get; set; }
        public int ConvictionStateID { get; set; }
        public string DLState { get; set; }
        public bool DLStateRequired { get; set; }
        public int ReportingAgencyID { get; set; }
    }
}
