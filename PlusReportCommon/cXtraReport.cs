using DevExpress.XtraReports.UI;

namespace PlusReportCommon
{
    /// <summary>
    /// The report objects the client exports to PDF, by report name (e.g. "BRIDEVEL_ReportClient.OfflineInvoice").
    /// </summary>
    public static class cXtraReport
    {
        /// <summary>
        /// The named report. The report layouts (the BRIDEVEL_ReportClient library) are not part of the project, so every
        /// report is the plain report that lists its data (the XmlDataPath the caller sets).
        /// </summary>
        public static XtraReport GetReportObject(string sReportName)
        {
            return new XtraReport { Name = sReportName };
        }
    }
}
