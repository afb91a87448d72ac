// Stand-in for Microsoft.Reporting.WinForms (the ReportViewer control that renders local .rdl reports), which no
// registry here serves: only the members the project calls. A local report is read from its .rdl file (the report
// parameters and data sets it declares); RefreshReport shows, for each data set of the report, the rows of the
// data source of that name as a grid, then the parameter values. A data set with no data source shows the viewer's error.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;

namespace Microsoft.Reporting.WinForms
{
    public enum ProcessingMode { Local, Remote }

    public enum DisplayMode { Normal, PrintLayout }

    public class ReportParameter
    {
        public string Name { get; set; }
        public StringCollection Values { get; } = new StringCollection();
    }

    public class ReportParameterInfo
    {
        public string Name { get; internal set; }
        public IList<string> Values { get; internal set; }
    }

    public class ReportParameterInfoCollection : ReadOnlyCollection<ReportParameterInfo>
    {
        internal ReportParameterInfoCollection(IList<ReportParameterInfo> list) : base(list) { }
    }

    public class ReportDataSource
    {
        public ReportDataSource(string name, object dataSourceValue) { Name = name; Value = dataSourceValue; }
        public string Name { get; set; }
        public object Value { get; set; }
    }

    public class ReportDataSourceCollection : Collection<ReportDataSource>
    {
        public ReportDataSource this[string name] => this.FirstOrDefault(x => x.Name == name);
    }

    public class LocalReport
    {
        string m_path;
        XDocument m_def;
        readonly Dictionary<string, List<string>> m_values = new Dictionary<string, List<string>>();

        public string ReportPath
        {
            get { return m_path; }
            set { m_path = value; m_def = null; m_values.Clear(); }
        }

        public ReportDataSourceCollection DataSources { get; } = new ReportDataSourceCollection();

        public bool EnableExternalImages { get; set; }

        XDocument Definition => m_def ?? (m_def = XDocument.Load(m_path));

        IEnumerable<string> Declared(string sElement) =>
            Definition.Descendants().Where(x => x.Name.LocalName == sElement).Select(x => (string)x.Attribute("Name"));

        internal List<string> DataSetNames => Declared("DataSet").ToList();

        public void SetParameters(IEnumerable<ReportParameter> parameters)
        {
            List<string> declared = Declared("ReportParameter").ToList();
            foreach (ReportParameter p in parameters)
            {
                if (!declared.Contains(p.Name))
                    throw new ArgumentException("An attempt was made to set a report parameter '" + p.Name + "' that is not defined in this report.");
                m_values[p.Name] = p.Values.Cast<string>().ToList();
            }
        }

        /// <summary>
        /// Values are only those given to SetParameters, else empty; the ReportViewer control also
        /// reports the default values the report declares.
        /// </summary>
        public ReportParameterInfoCollection GetParameters()
        {
            return new ReportParameterInfoCollection(Declared("ReportParameter").Select(n => new ReportParameterInfo
            {
                Name = n,
                Values = m_values.TryGetValue(n, out List<string> v) ? v : new List<string>()
            }).ToList());
        }
    }

    public class ReportViewer : UserControl
    {
        readonly TabControl m_tabs = new TabControl { Dock = DockStyle.Fill };

        public ReportViewer()
        {
            Controls.Add(m_tabs);
        }

        public ProcessingMode ProcessingMode { get; set; }

        public LocalReport LocalReport { get; } = new LocalReport();

        public DisplayMode DisplayMode { get; private set; }

        /// <summary>
        /// Only records the mode; the ReportViewer control switches its view to print layout, while
        /// this stub changes nothing shown.
        /// </summary>
        public void SetDisplayMode(DisplayMode mode)
        {
            DisplayMode = mode;
        }

        /// <summary>
        /// ProcessingMode and EnableExternalImages are ignored and none of the report's layout is
        /// rendered: each data set becomes a grid tab, unlike the control, which renders the .rdl
        /// report itself.
        /// </summary>
        public void RefreshReport()
        {
            m_tabs.TabPages.Clear();
            try
            {
                foreach (string sName in LocalReport.DataSetNames)
                {
                    ReportDataSource ds = LocalReport.DataSources[sName];
                    if (ds == null)
                        AddError(sName, "A data source instance has not been supplied for the data source '" + sName + "'.");
                    else
                        AddGrid(sName, ds.Value is DataTable dt ? dt.DefaultView : ds.Value);
                }
                AddGrid("Parameters", LocalReport.GetParameters().Select(p => new { p.Name, Value = string.Join(", ", p.Values) }).ToList());
            }
            catch (Exception ex)
            {
                AddError("Error", "An error occurred during local report processing. " + ex.Message);
            }
        }

        void AddGrid(string sTitle, object oData)
        {
            var page = new TabPage(sTitle);
            page.Controls.Add(new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, DataSource = oData });
            m_tabs.TabPages.Add(page);
        }

        void AddError(string sTitle, string sMessage)
        {
            var page = new TabPage(sTitle);
            page.Controls.Add(new Label { Dock = DockStyle.Fill, Text = sMessage });
            m_tabs.TabPages.Add(page);
        }
    }
}
