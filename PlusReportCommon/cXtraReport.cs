using System.Collections.Generic;
using DevExpress.XtraReports.UI;

namespace PlusReportCommon
{
    /// <summary>
    /// The report objects the client exports to PDF, by report name (e.g. "BRIDEVEL_ReportClient.OfflineInvoice").
    /// </summary>
    public static class cXtraReport
    {
        /// <summary>The files a report's subreports are bound to, beside the data file the caller sets: the invoice's lines and payments.</summary>
        private static readonly Dictionary<string, string[]> sm_SubreportDataFiles = new Dictionary<string, string[]>
        {
            { "BRIDEVEL_ReportClient.OfflineInvoice", new[] { "invoicedetails.xml", "invoicepayments.xml" } }
        };

        /// <summary>
        /// The named report. The report layouts (the BRIDEVEL_ReportClient library) are not part of the project, so every
        /// report is the plain report that lists its data (the XmlDataPath the caller sets, and its subreports' files).
        /// </summary>
        public static XtraReport GetReportObject(string sReportName)
        {
            var oReport = new XtraReport { Name = sReportName };
            if (sm_SubreportDataFiles.TryGetValue(sReportName, out string[] aFiles))
                oReport.SubreportDataFiles.AddRange(aFiles);
            return oReport;
        }
    }
}
