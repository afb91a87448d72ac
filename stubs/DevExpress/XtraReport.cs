// Stand-in for the commercial DevExpress XtraReports (class XtraReport), which no registry here serves: only the
// members the project calls. The report's data is the XML file at XmlDataPath (and its subreports' files); ExportToPdf
// writes the report's name and every row of that data (one "field: value" line each) to a PDF file.
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using UglyToad.PdfPig.Content;
using UglyToad.PdfPig.Core;
using UglyToad.PdfPig.Fonts.Standard14Fonts;
using UglyToad.PdfPig.Writer;

namespace DevExpress.XtraReports.UI
{
    public class XtraReport
    {
        DataSet m_data;

        public string Name { get; set; }

        public string XmlDataPath { get; set; }

        /// <summary>The data files the layout's subreports are bound to, beside XmlDataPath's file.</summary>
        public List<string> SubreportDataFiles { get; } = new List<string>();

        /// <summary>Reads the data from XmlDataPath and the subreports' files.</summary>
        public void FillDataSource()
        {
            m_data = new DataSet();
            m_data.ReadXml(XmlDataPath);
            foreach (string sFile in SubreportDataFiles)
            {
                var oSub = new DataSet();
                oSub.ReadXml(Path.Combine(Path.GetDirectoryName(XmlDataPath), sFile));
                m_data.Merge(oSub);
            }
        }

        public void ExportToPdf(string path)
        {
            if (m_data == null)
                FillDataSource();
            var lines = new List<string> { Name, "" };
            foreach (DataTable t in m_data.Tables)
                foreach (DataRow r in t.Rows)
                {
                    foreach (DataColumn c in t.Columns)
                        lines.Add(c.ColumnName + ": " + r[c]);
                    lines.Add("");
                }

            var builder = new PdfDocumentBuilder();
            PdfDocumentBuilder.AddedFont font = builder.AddStandard14Font(Standard14Font.Helvetica);
            PdfPageBuilder page = null;
            double y = 0;
            foreach (string s in lines)
                // lines of at most 100 characters (10 pt on a Letter page), outside printable ASCII shown as '?'
                for (int i = 0; i == 0 || i < s.Length; i += 100)
                {
                    if (page == null || y < 40)
                    {
                        page = builder.AddPage(PageSize.Letter);
                        y = 750;
                    }
                    string part = new string(s.Substring(i, System.Math.Min(100, s.Length - i)).Select(ch => ch < 32 || ch > 126 ? '?' : ch).ToArray());
                    page.AddText(part, 10, new PdfPoint(40, y), font);
                    y -= 13;
                }
            File.WriteAllBytes(path, builder.Build());
        }
    }
}
