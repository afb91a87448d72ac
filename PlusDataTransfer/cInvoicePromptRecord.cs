/*
 * A prompt text for one service in one jurisdiction, with jurisdictional text, yes and no texts,
 * and for each answer a report type text and an InstantReport int.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cInvoicePromptRecord
    {
        public int InvoicePromptID { get; set; }
        public int JurisdictionID { get; set; }
        public int ServiceID { get; set; }
        public string InvoicePromptText { get; set; }
        public string JurisdictionalText { get; set; }
        public string YesText { get; set; }
        public string NoText { get; set; }
        public string ReportTypeYes { get; set; }
        public string ReportTypeNo { get; set; }
        public int InstantReportYes { get; set; }
        public int InstantReportNo { get; set; }
    }
}
