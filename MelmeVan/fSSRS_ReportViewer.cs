/*
 * Renders local ReportViewer reports in a WinForms dialog: three event-log views (summary, full
 * list, photo summary), a service agreement, an unauthorized-removal notice, and English or
 * Spanish invoices. Each report method follows the same path. It points LocalReport at an .rdl
 * file in the SSRS directory given by IClientData, clears old data sources and sets fixed
 * parameters. It then builds one or more DataTables from the supplied domain objects, registers
 * them under dataset names the .rdl expects, and refreshes the viewer. For event logs, a caller
 * sets eventlog, odometer, client and the client name properties before the form loads; Load then
 * draws the summary, and the combo box switches views using that shared state. Failures are caught
 * inside each method; most write the exception to the client data log, and the invoice methods
 * reload through a shared retry counter.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using BRIDEVEL_DeviceCommon;
using LSA_DeviceCommon;
using PlusClientData;
using PlusCommon;
using Microsoft.Reporting.WinForms;
using PlusDataTransfer;
using PlusBusi;
using PlusDomain;
using System.IO;
using System.Globalization;
using UnifiedLocalRepository;

namespace MelmeVan
{
    public partial class fSSRS_ReportViewer : Form
    {
        /// <summary>
        /// Set by the constructors; when true, Load builds the summary view and shows the view
        /// selector and its label, which the designer leaves hidden.
        /// </summary>
        bool isEventlog = false;

        /// <summary>
        /// Event log shared by Load and the combo box handler. It must be set through the eventlog
        /// property before the form loads, since each event-log view reads its Events list, serial
        /// numbers and dates.
        /// </summary>
        private cEventLogSerializable oEventlog;
        public cEventLogSerializable eventlog
        {
            get { return oEventlog; }
            set { oEventlog = value; }
        }

        /// <summary>
        /// Shown as the client's first name in all three event-log views; those methods take no
        /// name argument, so the caller sets this beforehand.
        /// </summary>
        private string sClientFirstName = "";
        public string ClientFirstName
        {
            get { return sClientFirstName; }
            set { sClientFirstName = value; }
        }
        /// <summary>
        /// Shown as the client's last name in all three event-log views, set by the caller like the
        /// first name.
        /// </summary>
        private string sClientLastName = "";
        public string ClientLastName
        {
            get { return sClientLastName; }
            set { sClientLastName = value; }
        }
        /// <summary>
        /// Client data service used for report folders, static lookups, options, login details and
        /// logging. LeaseAgreement, FLUnauthorizedRemoval and both invoice methods read this field
        /// directly, so it must be set through client before they run; the event-log methods
        /// receive it as a parameter instead.
        /// </summary>
        private IClientData m_oClientData;
        public IClientData client
        {
            get { return m_oClientData; }
            set { m_oClientData = value; }
        }
        /// <summary>
        /// Odometer value shown in the Mileage column when an event-log view is opened from Load or
        /// the combo box.
        /// </summary>
        private int mileage;
        public int odometer
        {
            get { return mileage; }
            set { mileage = value; }
        }

        /// <summary>
        /// Photo rows built by PhotoSummaryEventlog; that method replaces the list at the start of
        /// each call, so it holds only the photos of the latest photo view.
        /// </summary>
        public List<cEventLogPhotoDR> images = new List<cEventLogPhotoDR>();
        /// <summary>
        /// Full path of the client picture written by PhotoSummaryEventlog. It is cleared when
        /// saving fails, and an empty value leaves the client-image dataset without rows.
        /// </summary>
        public string ClientImageFileName = "";
        /// <summary>
        /// Retry budget shared by LoadInvoiceEN and LoadInvoiceES. This class only decrements it,
        /// so the three retries are spent once per form instance, across both methods and all their
        /// nested calls.
        /// </summary>
        public int iRetries = 3;

        /// <summary>
        /// Event codes whose numeric values are printed with three decimals and forced to 0.000
        /// below the jurisdiction's BrAC filter level in all three event-log views. Each read
        /// builds a new array, so changing the returned array does not change the set.
        /// </summary>
        public static int[] BlowEvents
        {
            get
            {
                int[] e = new int[]{1000, 1007, 1008, 1010, 1018};
                return e;
            }
        }

        /// <summary>
        /// Records whether this form is an event-log viewer. A two-argument call such as (true,
        /// true) binds to this constructor rather than the three-argument one, because C# prefers
        /// the candidate that fills in no default values; print mode therefore needs all three
        /// arguments or a named bPrintMode.
        /// </summary>
        public fSSRS_ReportViewer(bool bEventlog, bool bDownloadPhotos = false)
        {
            // Must run first, since the lines below read the combo box it creates.
            InitializeComponent();
            if (bEventlog)
            {
                isEventlog = true;
            }
            // Without downloaded photos the Photo view is removed. Photo is the last item, so
            // Summary and Full keep indexes 0 and 1 and the switch in
            // cbEventLogSelect_SelectedIndexChanged still maps them correctly.
            if (bEventlog && !bDownloadPhotos)
            {
                if (cbEventLogSelect.Items.Contains("Photo"))
                    cbEventLogSelect.Items.Remove("Photo");
            }
        }

        /// <summary>
        /// The event-log report on its own (e.g. of a log file opened from the debug menu); in print mode the report
        /// shows as its printed pages.
        /// </summary>
        public fSSRS_ReportViewer(bool IsReportOnly, bool bPrintMode, bool bDownloadPhotos = true) : this(IsReportOnly, bDownloadPhotos)
        {
            // PrintLayout shows the rendered report as paged output; the viewer already exists
            // here because the chained constructor ran InitializeComponent.
            if (bPrintMode)
                rptViewer.SetDisplayMode(DisplayMode.PrintLayout);
        }

        /// <summary>
        /// Runs once when the form loads. Only event-log forms do work here: the selector starts on
        /// Summary, the summary report is built from the shared fields, and the selector and its
        /// label are shown. Exceptions are swallowed without logging, so a failed load leaves an
        /// empty viewer with the selector still hidden.
        /// </summary>
        private void fSSRS_ReportViewer_Load(object sender, EventArgs e)
        {
            try
            {
                if (isEventlog)
                {
                    // Moving the index from its initial -1 to 0 raises SelectedIndexChanged, whose
                    // case 0 also calls EventLogSummary with the same fields.
                    cbEventLogSelect.SelectedIndex = 0;
                    EventLogSummary(oEventlog, mileage, m_oClientData);
                    // The selector appears only after the summary has been built; if an exception
                    // is thrown before this point it stays hidden.
                    cbEventLogSelect.Visible = true;
                    lblEventlogView.Visible = true;
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Renders the consolidated service agreement for one appointment. ApptID, FeesTotal and
        /// Fees arrive as finished text and go straight into parameters or the data row, while the
        /// periodic, per-service and contract amounts are worked out here from the location's fee
        /// lists for the snapshot's fee group and tax region. Reads the client property, so that
        /// must be set first; any exception is swallowed and the viewer keeps what it showed
        /// before.
        /// </summary>
        public void LeaseAgreement(string ApptID, string FeesTotal, string Fees, cOfflineSnapshotDR snapshot, cLocationDR loc)
        {
            try
            {
                rptViewer.ProcessingMode = ProcessingMode.Local;
                // Local processing renders from the DataTables supplied below; the .rdl file is
                // looked up in the SSRS directory reported by the client data service.
                rptViewer.LocalReport.ReportPath = Path.Combine(m_oClientData.GetSSRSDir(), "Service_Agreement_Consolidated.rdl");
                // Clearing first stops data sources from an earlier report on this viewer from
                // staying registered next to the new ones.
                rptViewer.LocalReport.DataSources.Clear();
                // SetParameters must receive names the .rdl defines. Date is today's short date
                // text in the current culture.
                ReportParameter[] spDbName = new ReportParameter[5];
                spDbName[0] = new ReportParameter();
                spDbName[0].Name = "ConnStrParam";
                spDbName[0].Values.Add("1");
                spDbName[1] = new ReportParameter();
                spDbName[1].Name = "ApptID";
                spDbName[1].Values.Add(ApptID);
                spDbName[2] = new ReportParameter();
                spDbName[2].Name = "FeesTotal";
                spDbName[2].Values.Add(FeesTotal);
                spDbName[3] = new ReportParameter();
                spDbName[3].Name = "Date";
                spDbName[3].Values.Add(System.DateTime.Now.ToShortDateString());
                spDbName[4] = new ReportParameter();
                spDbName[4].Name = "Fees";
                spDbName[4].Values.Add(Fees);
                rptViewer.LocalReport.SetParameters(spDbName);
                // Create our DataTable for the report
                DataTable dtGeneral = new DataTable();
                // create instance of the cReportViewer class
                cReportViewer reportViewer = new cReportViewer();

                // Both fee lists are for the current location. Each lookup below matches a service
                // ID and the snapshot's fee group and takes the first price, so a missing fee
                // yields the default price value.
                List<cFeeListLocClientDR> feeList = client.GetDataStatic().GetFeeList(client.GetLocationIDCur());
                List<cServiceFeeListLocationDR> serviceFeeList = client.GetDataStatic().GetServiceFeeList(client.GetLocationIDCur()).ToList<cServiceFeeListLocationDR>();

                // Rounding to two places uses Math.Round's default round-half-to-even rule, so
                // 12.345 becomes 12.34, and a dollar sign is prefixed.
                string monSvcCost = feeList.Where(x => x.ServiceID == 4 && snapshot.FeeGroupID == x.FeeGroupID).Select(x => x.Price).FirstOrDefault().ToString();
                if (monSvcCost == "")
                    monSvcCost = "0";
                monSvcCost = "$" + Math.Round(Convert.ToDecimal(monSvcCost), 2);

                string reminderCost = feeList.Where(x => x.ServiceID == 11 && snapshot.FeeGroupID == x.FeeGroupID).Select(x => x.Price).FirstOrDefault().ToString();
                // Prices above 1 are divided by 30, so 60 becomes 2 and prints as $2; prices of 1
                // or less pass unchanged into the same rounding.
                if (Convert.ToDecimal(reminderCost) > decimal.One)
                {
                    reminderCost = (Convert.ToDecimal(reminderCost) / 30).ToString();
                }
                if (reminderCost == "")
                    reminderCost = "0";
                reminderCost = "$" + Math.Round(Convert.ToDecimal(reminderCost), 2);

                // This fee and the next follow the same lookup and rounding as the first one,
                // without any division.
                string relMonSvcCost = feeList.Where(x => x.ServiceID == 52 && snapshot.FeeGroupID == x.FeeGroupID).Select(x => x.Price).FirstOrDefault().ToString();
                if (relMonSvcCost == "")
                    relMonSvcCost = "0";
                relMonSvcCost = "$" + Math.Round(Convert.ToDecimal(relMonSvcCost), 2);

                string custToolCost = feeList.Where(x => x.ServiceID == 12 && snapshot.FeeGroupID == x.FeeGroupID).Select(x => x.Price).FirstOrDefault().ToString();
                if (custToolCost == "")
                    custToolCost = "0";
                custToolCost = "$" + Math.Round(Convert.ToDecimal(custToolCost), 2);

                // Get state specific fees
                List<cInvoiceTaxDR> taxes = client.GetDataStatic().GetInvoiceTaxList(client.GetLocationIDCur());
                // Flags whether any tax row exists for the snapshot's region; when none does,
                // salesTax stays 0 and the contract-amount terms below add nothing.
                bool bHasTaxRateSetForRegion = false;
                foreach (cInvoiceTaxDR tax in taxes)
                {
                    if (tax.TaxRegionID == snapshot.RegionID)
                    {
                        bHasTaxRateSetForRegion = true;
                    }
                }

                decimal salesTax = 0;
                if (bHasTaxRateSetForRegion)
                {
                    // The first matching rate is stored as a percentage and divided by 100, so
                    // 7.25 becomes 0.0725.
                    salesTax = taxes.Where(x => x.TaxRegionID == snapshot.RegionID).Select(x => x.Rate).FirstOrDefault();
                    salesTax /= 100;
                }

                // Sums four groups of service-fee links into one amount. Each group filters the
                // location's service-fee list by ServiceID and a set of ServiceID2 values; for
                // each link, the fee-group price of ServiceID2 is looked up and added.
                decimal eachPmtMonitoringFee = 0;
                List<cServiceFeeListLocationDR> setupCosts = serviceFeeList.Where(x => x.ServiceID2 == 181 && x.ServiceID == 4).ToList();
                List<cServiceFeeListLocationDR> installCosts = serviceFeeList.Where(x => (x.ServiceID2 == 172 || x.ServiceID2 == 183 || x.ServiceID2 == 182 || x.ServiceID2 == 151 || x.ServiceID2 == 150 || x.ServiceID2 == 256) && x.ServiceID == 1).ToList();
                List<cServiceFeeListLocationDR> deinstallCosts = serviceFeeList.Where(x => (x.ServiceID2 == 172 || x.ServiceID2 == 183 || x.ServiceID2 == 190 || x.ServiceID2 == 151 || x.ServiceID2 == 150) && x.ServiceID == 3).ToList();
                List<cServiceFeeListLocationDR> contractAmountCosts = serviceFeeList.Where(x => x.ServiceID == 4).ToList();

                foreach (cServiceFeeListLocationDR fee in setupCosts)
                {
                    eachPmtMonitoringFee += feeList.Where(x => x.ServiceID == fee.ServiceID2 && snapshot.FeeGroupID == x.FeeGroupID).Select(x => x.Price).FirstOrDefault();
                }

                foreach (cServiceFeeListLocationDR fee in installCosts)
                {
                    eachPmtMonitoringFee += feeList.Where(x => x.ServiceID == fee.ServiceID2 && snapshot.FeeGroupID == x.FeeGroupID).Select(x => x.Price).FirstOrDefault();
                }

                foreach (cServiceFeeListLocationDR fee in deinstallCosts)
                {
                    eachPmtMonitoringFee += feeList.Where(x => x.ServiceID == fee.ServiceID2 && snapshot.FeeGroupID == x.FeeGroupID).Select(x => x.Price).FirstOrDefault();
                }

                // Contract-amount links are scaled by the sales-tax rate and the program length: a
                // price of 2.50 with rate 0.07 and ProgLen 12 adds 2.10. With no regional tax row
                // all of these terms are zero.
                foreach (cServiceFeeListLocationDR fee in contractAmountCosts)
                {
                    eachPmtMonitoringFee += feeList.Where(x => x.ServiceID == fee.ServiceID2 && snapshot.FeeGroupID == x.FeeGroupID).Select(x => x.Price).FirstOrDefault() * salesTax * snapshot.ProgLen;
                }

                // The total uses the same to-even rounding and goes to the report as text.
                string ContractPmtCost = "$" + Math.Round(eachPmtMonitoringFee, 2);
                // Get Brand/Logo
                string brand = reportViewer.selectBrand(client.GetJurisdictionID());
                string ProgramStartDate = "";

                // MinValue means no start date is set, and the column is left blank rather than
                // showing the minimum date; other dates use the current culture's default date and
                // time text.
                if (snapshot.ProgStartDate != DateTime.MinValue)
                {
                    ProgramStartDate = snapshot.ProgStartDate.ToString();
                }

                // Make list passed by ref to GetVehicleMakeText when the row is built.
                List<cTupleID> vmkname = client.GetDataStatic().GetVehicleMakeList();

                // Add columns to data table
                dtGeneral.Columns.Add("cBrandName");
                // Columns are untyped; Rows.Add fills them by position, so the value order below
                // must follow this column order.
                dtGeneral.Columns.Add("spNameContractor");
                dtGeneral.Columns.Add("spAddress1");
                dtGeneral.Columns.Add("spAddress2");
                dtGeneral.Columns.Add("spCity");
                dtGeneral.Columns.Add("spState");
                dtGeneral.Columns.Add("spZip");
                dtGeneral.Columns.Add("spPhone");
                dtGeneral.Columns.Add("cFirstName");
                dtGeneral.Columns.Add("cLastName");
                dtGeneral.Columns.Add("cClientID");
                dtGeneral.Columns.Add("cAddress1");
                dtGeneral.Columns.Add("cAddress2");
                dtGeneral.Columns.Add("cHomePhone");
                dtGeneral.Columns.Add("cWorkPhone");
                dtGeneral.Columns.Add("cCellPhone");
                dtGeneral.Columns.Add("cLicenseNum");
                dtGeneral.Columns.Add("cProgramStartDate");
                dtGeneral.Columns.Add("vYear");
                dtGeneral.Columns.Add("vManuf");
                dtGeneral.Columns.Add("vModel");
                dtGeneral.Columns.Add("vPlate");
                dtGeneral.Columns.Add("vVIN");
                dtGeneral.Columns.Add("vColor");
                dtGeneral.Columns.Add("fFeesTotal");
                dtGeneral.Columns.Add("spPeriodicPayment2Dec");
                dtGeneral.Columns.Add("spMonitorInterval");
                dtGeneral.Columns.Add("spLossProtection2Dec");
                dtGeneral.Columns.Add("spDeinstallChg2Dec");
                dtGeneral.Columns.Add("fStateFeesAndTaxes");
                dtGeneral.Columns.Add("spEarlyTerminationChg2Dec");

                // Values fill columns by position. The last seven land as follows: FeesTotal in
                // fFeesTotal, monSvcCost in spPeriodicPayment2Dec, MonIntvl in spMonitorInterval,
                // reminderCost in spLossProtection2Dec, relMonSvcCost in spDeinstallChg2Dec,
                // ContractPmtCost in fStateFeesAndTaxes and custToolCost in
                // spEarlyTerminationChg2Dec.
                dtGeneral.Rows.Add(
                    brand,
                    loc.DisplayName,
                    loc.Address1,
                    loc.Address2,
                    loc.City,
                    loc.State,
                    loc.Zip,
                    loc.Phone1,
                    snapshot.FirstName,
                    snapshot.LastName,
                    snapshot.ClientID,
                    snapshot.HomeAddr1,
                    snapshot.HomeAddr2,
                    snapshot.HomePhone,
                    snapshot.WorkPhone,
                    snapshot.CellPhone,
                    snapshot.DLNum,
                    ProgramStartDate,
                     snapshot.VehYear,
                    client.GetDataStatic().GetVehicleMakeText((VehicleMakeID)snapshot.VehicleMakeID, ref vmkname),
                     snapshot.Model,
                     snapshot.LicensePlate,
                     snapshot.VIN,
                     snapshot.Color,
                    FeesTotal,
                    monSvcCost,
                     snapshot.MonIntvl,
                    reminderCost, relMonSvcCost, ContractPmtCost, custToolCost);

                // The dataset name must match the dataset declared in
                // Service_Agreement_Consolidated.rdl. Refresh repaints the control; RefreshReport
                // processes the report with the new data.
                ReportDataSource a = new ReportDataSource("doc_appt_general", dtGeneral);
                rptViewer.LocalReport.DataSources.Add(a);
                rptViewer.Refresh();
                rptViewer.RefreshReport();
            }
            catch (Exception e)
            {
            }
        }

        /// <summary>
        /// Builds the summary view of an event log. One pass over the events formats each value,
        /// sorts notable events into labelled summary rows and counts starts, passed tests,
        /// warnings and violations; a second table holds one header row with the client, device and
        /// totals. The parameters mileage and m_oClientData hide the same-named fields, while the
        /// client names come from the fields. Exceptions are logged through the parameter.
        /// </summary>
        public void EventLogSummary(cEventLogSerializable log, int mileage, IClientData m_oClientData)
        {
            try
            {
                rptViewer.ProcessingMode = ProcessingMode.Local;
                rptViewer.LocalReport.ReportPath = Path.Combine(m_oClientData.GetSSRSDir(), "Eventlog_Summary_Offline.rdl");
                rptViewer.LocalReport.DataSources.Clear();
                // The parameters here and below are fixed; the data the report shows comes from
                // the two tables registered at the end.
                ReportParameterInfoCollection rptParams = rptViewer.LocalReport.GetParameters();
                ReportParameter[] spDbName = new ReportParameter[2];
                spDbName[0] = new ReportParameter();
                spDbName[0].Name = "ConnStrParam";
                spDbName[0].Values.Add("1");
                spDbName[1] = new ReportParameter();
                spDbName[1].Name = "logid";
                spDbName[1].Values.Add("1");
                rptViewer.LocalReport.SetParameters(spDbName);
                // The log span comes from the first and last entries in list order, not from the
                // earliest and latest timestamps. Converting a DateTimeOffset to its own offset
                // leaves it unchanged, so DateTime is the clock time as stored in the log, with no
                // shift to this machine's zone.
                DateTimeOffset beginDate = log.Events.FirstOrDefault().EventDate;
                DateTime firstEventDate = beginDate.ToOffset(log.Events.FirstOrDefault().EventDate.Offset).DateTime;
                DateTimeOffset endDate = log.Events.LastOrDefault().EventDate;
                DateTime lastEventDate = endDate.ToOffset(log.Events.LastOrDefault().EventDate.Offset).DateTime;
                DateTimeOffset serviceDate = log.ServiceDate;
                // The service date is read the same way, at its stored offset.
                DateTime service_date = serviceDate.ToOffset(log.ServiceDate.Offset).DateTime;

                // Header counters. Only the switch below changes them, and no case there
                // increments TOTAL_FAILS, so that column is 0 in this view.
                int ENGINE_STARTS = 0;
                int TOTAL_TESTS = 0;
                int TOTAL_WARNS = 0;
                int TOTAL_FAILS = 0;
                int TOTAL_VIOLATIONS = 0;

                // Summary rows carry a category label that groups them in the report, the event
                // time as a typed DateTime so sorting is chronological, the description, and the
                // formatted value.
                DataTable dtEvtSummary= new DataTable();
                dtEvtSummary.Columns.Add("summarydesc");
                dtEvtSummary.Columns.Add("evtdt", typeof(DateTime));
                dtEvtSummary.Columns.Add("evtdesc");
                dtEvtSummary.Columns.Add("evtval");

                // Each event's value is formatted first; the switch then decides whether the event
                // becomes a summary row and which counter it feeds.
                foreach (SerializableEventLogDetailItem item in log.Events)
                {
                    DateTimeOffset eventDateTime = item.EventDate;
                    DateTime event_date = eventDateTime.ToOffset(item.EventDate.Offset).DateTime;
                    String strEventValue = "";
                    // Values are formatted only when cNull.IsNumeric accepts them; otherwise the
                    // row gets an empty value.
                    if (cNull.IsNumeric(item.EventValue))
                    {
                        decimal d = cNull.ToSysDecimal(item.EventValue);
                        // Threshold for BlowEvents codes. With a level of 0.020, a value of 0.015
                        // prints 0.000 and 0.034 prints 0.034.
                        double filter_Level = (double)m_oClientData.GetJurDO().BrACFilterLevel;
                        
                        if (BlowEvents.Contains(item.EventCode))
                        {
                            if (item.EventValue < filter_Level)
                            {
                                strEventValue = "0.000";
                            }
                            else
                            {
                                strEventValue = ((double)item.EventValue).ToString("0.000");
                            }                            
                        }
                        else
                        {
                            // Other values are chosen by the length of their default text. Two to
                            // four characters not starting with 0 are shown as is, so 12.5 stays
                            // "12.5"; an exact zero shows nothing; everything else uses #0.000, so
                            // 7 becomes "7.000" and 0.045 stays "0.045".
                            if (item.EventValue.ToString().Length > 1 && item.EventValue.ToString().Length < 5 && !item.EventValue.ToString().StartsWith("0"))
                            {
                                strEventValue = item.EventValue.ToString();
                            }
                            else if (item.EventValue == 0.0)
                            {
                                strEventValue = "";
                            }
                            else
                            {
                                strEventValue = ((double)item.EventValue).ToString("#0.000");
                            }
                        }
                    }

                    // The numeric code is cast to EventLogCodeID. Codes with no case fall to
                    // default and add neither a row nor a count, and the log-on, log-off and
                    // password-reset codes are listed only to be ignored.
                    switch ((EventLogCodeID)item.EventCode)
                    {
                        case EventLogCodeID.Logout:
                        case EventLogCodeID.Logon:
                        case EventLogCodeID.PwdResetEsc:
                            break;
                        // These three codes each add one engine start and no row.
                        case EventLogCodeID.PwrOn:
                        case EventLogCodeID.StartAttempt:
                        case EventLogCodeID.StartPwrOn:
                            ENGINE_STARTS += 1;
                            break;
                        // Passing start, FSA start and retest results each add one test and no
                        // row.
                        case EventLogCodeID.StartPass:
                        case EventLogCodeID.FSAStartPass:
                        case EventLogCodeID.RetestPass:
                            TOTAL_TESTS += 1;
                            break;
                        // Warning-level tests get a row and add to TotalWarns.
                        case EventLogCodeID.BreathTestWarn:
                            dtEvtSummary.Rows.Add("BrAC tests above warn, below fail", event_date, item.EventDescription, strEventValue);
                            TOTAL_WARNS += 1;
                            break;
                        // Fail attempts and high-BrAC lockouts get rows under their own labels but
                        // add to no counter.
                        case EventLogCodeID.BreathTestFailAttempt:
                            dtEvtSummary.Rows.Add("BrAC tests  at the fail level or higher", event_date, item.EventDescription, strEventValue);
                            break;
                        case EventLogCodeID.HighBrAC:
                            dtEvtSummary.Rows.Add("High BrAC lockouts", event_date, item.EventDescription, strEventValue);
                            break;
                        // From here, each violation code adds a row under its category label and
                        // one to TOTAL_VIOLATIONS. Several codes share a label so the report
                        // groups them; StartFail, FSAStartFail and StartNoViolationCode all appear
                        // under Start violations.
                        case EventLogCodeID.BreathTestFail:
                            dtEvtSummary.Rows.Add("High BrAC violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.StartFail:
                            dtEvtSummary.Rows.Add("Start violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.RetestFail:
                            dtEvtSummary.Rows.Add("Retest violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.LockoutFailAttempt:
                            dtEvtSummary.Rows.Add("Lockout violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.DisconnectViolation:
                            dtEvtSummary.Rows.Add("Disconnect violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.PowerOnTooManyTestFailures:
                            dtEvtSummary.Rows.Add("Too many fails violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.RunningFeatureTooManyTestFailures:
                            // Both running-feature too-many-failure codes share the Retest
                            // violations label with RetestFail.
                            dtEvtSummary.Rows.Add("Retest violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.RunningFeatureTooManyClientTSTFailures:
                            dtEvtSummary.Rows.Add("Retest violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.HolderDisconnectViolation:
                            dtEvtSummary.Rows.Add("Disconnect violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.FSAStartFail:
                            dtEvtSummary.Rows.Add("Start violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.StartNoViolationCode:
                            dtEvtSummary.Rows.Add("Start violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        // The holder start and retest test-failure codes, and the holder
                        // missed-retest codes further down, all share the Start test violations
                        // label.
                        case EventLogCodeID.HolderStartTSTFailViolation:
                            dtEvtSummary.Rows.Add("Start test violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.HolderRetestTSTFailViolation:
                            dtEvtSummary.Rows.Add("Start test violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.MissedRetestViolation:
                            dtEvtSummary.Rows.Add("Retest violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        // AlarmNoReset is grouped with retest violations.
                        case EventLogCodeID.AlarmNoReset:
                            dtEvtSummary.Rows.Add("Retest violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.RunningFeatureMissedRetest1:
                            dtEvtSummary.Rows.Add("Retest violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.RunningFeatureMissedRetest2:
                            dtEvtSummary.Rows.Add("Retest violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.HolderStartMissedRetest1Viol_ServiceRstPend:
                            dtEvtSummary.Rows.Add("Start test violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.HolderStartMissedRetest1Viol_ServiceRstReq:
                            dtEvtSummary.Rows.Add("Start test violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.HolderStartTSTFail_AwaitingServiceRestart:
                            dtEvtSummary.Rows.Add("Start test violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.RunningFeatureMissedRetest1ViolationAndHorn:
                            dtEvtSummary.Rows.Add("Retest violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.RunningFeatureMissedRetest2ViolationAndHorn:
                            dtEvtSummary.Rows.Add("Retest violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.LockoutViolation:
                            dtEvtSummary.Rows.Add("Lockout violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        // Captive resets are listed as power disconnects without counting as a
                        // violation, unlike PowerOnMECondition below.
                        case EventLogCodeID.CaptiveReset:
                            dtEvtSummary.Rows.Add("Power disconnects", event_date, item.EventDescription, strEventValue);
                            break;
                        case EventLogCodeID.PowerOnMECondition:
                            dtEvtSummary.Rows.Add("Power violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        // The log-on and holder disconnect variants, and ClientAtTOCDisconnect
                        // below, join the Disconnect violations group.
                        case EventLogCodeID.DisconnectViolationLogon:
                            dtEvtSummary.Rows.Add("Disconnect violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        case EventLogCodeID.DisconnectViolation_HolderDisconnect:
                            dtEvtSummary.Rows.Add("Disconnect violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        // Rejected language-change entries are ignored.
                        case EventLogCodeID.LanguageChgEntryNotAccepted:
                            break;
                        case EventLogCodeID.ClientAtTOCDisconnect:
                            dtEvtSummary.Rows.Add("Disconnect violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        // Initial breath-test failures get their own category and count as
                        // violations.
                        case EventLogCodeID.InitialBreathTestFail:
                            dtEvtSummary.Rows.Add("Initial tests violations", event_date, item.EventDescription, strEventValue);
                            TOTAL_VIOLATIONS += 1;
                            break;
                        // FeatureLLFErrorBeg and FeatureLLFErrorEnd both appear under Temporary
                        // lockouts and add to no counter.
                        case EventLogCodeID.FeatureLLFErrorBeg:
                            dtEvtSummary.Rows.Add("Temporary lockouts", event_date, item.EventDescription, strEventValue);
                            break;
                        case EventLogCodeID.FeatureLLFErrorEnd:
                            dtEvtSummary.Rows.Add("Temporary lockouts", event_date, item.EventDescription, strEventValue);
                            break;
                        default:
                            break;
                    }
                }

                // Sets the default view of the summary table to chronological order.
                DataView dvEvtSum = dtEvtSummary.DefaultView;
                dvEvtSum.Sort = "evtdt ASC";

                // One-row header table; its columns match the header in PhotoSummaryEventlog,
                // which registers it under the same dataset name.
                DataTable dtEventlogDetail = new DataTable();
                dtEventlogDetail.Columns.Add("Mileage");
                dtEventlogDetail.Columns.Add("ServiceDate");
                dtEventlogDetail.Columns.Add("FirstName");
                dtEventlogDetail.Columns.Add("LastName");
                dtEventlogDetail.Columns.Add("LogBeginDt");
                dtEventlogDetail.Columns.Add("LogEndDt");
                dtEventlogDetail.Columns.Add("SerialNumber");
                dtEventlogDetail.Columns.Add("Relay_Serial");
                dtEventlogDetail.Columns.Add("DisplayDescription");
                dtEventlogDetail.Columns.Add("EngineStarts");
                dtEventlogDetail.Columns.Add("TotalTests");
                dtEventlogDetail.Columns.Add("TotalWarns");
                dtEventlogDetail.Columns.Add("TotalFails");
                dtEventlogDetail.Columns.Add("TotalEvents");
                dtEventlogDetail.Columns.Add("TotalViolations");

                if (log.HandsetSerialNumber.StartsWith("FI") || log.HandsetSerialNumber.StartsWith("FC"))
                {
                    // TotalEvents counts every event in the log, including those the switch
                    // ignores.
                    dtEventlogDetail.Rows.Add(mileage.ToString(),
                    service_date,
                    sClientFirstName,
                    sClientLastName,
                    firstEventDate,
                    lastEventDate,
                    log.HandsetSerialNumber,
                    log.RelaySerialNumber,
                    log.HandsetFirmwareVersion,
                    ENGINE_STARTS,
                    TOTAL_TESTS,
                    TOTAL_WARNS,
                    TOTAL_FAILS,
                    log.Events.Count,
                    TOTAL_VIOLATIONS);
                }
                else
                {
                    dtEventlogDetail.Rows.Add(mileage.ToString(),
                    service_date,
                    sClientFirstName,
                    sClientLastName,
                    firstEventDate,
                    lastEventDate,
                    log.HandsetSerialNumber,
                    log.RelaySerialNumber,
                    Math.Floor(Convert.ToDouble(log.HandsetFirmwareVersion) / 10.0),
                    ENGINE_STARTS,
                    TOTAL_TESTS,
                    TOTAL_WARNS,
                    TOTAL_FAILS,
                    log.Events.Count,
                    TOTAL_VIOLATIONS);
                }

                // Both dataset names must match those declared in Eventlog_Summary_Offline.rdl.
                ReportDataSource rptName = new ReportDataSource("usp_Rpt_EvtLogDetail_Client", dtEventlogDetail);
                ReportDataSource rptName2 = new ReportDataSource("usp_Rpt_VA_Summary_Details", dtEvtSummary);
                rptViewer.LocalReport.DataSources.Add(rptName2);
                rptViewer.LocalReport.DataSources.Add(rptName);
                rptViewer.Refresh();
                rptViewer.RefreshReport();
            }
            catch (Exception ex)
            {
                m_oClientData.WriteLLF("EventLogSummary failed. Exception: " + ex.ToString());
            }
        }

        /// <summary>
        /// Builds the full event-log view: a one-row header like the summary's but without service
        /// date or totals, and one row per event except code 16383. Values are formatted like the
        /// summary, with two additions: codes in PlusData.CalEvents on FI or FC handsets are shown
        /// divided by 1000, and codes outside cReportViewer.k_EventsWithValues get an empty value.
        /// There is no IsNumeric check in this pass.
        /// </summary>
        public void FullEventlog(cEventLogSerializable log, int mileage, IClientData m_oClientData)
        {
            try
            {
                rptViewer.ProcessingMode = ProcessingMode.Local;
                rptViewer.LocalReport.ReportPath = Path.Combine(m_oClientData.GetSSRSDir(), "Full_Eventlog_Offline.rdl");

                rptViewer.LocalReport.DataSources.Clear();
                ReportParameterInfoCollection rptParams = rptViewer.LocalReport.GetParameters();

                // Same fixed parameter names and values as the summary view.
                ReportParameter[] spDbName = new ReportParameter[2];
                spDbName[0] = new ReportParameter();
                spDbName[0].Name = "ConnStrParam";
                spDbName[0].Values.Add("1");
                spDbName[1] = new ReportParameter();
                spDbName[1].Name = "logid";
                spDbName[1].Values.Add("1");
                rptViewer.LocalReport.SetParameters(spDbName);

                DataTable dtEventlogDetail = new DataTable();
                // Span dates come from the first and last entries in list order, kept at their
                // stored offsets as in the summary.
                DateTimeOffset beginDate = log.Events.FirstOrDefault().EventDate;
                DateTime firstEventDate = beginDate.ToOffset(log.Events.FirstOrDefault().EventDate.Offset).DateTime;
                DateTimeOffset endDate = log.Events.LastOrDefault().EventDate;
                DateTime lastEventDate = endDate.ToOffset(log.Events.LastOrDefault().EventDate.Offset).DateTime;

                // Eight header columns, filled by position by the row below.
                dtEventlogDetail.Columns.Add("Mileage");
                dtEventlogDetail.Columns.Add("FirstName");
                dtEventlogDetail.Columns.Add("LastName");
                dtEventlogDetail.Columns.Add("LogBeginDt");
                dtEventlogDetail.Columns.Add("LogEndDt");
                dtEventlogDetail.Columns.Add("SerialNumber");
                dtEventlogDetail.Columns.Add("Relay_Serial");
                dtEventlogDetail.Columns.Add("DisplayDescription");
                // Same firmware rule as the summary header: FI or FC serials show the text, others
                // floor(version / 10).
                if (log.HandsetSerialNumber.StartsWith("FI") || log.HandsetSerialNumber.StartsWith("FC"))
                {
                    dtEventlogDetail.Rows.Add(mileage.ToString(),
                    sClientFirstName,
                    sClientLastName,
                    firstEventDate, lastEventDate,
                    log.HandsetSerialNumber,
                    log.RelaySerialNumber,
                    log.HandsetFirmwareVersion);
                }
                else
                {
                    dtEventlogDetail.Rows.Add(mileage.ToString(),
                    sClientFirstName,
                    sClientLastName,
                    firstEventDate, lastEventDate,
                    log.HandsetSerialNumber,
                    log.RelaySerialNumber,
                    Math.Floor(Convert.ToDouble(log.HandsetFirmwareVersion) / 10.0));
                }

                DataTable dtEvtLogDetail = new DataTable();
                // evtdt is typed as DateTime so the sort below orders by time, not by text.
                dtEvtLogDetail.Columns.Add("evtdt", typeof(System.DateTime));
                dtEvtLogDetail.Columns.Add("evtdesc");
                dtEvtLogDetail.Columns.Add("evtval");

                foreach (SerializableEventLogDetailItem item in log.Events)
                {
                    DateTimeOffset eventDateTime = item.EventDate;
                    DateTime event_date = eventDateTime.ToOffset(item.EventDate.Offset).DateTime;

                    if (item.EventCode == 16383) // this is an error, so skip it
                    {
                        continue;
                    }

                    decimal d = cNull.ToSysDecimal(item.EventValue);
                    double filter_level = (double)m_oClientData.GetJurDO().BrACFilterLevel;
            
                    // Rows are picked in this order: BlowEvents first, then PlusData.CalEvents for
                    // FI and FC handsets, then everything else.
                    if (BlowEvents.Contains(item.EventCode))
                        {
                            // Below the filter level the value prints 0.000; otherwise three
                            // decimals, so 0.034 prints 0.034.
                            if (item.EventValue < filter_level)
                            {
                                dtEvtLogDetail.Rows.Add(event_date, item.EventDescription, "0.000");
                            }
                            else
                            {
                                dtEvtLogDetail.Rows.Add(event_date, item.EventDescription, ((double)item.EventValue).ToString("0.000"));
                            }
                        }
                        else if (PlusData.CalEvents.Contains(item.EventCode) && (log.HandsetSerialNumber.StartsWith("FI") || log.HandsetSerialNumber.StartsWith("FC")))
                        {
                            // Dividing by 1000 with three decimals turns a stored 34 into 0.034.
                            dtEvtLogDetail.Rows.Add(event_date, item.EventDescription, ((double)item.EventValue / 1000.0).ToString("0.000"));
                        }
                        else
                        {
                            // Only codes listed in cReportViewer.k_EventsWithValues show a value.
                            // Two-to-four-character values without a leading zero pass through
                            // unformatted; others use #0.000, so here a zero prints 0.000 instead
                            // of nothing as in the summary.
                            if (cReportViewer.k_EventsWithValues.Contains(item.EventCode))
                            {
                                if (item.EventValue.ToString().Length > 1 && item.EventValue.ToString().Length < 5 && !item.EventValue.ToString().StartsWith("0"))
                                {
                                    dtEvtLogDetail.Rows.Add(event_date, item.EventDescription, item.EventValue);
                                }
                                else
                                {
                                    dtEvtLogDetail.Rows.Add(event_date, item.EventDescription, ((double)item.EventValue).ToString("#0.000"));
                                }
                            }
                            else
                            {
                                // Codes without values still get a row, with an empty value
                                // column.
                                dtEvtLogDetail.Rows.Add(event_date, item.EventDescription, "");
                            }
                        }
                }

                // Default view sorted by event time; both dataset names below must match
                // Full_Eventlog_Offline.rdl.
                DataView dvDtEvtDetail = dtEvtLogDetail.DefaultView;
                dvDtEvtDetail.Sort = "evtdt ASC";
                ReportDataSource rptName = new ReportDataSource("usp_Rpt_EvtLogDetail_Client", dtEventlogDetail);
                ReportDataSource rptName2 = new ReportDataSource("usp_Rpt_EvtLogDetail", dtEvtLogDetail);
                rptViewer.LocalReport.DataSources.Add(rptName2);
                rptViewer.LocalReport.DataSources.Add(rptName);
                rptViewer.Refresh();
                rptViewer.RefreshReport();
            }
            catch (Exception ex)
            {
                m_oClientData.WriteLLF("FullEventLog failed. Exception: " + ex.ToString());
            }

        }

        /// <summary>
        /// Builds the photo summary: a header row, an optional client picture, and one row per
        /// event that carries an image. Each image is decoded from its bytes and written as a .bmp
        /// in the log-photos folder, and the report loads the files through file URIs. Files are
        /// named by client ID and photo number and overwritten on each run, so views of two logs
        /// for the same client reuse the same file names.
        /// </summary>
        public void PhotoSummaryEventlog(cEventLogSerializable log, int mileage, IClientData m_oClientData)
        {
            try
            {
                rptViewer.ProcessingMode = ProcessingMode.Local;
                rptViewer.LocalReport.ReportPath = Path.Combine(m_oClientData.GetSSRSDir(), "Eventlog_Summary_Photo_Offline.rdl");
                rptViewer.LocalReport.DataSources.Clear();

                // This report takes only the logid parameter.
                ReportParameter[] rptParam = new ReportParameter[1];
                rptParam[0] = new ReportParameter();
                rptParam[0].Name = "logid";
                rptParam[0].Values.Add("1");
                rptViewer.LocalReport.EnableExternalImages = true;
                rptViewer.LocalReport.SetParameters(rptParam);
                images = new List<cEventLogPhotoDR>();

                // Span and service dates are read as in the summary: first and last list entries,
                // kept at their stored offsets.
                DateTimeOffset beginDate = log.Events.FirstOrDefault().EventDate;
                DateTime firstEventDate = beginDate.ToOffset(log.Events.FirstOrDefault().EventDate.Offset).DateTime;
                DateTimeOffset endDate = log.Events.LastOrDefault().EventDate;
                DateTime lastEventDate = endDate.ToOffset(log.Events.LastOrDefault().EventDate.Offset).DateTime;
                DateTimeOffset serviceDate = log.ServiceDate;
                DateTime service_date = serviceDate.ToOffset(log.ServiceDate.Offset).DateTime;

                // CreateDirectory also creates any missing parent folders.
                if (!Directory.Exists(m_oClientData.GetLogPhotosDir()))
                {
                    Directory.CreateDirectory(m_oClientData.GetLogPhotosDir());
                }

                // Nothing in this method changes these counters, so the header reports 0 for
                // engine starts, tests, warnings, fails and violations; only TotalEvents reflects
                // the log.
                int ENGINE_STARTS = 0;
                int TOTAL_TESTS = 0;
                int TOTAL_WARNS = 0;
                int TOTAL_FAILS = 0;
                int TOTAL_VIOLATIONS = 0;

                DataTable dtEventlogDetail = new DataTable();
                dtEventlogDetail.Columns.Add("Mileage");
                dtEventlogDetail.Columns.Add("ServiceDate");
                dtEventlogDetail.Columns.Add("FirstName");
                dtEventlogDetail.Columns.Add("LastName");
                dtEventlogDetail.Columns.Add("LogBeginDt");
                dtEventlogDetail.Columns.Add("LogEndDt");
                dtEventlogDetail.Columns.Add("SerialNumber");
                dtEventlogDetail.Columns.Add("Relay_Serial");
                dtEventlogDetail.Columns.Add("DisplayDescription");
                dtEventlogDetail.Columns.Add("EngineStarts");
                dtEventlogDetail.Columns.Add("TotalTests");
                dtEventlogDetail.Columns.Add("TotalWarns");
                dtEventlogDetail.Columns.Add("TotalFails");
                dtEventlogDetail.Columns.Add("TotalEvents");
                dtEventlogDetail.Columns.Add("TotalViolations");

                // Same firmware rule as the other views: FI or FC serials show the text, others
                // floor(version / 10).
                if (log.HandsetSerialNumber.StartsWith("FI") || log.HandsetSerialNumber.StartsWith("FC"))
                {
                    dtEventlogDetail.Rows.Add(mileage.ToString(),
                    service_date,
                    sClientFirstName,
                    sClientLastName,
                    firstEventDate,
                    lastEventDate,
                    log.HandsetSerialNumber,
                    log.RelaySerialNumber,
                    log.HandsetFirmwareVersion,
                    ENGINE_STARTS,
                    TOTAL_TESTS,
                    TOTAL_WARNS,
                    TOTAL_FAILS,
                    log.Events.Count,
                    TOTAL_VIOLATIONS);
                }
                else
                {
                    dtEventlogDetail.Rows.Add(mileage.ToString(),
                    service_date,
                    sClientFirstName,
                    sClientLastName,
                    firstEventDate,
                    lastEventDate,
                    log.HandsetSerialNumber,
                    log.RelaySerialNumber,
                    Math.Floor(Convert.ToDouble(log.HandsetFirmwareVersion) / 10.0),
                    ENGINE_STARTS,
                    TOTAL_TESTS,
                    TOTAL_WARNS,
                    TOTAL_FAILS,
                    log.Events.Count,
                    TOTAL_VIOLATIONS);
                }

                // Numbers saved photos. It advances only after a photo is added, so when a save
                // fails the next photo reuses that number.
                int i = 0;
                foreach (SerializableEventLogDetailItem item in log.Events)
                {
                    if (item.HasImage)
                    {
                        cEventLogPhotoDR photo = new cEventLogPhotoDR();

                        // File names combine client ID and photo number, for example 4711_0.bmp
                        // and 4711_1.bmp.
                        string FilePath = Path.Combine(m_oClientData.GetLogPhotosDir(), log.ClientID + "_" + i.ToString() + ".bmp");
                        // Path, description, time and value are set only when the value is
                        // numeric; otherwise the photo is still added with those fields at their
                        // defaults.
                        if (cNull.IsNumeric(item.EventValue))
                        {
                            decimal d = cNull.ToSysDecimal(item.EventValue);
                            double filter_level = (double)m_oClientData.GetJurDO().BrACFilterLevel;

                            // Value formatting mirrors EventLogSummary: BlowEvents values clamp to
                            // 0.000 below the filter level, other values follow the length rule.
                            // EvtDt is the DateTime of the stored offset, so no zone shift.
                            if (BlowEvents.Contains(item.EventCode))
                            {
                                photo.FilePath = FilePath;
                                photo.EvtDesc = item.EventDescription;
                                photo.EvtDt = item.EventDate.DateTime;
                                if (item.EventValue < filter_level)
                                {
                                    photo.EvtVal = "0.000";
                                }
                                else
                                {
                                    photo.EvtVal = ((double)item.EventValue).ToString("0.000");
                                }
                            }
                            else
                            {
                                if (item.EventValue.ToString().Length > 1 && item.EventValue.ToString().Length < 5 && !item.EventValue.ToString().StartsWith("0"))
                                {
                                    photo.FilePath = FilePath;
                                    photo.EvtDesc = item.EventDescription;
                                    photo.EvtDt = item.EventDate.DateTime;
                                    photo.EvtVal = item.EventValue.ToString();
                                }
                                else if (item.EventValue == 0.0)
                                {
                                    photo.FilePath = FilePath;
                                    photo.EvtDesc = item.EventDescription;
                                    photo.EvtDt = item.EventDate.DateTime;
                                    photo.EvtVal = "";
                                }
                                else
                                {
                                    photo.FilePath = FilePath;
                                    photo.EvtDesc = item.EventDescription;
                                    photo.EvtDt = item.EventDate.DateTime;
                                    photo.EvtVal = ((double)item.EventValue).ToString("#0.000");
                                }
                            }
                        }

                        // An older file with the same name is removed before writing.
                        if (File.Exists(FilePath))
                        {
                            File.Delete(FilePath);
                        }

                        // Image.FromStream decodes the stored bytes; the using block disposes the
                        // image even when saving fails.
                        using (Image image = Image.FromStream(new MemoryStream(item.EventImage.ImageData)))
                        {
                            try
                            {

                                image.Save(FilePath, System.Drawing.Imaging.ImageFormat.Bmp);
                                image.Dispose();
                            }
                            catch (Exception e)
                            {
                                // A failed save skips this photo: continue leaves the using block
                                // and moves to the next event, so no row is added and no number is
                                // used.
                                continue;
                            }
                        }

                        // Added whether or not the value was numeric.
                        images.Add(photo);
                        i++;
                    }
                }

                // The client picture is optional; when present it is saved as
                // ClientID_ClientImage.bmp in the same folder.
                if (log.ClientImage != null)
                {
                    ClientImageFileName = Path.Combine(m_oClientData.GetLogPhotosDir(), log.ClientID + "_ClientImage.bmp");
                    if (File.Exists(ClientImageFileName))
                    {
                        File.Delete(ClientImageFileName);
                    }

                    using (Image image = Image.FromStream(new MemoryStream(log.ClientImage)))
                    {
                        try
                        {
                            image.Save(ClientImageFileName, System.Drawing.Imaging.ImageFormat.Bmp);
                            image.Dispose();
                        }
                        catch (Exception e)
                        {
                            // Clearing the name on failure keeps the client-image dataset empty.
                            ClientImageFileName = "";
                        }
                    }
                }

                // Create dataset for client image
                DataTable dtClientImage = new DataTable();
                // Zero or one row; the report reads the file URI from the filepath column.
                dtClientImage.Columns.Add("filepath");
                if (ClientImageFileName != "")
                {
                    dtClientImage.Rows.Add("file:///" + ClientImageFileName);
                }

                // Create dataset to display photos with event descriptions
                DataTable dtPhotoDetails = new DataTable();
                // Typed columns keep EvtDt sortable as a date in the view below.
                dtPhotoDetails.Columns.Add("EvtDt", typeof(System.DateTime));
                dtPhotoDetails.Columns.Add("EvtDesc", typeof(String));
                dtPhotoDetails.Columns.Add("photopath", typeof(String));
                dtPhotoDetails.Columns.Add("EvtVal", typeof(String));

                foreach (cEventLogPhotoDR photo in images)
                {
                    // One report row per saved photo, in the order the photos were added.
                    dtPhotoDetails.Rows.Add(photo.EvtDt, photo.EvtDesc, "file:///" + photo.FilePath, photo.EvtVal);
                }

                DataView dvPhotoTable = dtPhotoDetails.DefaultView;
                dvPhotoTable.Sort = "EvtDt ASC";

                // All three dataset names must match Eventlog_Summary_Photo_Offline.rdl; the
                // header uses the same name as in the other event-log views.
                ReportDataSource dataSetMainTable = new ReportDataSource("usp_Rpt_EvtLogDetail_Client", dtEventlogDetail);
                ReportDataSource dataSetClientImage = new ReportDataSource("ClientImgDataSet", dtClientImage);
                ReportDataSource dataSetPhotoDetails = new ReportDataSource("LogPhotos", dtPhotoDetails);

                rptViewer.LocalReport.DataSources.Add(dataSetMainTable);
                rptViewer.LocalReport.DataSources.Add(dataSetClientImage);
                rptViewer.LocalReport.DataSources.Add(dataSetPhotoDetails);
                rptViewer.Refresh();
                rptViewer.RefreshReport();
            }
            catch (Exception e)
            {
                m_oClientData.WriteLLF("PhotoSummaryEventLog failed. Exception: " + e.ToString());
            }
        }

        /// <summary>
        /// Renders the unauthorized-removal notice from the snapshot and location, with today's
        /// short date in the de-install date column. Reads the m_oClientData field, so client must
        /// be set first; exceptions are swallowed.
        /// </summary>
        public void FLUnauthorizedRemoval(cOfflineSnapshotDR snapshot, cLocationDR loc)
        {
            try
            {
                rptViewer.ProcessingMode = ProcessingMode.Local;
                rptViewer.LocalReport.ReportPath = Path.Combine(m_oClientData.GetSSRSDir(), "FL_Unauthorized_Removal.rdl");
                rptViewer.LocalReport.DataSources.Clear();
                // 'add parameters to database stored procedures
                ReportParameter[] spDbName = new ReportParameter[2];
                // Both parameters are fixed at "1"; the notice's data comes from the one-row table
                // below.
                spDbName[0] = new ReportParameter();
                spDbName[0].Name = "ConnStrParam";
                spDbName[0].Values.Add("1");
                spDbName[1] = new ReportParameter();
                spDbName[1].Name = "ApptID";
                spDbName[1].Values.Add("1");
                rptViewer.LocalReport.SetParameters(spDbName);

                DataTable dtFLcompliance = new DataTable();

                dtFLcompliance.Columns.Add("cFirstName");
                dtFLcompliance.Columns.Add("cMiddleName");
                dtFLcompliance.Columns.Add("cLastName");
                dtFLcompliance.Columns.Add("cProgramEndDate");
                dtFLcompliance.Columns.Add("uDeIsntallDate");
                dtFLcompliance.Columns.Add("spName");

                // Values fill the six columns in order; ProgEndDate uses the current culture's
                // default date and time text.
                dtFLcompliance.Rows.Add(snapshot.FirstName,
                    snapshot.MidName,
                    snapshot.LastName,
                    snapshot.ProgEndDate.ToString(),
                    System.DateTime.Now.ToShortDateString(),
                    loc.DisplayName);

                // Dataset name expected by FL_Unauthorized_Removal.rdl.
                ReportDataSource apptsDataSet = new ReportDataSource("doc_apptgeneral", dtFLcompliance);
                rptViewer.LocalReport.DataSources.Add(apptsDataSet);
                rptViewer.Refresh();
                rptViewer.RefreshReport();
            }
            catch (Exception ex)
            {

            }

        }

        /// <summary>
        /// Builds the English invoice. It gathers state options, an MA flag, dates in the
        /// configured regional format, device type, brand contact data and coupon rules, then fills
        /// one general row plus payment, service-line and direct-charge tables. Data comes from the
        /// m_oClientData field; the client parameter is only passed on when retrying.
        /// iReportSection advances after each stage so the logged value shows where a failure
        /// happened.
        /// </summary>
        public void LoadInvoiceEN(cOfflineSnapshotDR snapshot, cLocationDR loc, cInvoice inv, IClientData client, cOfflineAppointmentSnapshotDR appt, bool bActiveCard, decimal dValueChargedTonight, bool bIsFranchise, cAppointment oNextAppointment)
        {
            // Stage counter for the failure log. A logged 3, for example, means the options and MA
            // steps finished and the failure came while formatting the invoice date.
            int iReportSection = 0;
            try
            {
                rptViewer.ProcessingMode = ProcessingMode.Local;
                rptViewer.LocalReport.ReportPath = Path.Combine(m_oClientData.GetSSRSDir(), "Invoice_EN_Client.rdl");
                rptViewer.LocalReport.DataSources.Clear();


                // The new cClient is replaced by the local lookup for the invoice's client at the
                // current location.
                cClient client_data = new cClient();
                String service_reminder_period = "";
                String grace_service_period = "";

                // Make list passed by ref to GetVehicleMakeText when the row is built.
                List<cTupleID> vmkname = m_oClientData.GetDataStatic().GetVehicleMakeList();

                // Get State Specific Options    
                client_data = m_oClientData.GetClientLocal(cNull.ToSysInt64(inv.ClientID), m_oClientData.GetLocationIDCur());

                // cNull.ToSysInt32 is given -1 as its fallback before the options lookup for the
                // current location.
                int unified_option_id = cNull.ToSysInt32(client_data.UnifiedOptionID, -1);
                SortedDictionary<String, object> stateOptions = Options.GetAllOptions(unified_option_id, (int)(m_oClientData.GetLocationIDCur()));
                iReportSection++;

                // Both periods are read from the state options by exact key. A default
                // KeyValuePair means the key was absent, and the period stays empty.
                if (stateOptions != null && stateOptions.Count > 0)
                {
                    KeyValuePair<String, object> grace_period = stateOptions.Where(x => x.Key.Equals("Grace Service Period")).FirstOrDefault();
                    KeyValuePair<String, object> service_period = stateOptions.Where(x => x.Key.Equals("Service Reminder Period")).FirstOrDefault();

                    if (!grace_period.Equals(default(KeyValuePair<String, object>)))
                    {
                        if (grace_period.Value != null)
                        {
                            // Only the part before the decimal point is kept, so "7.00" gives "7";
                            // a value with no decimal point gives "0".
                            grace_service_period = grace_period.Value.ToString();
                            if (grace_service_period.Contains("."))
                                grace_service_period = grace_service_period.Substring(0, grace_service_period.IndexOf("."));
                            else
                                grace_service_period = "0";
                        }
                    }

                    if (!service_period.Equals(default(KeyValuePair<String, object>)))
                    {
                        if (service_period.Value != null)
                        {
                            service_reminder_period = service_period.Value.ToString();
                            if (service_reminder_period.Contains("."))
                                service_reminder_period = service_reminder_period.Substring(0, service_reminder_period.IndexOf("."));
                            else
                                service_reminder_period = "0";
                        }
                    }
                }
                iReportSection++;

                // Set ignition interlock server for MA, Service for MA States
                bool isMA = false;

                // MA is flagged when either the licence state or the conviction state is MA; the
                // flag fills the MAClient column.
                if (client_data.DLState == "MA" || client_data.ConvictionStateID == RegionID.MA)
                {
                    isMA = true;
                }
                iReportSection++;

                string activecarddisplay = "";
                string servicedesc = "";
                string lblInvoiceDate = "";

                // Service description from the invoice; an appointment with its own description
                // replaces it further down.
                if (inv.ServiceDescription != null)
                    servicedesc = inv.ServiceDescription.ToString();

                // Invoice date text: dd/MM/yyyy for the AUS and EU config modes, MM/dd/yyyy
                // otherwise, both with a 12-hour clock and invariant culture. With no invoice date
                // the current time is used.
                if (inv.InvoiceDate != null)
                {
                    if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                        m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                        m_oClientData.m_oAppConfig.isConfigModeEUProd() ||
                        m_oClientData.m_oAppConfig.isConfigModeEUTest())
                    {
                        lblInvoiceDate = ((DateTime)inv.InvoiceDate).ToString("dd/MM/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        lblInvoiceDate = ((DateTime)inv.InvoiceDate).ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                    }
                }
                else
                {
                    if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                        m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                        m_oClientData.m_oAppConfig.isConfigModeEUProd() ||
                        m_oClientData.m_oAppConfig.isConfigModeEUTest())
                    {
                        lblInvoiceDate = System.DateTime.Now.ToString("dd/MM/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        lblInvoiceDate = System.DateTime.Now.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                    }
                }
                iReportSection++;

                // Defaults before the rules below: img shows Not Set and serviceDate NOT SCHEDULED
                // unless a usable date is found, and the coupon values stay off or empty unless
                // the coupon rule matches.
                string logo = "";
                string phone = "";
                string img = "Not Set";
                string serviceDate = "NOT SCHEDULED";
                string franchiseInfo = "";

                string directcharge = "";

                string PhoneNumberwithPhone = "";

                string deviceType = "FC200";
                bool showCoupon = false;
                string couponImage = "";

                String couponCode = "";

                // Device type comes from the serial prefix: FI or FC gives FC100, FK gives FC200,
                // anything else FC250, so the initial FC200 is always overwritten.
                if (inv.SerialNumber.StartsWith("FI") || inv.SerialNumber.StartsWith("FC"))
                {
                    deviceType = "FC100";
                }
                else if (inv.SerialNumber.StartsWith("FK"))
                {
                    deviceType = "FC200";
                }
                else
                {
                    deviceType = "FC250";
                }
                iReportSection++;

                // Next appointment text. A real BeginDT on the next appointment wins. Otherwise
                // the snapshot's NextApptDT is used only if its date is after now, so an
                // appointment today at 15:00 compares as today 00:00 and shows NOT SCHEDULED. With
                // both at MinValue, or nothing usable, the text is NOT SCHEDULED.
                if (oNextAppointment != null && oNextAppointment.BeginDT != null)
                {
                    if (oNextAppointment.BeginDT == System.DateTime.MinValue && snapshot.NextApptDT == System.DateTime.MinValue)
                    {
                        serviceDate = "NOT SCHEDULED";
                    }
                    else if (oNextAppointment.BeginDT != System.DateTime.MinValue)
                    {
                        // Formatted in the same regional pattern as the invoice date.
                        DateTime date = oNextAppointment.BeginDT;
                        if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                            m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                            m_oClientData.m_oAppConfig.isConfigModeEUProd() ||
                            m_oClientData.m_oAppConfig.isConfigModeEUTest())
                        {
                            serviceDate = date.ToString("dd/MM/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                        }
                        else
                        {
                            serviceDate = date.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                        }
                    }
                    else if (snapshot.NextApptDT != System.DateTime.MinValue && snapshot.NextApptDT.Date > System.DateTime.Now)
                    {
                        if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                            m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                            m_oClientData.m_oAppConfig.isConfigModeEUProd() ||
                            m_oClientData.m_oAppConfig.isConfigModeEUTest())
                        {
                            serviceDate = snapshot.NextApptDT.ToString("dd/MM/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                        }
                        else
                        {
                            serviceDate = snapshot.NextApptDT.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                        }
                    }
                    else
                    {
                        serviceDate = "NOT SCHEDULED";
                    }
                }
                else if (snapshot.NextApptDT != System.DateTime.MinValue && snapshot.NextApptDT.Date > System.DateTime.Now)
                {
                    if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                        m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                        m_oClientData.m_oAppConfig.isConfigModeEUProd() ||
                        m_oClientData.m_oAppConfig.isConfigModeEUTest())
                    {
                        serviceDate = snapshot.NextApptDT.ToString("dd/MM/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        serviceDate = snapshot.NextApptDT.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                    }
                }
                else
                {
                    serviceDate = "NOT SCHEDULED";
                }
                iReportSection++;

                // img holds the next service date in the regional format without time, or stays
                // Not Set when the invoice has MinValue; it fills cNextSvcDt.
                if (inv.NextServiceDate != System.DateTime.MinValue)
                {
                    if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                       m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                       m_oClientData.m_oAppConfig.isConfigModeEUProd()  ||
                       m_oClientData.m_oAppConfig.isConfigModeEUTest())
                    {
                        img = inv.NextServiceDate.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        img = inv.NextServiceDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture);
                    }
                }

                // With an active card, the charge-tonight sentence goes to the direct-charge
                // dataset and the long disclaimer to the ActiveCardDisplay column; without one
                // both stay empty. F2 prints two decimals, so 45.5 becomes 45.50.
                if (bActiveCard)
                {
                    activecarddisplay = "Total Estimated Amount Due to be Charged to the Payment Card on File Tonight: $" + dValueChargedTonight.ToString("F2");
                    directcharge = "If applicable, the total estimated amount due to the payment card on file from you upon your signing the Program Service Agreement with Service Provider. It represents the Service Provider’s reasonable estimate based on the best information available. The Service Provider has made reasonable efforts to ascertain the information necessary to provide the actual amount due, but this information is unavailable at this time. After the actual amount due is determined, such amount will be charged to the payment card on file. If your email address is on file, Service Provider will email you a final invoice reflecting the actual amount due and charged to your payment card on file.";
                }
                iReportSection++;

                // Brand picks the URL, phone and logo resource. A null brand gets the same values
                // as the first non-franchise branch below, and that brand's franchise variant
                // shows the location's own phone instead of the brand number.
                if (inv.BrandID == null)
                {
                    franchiseInfo = "www.brandone.example";
                    phone = "800-555-0101";
                    PhoneNumberwithPhone = "800-555-0101";
                    logo = "CydeZo_Logo_transparent";
                }
                else if ((int)inv.BrandID == (int)BrandID.CydeZo && !bIsFranchise)
                {
                    franchiseInfo = "www.brandone.example";
                    phone = "800-555-0101";
                    PhoneNumberwithPhone = "800-555-0101";
                    logo = "CydeZo_Logo_transparent";
                }
                else if ((int)inv.BrandID == (int)BrandID.CydeZo && bIsFranchise)
                {
                    franchiseInfo = "www.brandone.example";
                    phone = "800-555-0101";
                    PhoneNumberwithPhone = loc.Phone1;
                    logo = "CydeZo_Logo_transparent";
                }
                else if ((int)inv.BrandID == (int)BrandID.Guardian)
                {
                    franchiseInfo = "www.brandtwo.example";
                    phone = "800-555-0102";
                    PhoneNumberwithPhone = "800-555-0102";
                    logo = "GuardianLogo";
                }
                else if ((int)inv.BrandID == (int)BrandID.QuickStart)
                {
                    franchiseInfo = "www.brandthree.example";
                    phone = "888-555-0103";
                    PhoneNumberwithPhone = "888-555-0103";
                    logo = "QuickStartLogo";
                }
                // Runs after the chain, so a QuickStart invoice at a location in NC has its URL,
                // logo and phone replaced, the phone becoming the location's own.
                if (inv.BrandID != null && (int)inv.BrandID == (int)BrandID.QuickStart && loc.State == "NC")
                {
                    franchiseInfo = "www.brandfour.example";
                    phone = "888-555-0104";
                    PhoneNumberwithPhone = loc.Phone1;
                    logo = "AlremexLogo";
                }
                iReportSection++;

                // When the appointment has a service description, its start time replaces the
                // invoice date text and its description replaces the service description, in the
                // same regional format.
                if (appt != null)
                {
                    if (appt.ServiceDesc != null)
                    {
                        if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                            m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                            m_oClientData.m_oAppConfig.isConfigModeEUProd() ||
                            m_oClientData.m_oAppConfig.isConfigModeEUTest())
                        {
                            lblInvoiceDate = appt.BeginDT.ToString("dd/MM/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                        }
                        else
                        {
                            lblInvoiceDate = appt.BeginDT.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                        }
                        servicedesc = appt.ServiceDesc;
                    }
                }

                // The coupon is shown only when all of these hold: the brand enum name is
                // "CydeZo", the location is not a franchise, it is in one of six states, the
                // service matches one of four exact descriptions, and the conviction state is not
                // UT. The coupon code is the client ID.
                if (inv.BrandID != null && appt != null && loc != null && snapshot != null &&
                    ((BrandID)inv.BrandID).ToString() == "CydeZo" && !bIsFranchise && (loc.State == "AL" || loc.State == "FL" || loc.State == "NV" || loc.State == "OH" || loc.State == "OK" || loc.State == "TX")
                    && (appt.ServiceDesc == "Daily Monitoring FC100" || appt.ServiceDesc == "De-Install Fee" || appt.ServiceDesc == "Install Fee" || appt.ServiceDesc == "Vehicle Swap")
                    && snapshot.ConvictionStateID != RegionID.UT)
                {
                    // Image resource and label read by the report; the Spanish invoice uses its
                    // own image and label.
                    couponImage = "InvoiceCouponCropped";
                    couponCode = "Coupon Code: " + snapshot.ClientID.ToString();
                    showCoupon = true;
                }
                iReportSection++;

                // 'add parameters to database stored procedures
                ReportParameter[] spDbName = new ReportParameter[3];
                // All three parameters are fixed at "1", under names that must exist in
                // Invoice_EN_Client.rdl.
                spDbName[0] = new ReportParameter();
                spDbName[0].Name = "ConnStrParam";
                spDbName[0].Values.Add("1");
                spDbName[1] = new ReportParameter();
                spDbName[1].Name = "invids";
                spDbName[1].Values.Add("1");
                spDbName[2] = new ReportParameter();
                spDbName[2].Name = "invid";
                spDbName[2].Values.Add("1");
                rptViewer.LocalReport.SetParameters(spDbName);
                // Create our DataTable for the report
                DataTable dtGeneral = new DataTable();
                // Columns are filled by position; the trailing comments on the Rows.Add values
                // below name the column each value lands in, so both lists must change together.
                dtGeneral.Columns.Add("spid");
                dtGeneral.Columns.Add("invid");
                dtGeneral.Columns.Add("spName");
                dtGeneral.Columns.Add("spAdd1");
                dtGeneral.Columns.Add("spAdd2");
                dtGeneral.Columns.Add("spCity");
                dtGeneral.Columns.Add("spState");
                dtGeneral.Columns.Add("spZip");
                dtGeneral.Columns.Add("spPhone");
                dtGeneral.Columns.Add("spRegistrationID");
                dtGeneral.Columns.Add("custID");
                dtGeneral.Columns.Add("Name");
                dtGeneral.Columns.Add("dob");
                dtGeneral.Columns.Add("License");
                dtGeneral.Columns.Add("Address");
                dtGeneral.Columns.Add("City");
                dtGeneral.Columns.Add("State");
                dtGeneral.Columns.Add("Zip");
                dtGeneral.Columns.Add("County");
                dtGeneral.Columns.Add("Phone");
                dtGeneral.Columns.Add("WorkPhone");
                dtGeneral.Columns.Add("WorkExtension");
                dtGeneral.Columns.Add("vYear");
                dtGeneral.Columns.Add("vMake");
                dtGeneral.Columns.Add("vModel");
                dtGeneral.Columns.Add("vLicense");
                dtGeneral.Columns.Add("VIN");
                dtGeneral.Columns.Add("vOdometer");
                dtGeneral.Columns.Add("ApptTime");
                dtGeneral.Columns.Add("AReason");
                dtGeneral.Columns.Add("cNextSchedAppt");
                dtGeneral.Columns.Add("cNextSvcDt");
                dtGeneral.Columns.Add("cSerialNum");
                dtGeneral.Columns.Add("InvoiceNumber");
                dtGeneral.Columns.Add("Notes");
                dtGeneral.Columns.Add("TaxableAmt");
                dtGeneral.Columns.Add("NonTaxAmt");
                dtGeneral.Columns.Add("TotalTax");
                dtGeneral.Columns.Add("InvoiceAmt");
                dtGeneral.Columns.Add("InvoiceDate");
                dtGeneral.Columns.Add("SecTax");
                dtGeneral.Columns.Add("cProgramID");
                dtGeneral.Columns.Add("ATransType");
                dtGeneral.Columns.Add("cProgType");
                dtGeneral.Columns.Add("cProbationOfficer");
                dtGeneral.Columns.Add("AcctBal");
                dtGeneral.Columns.Add("InvPmts");
                dtGeneral.Columns.Add("GracePeriodBeforeServ");
                dtGeneral.Columns.Add("GracePeriodAfterServ");
                dtGeneral.Columns.Add("cClientTypeID");
                dtGeneral.Columns.Add("cLanguageID");
                dtGeneral.Columns.Add("BrandID");
                dtGeneral.Columns.Add("InvTotal");
                dtGeneral.Columns.Add("BalDue");
                dtGeneral.Columns.Add("URL");
                dtGeneral.Columns.Add("PhoneNumber");
                dtGeneral.Columns.Add("Image");
                dtGeneral.Columns.Add("ActiveCardDisplay");
                dtGeneral.Columns.Add("ValueChargedTonight");
                dtGeneral.Columns.Add("FranchisePhoneNumber");
                dtGeneral.Columns.Add("devicetype");
                dtGeneral.Columns.Add("ShowCoupon");
                dtGeneral.Columns.Add("CouponImage");
                dtGeneral.Columns.Add("CouponCode");
                dtGeneral.Columns.Add("TechNumber");
                dtGeneral.Columns.Add("TechName");
                dtGeneral.Columns.Add("MAClient");
                dtGeneral.Columns.Add("ConvictionStateWarning");
                iReportSection++;

                String conviction_state_warning = "";
                // Utah clients get a warning sentence in the ConvictionStateWarning column; others
                // get an empty string.
                if (snapshot.ConvictionStateID == RegionID.UT)
                {
                    conviction_state_warning = " WARNING: failure to report for monitoring will result in ignition interlock restriction being extended by 60 days by the state of UT.";
                }

                // Null invoice IDs, numbers and odometers become -1 and null money values empty
                // text. AcctBal is PrevBal rounded to cents away from zero; InvTotal adds it to
                // InvoiceAmt, and BalDue subtracts TotalPayment and adds TotalAdjustment.
                // InvoiceAmt 50.00 with PrevBal 10.125 gives AcctBal $10.13 and InvTotal $60.13;
                // with 20.00 paid and no adjustment, BalDue is $40.13.
                dtGeneral.Rows.Add(
                    loc.Name, // spid
                    inv.InvoiceID == null ? -1 : inv.InvoiceID, // invid
                    loc.DisplayName, // spName
                    loc.Address1, // spAdd1
                    loc.Address2, // spAdd2
                    loc.City, // spCity
                    loc.State, // spState
                    loc.Zip, // spZip
                    loc.Phone1, // spPhone
                    loc.RegistrationNum, // spRegistrationID
                    snapshot.ClientID, // custID
                    snapshot.LastName + ", " + snapshot.FirstName + " " + snapshot.MidName, // Name
                    snapshot.DOB, // dob
                    snapshot.DLNum, // License
                    snapshot.HomeAddr1, // Address
                    snapshot.City, // City
                    snapshot.State, // State
                    snapshot.Zip, // Zip
                    snapshot.County, // County
                    snapshot.HomePhone, // Phone
                    snapshot.WorkPhone, // WorkPhone
                    snapshot.WorkExtension, // WorkExtension
                    snapshot.VehYear, // vYear
                    m_oClientData.GetDataStatic().GetVehicleMakeText((VehicleMakeID)snapshot.VehicleMakeID, ref vmkname), // vMake
                    snapshot.Model, // vModel
                    snapshot.LicensePlate, // vLicense
                    snapshot.VIN, // VIN
                    inv.Odometer == null ? -1 : inv.Odometer, // vOdometer
                    lblInvoiceDate, // ApptTime
                    appt == null ? "" : appt.Note, // AReason
                    serviceDate, // cNextSchedAppt
                    img, // cNextSvcDt 
                    inv.SerialNumber, // cSerialNum
                    inv.InvoiceNumber == null ? -1 : inv.InvoiceNumber, // InvoiceNumber
                    inv.Note, // Notes
                    inv.TaxableAmt == null ? "" : "$" + Convert.ToDecimal(inv.TaxableAmt).ToString("F2"), // TaxableAmt
                    inv.NonTaxAmt == null ? "" : "$" + Convert.ToDecimal(inv.NonTaxAmt).ToString("F2"), // NonTaxAmt
                    inv.TotalTax == null ? "" : "$" + Convert.ToDecimal(inv.TotalTax).ToString("F2"), // TotalTax
                    inv.InvoiceAmt == null ? "" : "$" + Convert.ToDecimal(inv.InvoiceAmt).ToString("F2"), // InvoiceAmt
                    lblInvoiceDate, // InvoiceDate
                    inv.SecTax == null ? "" : "$" + Convert.ToDecimal(inv.SecTax).ToString("F2"), // SecTax
                    client_data == null ? snapshot.ProgramTypeID : client_data.ProgramTypeID, // cProgramID
                    servicedesc, // ATransType
                    snapshot.Program, // cProgType
                    snapshot.POName, // cProbationOfficer
                    "$" + Convert.ToDecimal(decimal.Round(Convert.ToDecimal(inv.PrevBal), 2, MidpointRounding.AwayFromZero)).ToString("F2"), // AcctBal
                    "$" + Convert.ToDecimal(inv.TotalPayment).ToString("F2"), // InvPmts
                    grace_service_period, // GracePeriodBeforeServ
                    service_reminder_period, // GracePeriodAfterServ
                    snapshot.ClientTypeID, // cClientTypeID
                    snapshot.LanguageID, // cLanguageID
                    inv.BrandID == null ? 1 : (int)inv.BrandID, // BrandID
                    inv.InvoiceAmt == null ? "" : "$" + Convert.ToDecimal(inv.InvoiceAmt + decimal.Round(Convert.ToDecimal(inv.PrevBal), 2, MidpointRounding.AwayFromZero)).ToString("F2"), // InvTotal
                    inv.InvoiceAmt == null ? "" : "$" + Convert.ToDecimal(inv.InvoiceAmt + decimal.Round(Convert.ToDecimal(inv.PrevBal), 2, MidpointRounding.AwayFromZero) - inv.TotalPayment + inv.TotalAdjustment).ToString("F2"), // BalDue
                    franchiseInfo, // URL
                    PhoneNumberwithPhone, // PhoneNumber
                    logo, // Image
                    directcharge, // ActiveCardDisplay
                    dValueChargedTonight, // Value Charged At EDA Invoice Creation
                    PhoneNumberwithPhone, //FranchisePhoneNumber,
                    deviceType, //devicetype
                    showCoupon,
                    couponImage,
                    couponCode
                    , m_oClientData.LoginDR.TechNumber
                    , m_oClientData.LoginDR.FullName
                    , isMA
                    , conviction_state_warning
                    );

                // Dataset name for the general row in Invoice_EN_Client.rdl.
                ReportDataSource apptsDataSet = new ReportDataSource("usp_Rpt_Invoice", dtGeneral);
                iReportSection++;

                // create a table to hold checks and credits from client
                DataTable dtPayments = new DataTable();
                dtPayments.Columns.Add("Description");
                dtPayments.Columns.Add("AddDT");
                dtPayments.Columns.Add("Amt");
                dtPayments.Columns.Add("RefNo");
                dtPayments.Columns.Add("TempOrder");
                dtPayments.Columns.Add("TransID");

                string desclPayments = "";
                // One row per payment. A missing payment date shows the current time, null amounts
                // show empty text, and the TempOrder and TransID columns hold their own names as
                // text.
                foreach (cPayment Payment in inv.Payments)
                {
                    desclPayments = Payment.Description;
                    dtPayments.Rows.Add(desclPayments,
                         Payment.PaymentDT == null ? System.DateTime.Now : Payment.PaymentDT,
                        Payment.Amt == null ? "" : "$" + Convert.ToDecimal(Payment.Amt).ToString("F2"),
                        Payment.RefNo,
                        "TempOrder",
                        "TransID");
                }
                ReportDataSource InvPaymentsDataSet = new ReportDataSource("usp_Rpt_InvoicePayments", dtPayments);

                iReportSection++;
                DataTable dtServices = new DataTable();
                dtServices.Columns.Add("qty");
                dtServices.Columns.Add("itemdesc");
                dtServices.Columns.Add("unitprice");
                dtServices.Columns.Add("ServiceID");
                foreach (cInvoiceDetail invDetail in inv.DetailItems)
                {
                    // Any dollar sign is stripped from the unit price text before conversion, and
                    // the price is shown with four decimals, so 12.5 prints $12.5000. Null
                    // quantities and service IDs become 1.
                    String strUnitPrice = invDetail.UnitPrice.ToString().Replace("$", String.Empty);
                    dtServices.Rows.Add(invDetail.Qty == null ? 1 : invDetail.Qty,
                    invDetail.Description,
                    invDetail.UnitPrice == null ? "" : "$" + Convert.ToDecimal(strUnitPrice).ToString("F4"), // Toolkit has 4 decimal places
                    invDetail.ServiceID == null ? 1 : invDetail.ServiceID);
                }

                ReportDataSource ServicesDataSet = new ReportDataSource("usp_Rpt_InvoiceDetail", dtServices);
                iReportSection++;

                // Single-row dataset with the charge-tonight sentence, empty without an active
                // card.
                DataTable dtDirectCharge = new DataTable();
                dtDirectCharge.Columns.Add("DirectChargeTonight");
                dtDirectCharge.Rows.Add(activecarddisplay);
                ReportDataSource ActiveDisplayDataset = new ReportDataSource("usp_Rpt_Invoice_DirectCharge", dtDirectCharge);
                iReportSection++;


                // All four datasets are registered before RefreshReport so the report renders with
                // the complete set.
                rptViewer.LocalReport.DataSources.Add(apptsDataSet);
                rptViewer.LocalReport.DataSources.Add(InvPaymentsDataSet);
                rptViewer.LocalReport.DataSources.Add(ServicesDataSet);
                rptViewer.LocalReport.DataSources.Add(ActiveDisplayDataset);
                rptViewer.Refresh();
                rptViewer.RefreshReport();

            }
            catch (Exception ex)
            {
                // The log line carries the stage counter, inner exception and stack trace.
                m_oClientData.WriteLLF("LoadInvoiceEN failed. Exception: " + ex.ToString() + ". InnerException: " + ex.InnerException + " Stack Trace: " + ex.StackTrace
                    + " iReportSection: " + iReportSection.ToString());
                
                // While the shared iRetries is above zero, the method calls itself with the same
                // arguments. Each pass decrements the field before the nested call, and the loop
                // tests it again once the call returns, so the outer call and its nested calls run
                // no more than three extra loads between them.
                while (iRetries > 0)
                {
                    iRetries--;
                    // Set ReportViewer to fresh if the spot was corrupted
                    LoadInvoiceEN(snapshot, loc, inv, client, appt, bActiveCard, dValueChargedTonight, bIsFranchise, oNextAppointment);
                }
            }
        }
        /// <summary>
        /// Spanish counterpart of LoadInvoiceEN with the same stages, tables and dataset names
        /// against Invoice_ES_Client.rdl. It differs in its translated texts and coupon image, in
        /// passing the invoice DateTime itself (or now) to the InvoiceDate column, and in
        /// converting unit prices without removing dollar signs.
        /// </summary>
        public void LoadInvoiceES(cOfflineSnapshotDR snapshot, cLocationDR loc, cInvoice inv, IClientData client, cOfflineAppointmentSnapshotDR appt, bool bActiveCard, decimal dValueChargedTonight, bool bIsFranchise, cAppointment oNextAppointment)
        {
            int iReportSection = 0;
            try
            {
                rptViewer.ProcessingMode = ProcessingMode.Local;
                rptViewer.LocalReport.ReportPath = Path.Combine(m_oClientData.GetSSRSDir(), "Invoice_ES_Client.rdl");
                rptViewer.LocalReport.DataSources.Clear();

                cClient client_data = new cClient();
                String service_reminder_period = "";
                String grace_service_period = "";

                List<cTupleID> vmkname = m_oClientData.GetDataStatic().GetVehicleMakeList();
                        
                // Get State Specific Options    
                client_data = m_oClientData.GetClientLocal(cNull.ToSysInt64(inv.ClientID), m_oClientData.GetLocationIDCur());

                // Same -1 fallback as the English invoice before the state-options lookup.
                int unified_option_id = cNull.ToSysInt32(client_data.UnifiedOptionID, -1);
                SortedDictionary<String, object> stateOptions = Options.GetAllOptions(unified_option_id, (int)(m_oClientData.GetLocationIDCur()));
                iReportSection++;

                // Same period parsing as the English invoice: "7.00" gives "7", and text without a
                // decimal point gives "0".
                if (stateOptions.Count > 0)
                {
                    KeyValuePair<String, object> grace_period = stateOptions.Where(x => x.Key.Equals("Grace Service Period")).FirstOrDefault();
                    KeyValuePair<String, object> service_period = stateOptions.Where(x => x.Key.Equals("Service Reminder Period")).FirstOrDefault();

                    if (!grace_period.Equals(default(KeyValuePair<String, object>)))
                    {
                        if (grace_period.Value != null)
                        {
                            grace_service_period = grace_period.Value.ToString();
                            if (grace_service_period.Contains("."))
                                grace_service_period = grace_service_period.Substring(0, grace_service_period.IndexOf("."));
                            else
                                grace_service_period = "0";
                        }
                    }
                    if (!service_period.Equals(default(KeyValuePair<String, object>)))
                    {
                        if (service_period.Value != null)
                        {
                            service_reminder_period = service_period.Value.ToString();
                            if (service_reminder_period.Contains("."))
                                service_reminder_period = service_reminder_period.Substring(0, service_reminder_period.IndexOf("."));
                            else
                                service_reminder_period = "0";
                        }
                    }
                }
                iReportSection++;

                // Set ignition interlock server for MA, Service for MA States
                bool isMA = false;

                // Same MA flag as the English invoice, from licence state or conviction state.
                if (client_data.DLState == "MA" || client_data.ConvictionStateID == RegionID.MA)
                {
                    isMA = true;
                }
                iReportSection++;

                string activecarddisplay = "";

                string servicedesc = "";
                string lblInvoiceDate = "";

                if (inv.ServiceDescription != null)
                    servicedesc = inv.ServiceDescription.ToString();

                // This culture-dependent text is replaced straight away by the regional format
                // below.
                if (inv.InvoiceDate != null)
                    lblInvoiceDate = ((DateTime)inv.InvoiceDate).ToString();

                if (inv.InvoiceDate != null)
                {
                    if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                        m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                        m_oClientData.m_oAppConfig.isConfigModeEUProd() ||
                        m_oClientData.m_oAppConfig.isConfigModeEUTest())
                    {
                        lblInvoiceDate = ((DateTime)inv.InvoiceDate).ToString("dd/MM/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        lblInvoiceDate = ((DateTime)inv.InvoiceDate).ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                    }
                }
                else
                {
                    if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                        m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                        m_oClientData.m_oAppConfig.isConfigModeEUProd() ||
                        m_oClientData.m_oAppConfig.isConfigModeEUTest())
                    {
                        lblInvoiceDate = System.DateTime.Now.ToString("dd/MM/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        lblInvoiceDate = System.DateTime.Now.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                    }
                }

                string logo = "";
                string phone = "";
                string img = "Not Set";
                string serviceDate = "NOT SCHEDULED";
                string franchiseInfo = "";

                string directcharge = "";

                string PhoneNumberwithPhone = "";

                string deviceType = "FC200";

                bool showCoupon = false;
                string couponImage = "";
                String couponCode = "";

                // Same serial-prefix rule: FI or FC gives FC100, FK gives FC200, anything else
                // FC250.
                if (inv.SerialNumber.StartsWith("FI") || inv.SerialNumber.StartsWith("FC"))
                {
                    deviceType = "FC100";
                }
                else if (inv.SerialNumber.StartsWith("FK"))
                {
                    deviceType = "FC200";
                }
                else
                {
                    deviceType = "FC250";
                }
                iReportSection++;

                // Same next-appointment rule as the English invoice; a snapshot date counts only
                // if its date is after now.
                if (oNextAppointment != null && oNextAppointment.BeginDT != null)
                {
                    if (oNextAppointment.BeginDT == System.DateTime.MinValue && snapshot.NextApptDT == System.DateTime.MinValue)
                    {
                        serviceDate = "NOT SCHEDULED";
                    }
                    else if (oNextAppointment.BeginDT != System.DateTime.MinValue)
                    {
                        DateTime date = oNextAppointment.BeginDT;
                        if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                            m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                            m_oClientData.m_oAppConfig.isConfigModeEUProd() ||
                            m_oClientData.m_oAppConfig.isConfigModeEUTest())
                        {
                            serviceDate = date.ToString("dd/MM/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                        }
                        else
                        {
                            serviceDate = date.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                        }
                    }
                    else if (snapshot.NextApptDT != System.DateTime.MinValue && snapshot.NextApptDT.Date > System.DateTime.Now)
                    {
                        if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                            m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                            m_oClientData.m_oAppConfig.isConfigModeEUProd() ||
                            m_oClientData.m_oAppConfig.isConfigModeEUTest())
                        {
                            serviceDate = snapshot.NextApptDT.ToString("dd/MM/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                        }
                        else
                        {
                            serviceDate = snapshot.NextApptDT.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                        }
                    }
                    else
                    {
                        serviceDate = "NOT SCHEDULED";
                    }
                }
                else if (snapshot.NextApptDT != System.DateTime.MinValue && snapshot.NextApptDT.Date > System.DateTime.Now)
                {
                    if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                        m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                        m_oClientData.m_oAppConfig.isConfigModeEUProd() ||
                        m_oClientData.m_oAppConfig.isConfigModeEUTest())
                    {
                        serviceDate = snapshot.NextApptDT.ToString("dd/MM/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        serviceDate = snapshot.NextApptDT.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                    }
                }
                else
                {
                    serviceDate = "NOT SCHEDULED";
                }
                iReportSection++;

                // Next service date in the regional format without time, or Not Set for MinValue.
                if (inv.NextServiceDate != System.DateTime.MinValue)
                {
                    if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                       m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                       m_oClientData.m_oAppConfig.isConfigModeEUProd()  ||
                       m_oClientData.m_oAppConfig.isConfigModeEUTest())
                    {
                        img = inv.NextServiceDate.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        img = inv.NextServiceDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture);
                    }
                }

                // Spanish charge-tonight sentence and disclaimer, set only with an active card.
                if (bActiveCard)
                {
                    activecarddisplay = "Monto total estimado adeudado que se cobrará hoy a la tarjeta de crédito que figura en el archivo: $" + dValueChargedTonight.ToString("F2");
                    directcharge = "Si correspondiera, este es un cargo estimado adicional adeudado al momento de firmar el contrato de servicio del programa con el Proveedor del servicio. Este monto representa la estimación razonable del Proveedor del servicio que se realizó sobre la base de la información de la que este disponía. El Proveedor del servicio hizo todo lo que está a su alcance para conseguir la información necesaria para indicar el monto exacto que deberá pagar, pero dicha información no está disponible en este momento. Cuando se determine el monto real adeudado, se cobrará a la tarjeta de crédito registrada. Si su correo electrónico figura en su archivo, el Proveedor del servicio le enviará la factura final donde figurará el monto real adeudado y cobrado a la tarjeta de crédito registrada.";
                }
                iReportSection++;

                // Same brand lookup as the English invoice, with the NC override for QuickStart
                // after it.
                if (inv.BrandID == null)
                {
                    franchiseInfo = "www.brandone.example";
                    phone = "800-555-0101";
                    PhoneNumberwithPhone = "800-555-0101";
                    logo = "CydeZo_Logo_transparent";
                }
                else if ((int)inv.BrandID == (int)BrandID.CydeZo && !bIsFranchise)
                {
                    franchiseInfo = "www.brandone.example";
                    phone = "800-555-0101";
                    PhoneNumberwithPhone = "800-555-0101";
                    logo = "CydeZo_Logo_transparent";
                }
                else if ((int)inv.BrandID == (int)BrandID.CydeZo && bIsFranchise)
                {
                    franchiseInfo = "www.brandone.example";
                    phone = "800-555-0101";
                    PhoneNumberwithPhone = loc.Phone1;
                    logo = "CydeZo_Logo_transparent";
                }
                else if ((int)inv.BrandID == (int)BrandID.Guardian)
                {
                    franchiseInfo = "www.brandtwo.example";
                    phone = "800-555-0102";
                    PhoneNumberwithPhone = "800-555-0102";
                    logo = "GuardianLogo";
                }
                else if ((int)inv.BrandID == (int)BrandID.QuickStart)
                {
                    franchiseInfo = "www.brandthree.example";
                    phone = "888-555-0103";
                    PhoneNumberwithPhone = "888-555-0103";
                    logo = "QuickStartLogo";
                }
                if (inv.BrandID != null && (int)inv.BrandID == (int)BrandID.QuickStart && loc.State == "NC")
                {
                    franchiseInfo = "www.brandfour.example";
                    phone = "888-555-0104";
                    PhoneNumberwithPhone = loc.Phone1;
                    logo = "AlremexLogo";
                }
                iReportSection++;

                // Same appointment override of the date text and service description as the
                // English invoice.
                if (appt != null)
                {
                    if (appt.ServiceDesc != null)
                    {
                        if (m_oClientData.m_oAppConfig.isConfigModeAUSProd() ||
                            m_oClientData.m_oAppConfig.isConfigModeAUSTest() ||
                            m_oClientData.m_oAppConfig.isConfigModeEUProd() ||
                            m_oClientData.m_oAppConfig.isConfigModeEUTest())
                        {
                            lblInvoiceDate = appt.BeginDT.ToString("dd/MM/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                        }
                        else
                        {
                            lblInvoiceDate = appt.BeginDT.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture);
                        }
                        servicedesc = appt.ServiceDesc;
                    }
                }
                iReportSection++;

                // Same coupon rule as the English invoice: brand enum name, non-franchise location
                // in one of six states, one of four exact service descriptions, and a conviction
                // state other than UT; only the image and label are Spanish.
                if (inv.BrandID != null && appt != null && loc != null && snapshot != null &&
                    ((BrandID)inv.BrandID).ToString() == "CydeZo" && !bIsFranchise && (loc.State == "AL" || loc.State == "FL" || loc.State == "NV" || loc.State == "OH" || loc.State == "OK" || loc.State == "TX")
                    && (appt.ServiceDesc == "Daily Monitoring FC100" || appt.ServiceDesc == "De-Install Fee" || appt.ServiceDesc == "Install Fee" || appt.ServiceDesc == "Vehicle Swap")
                    && snapshot.ConvictionStateID != RegionID.UT)
                {
                    couponImage = "InvoiceCouponCroppedSpanish";
                    couponCode = "Código del cupón: " + snapshot.ClientID.ToString();
                    showCoupon = true;
                }
                iReportSection++;

                // 'add parameters to database stored procedures
                ReportParameter[] spDbName = new ReportParameter[3];
                // Parameter names as in the English invoice, which must exist in
                // Invoice_ES_Client.rdl.
                spDbName[0] = new ReportParameter();
                spDbName[0].Name = "ConnStrParam";
                spDbName[0].Values.Add("1");
                spDbName[1] = new ReportParameter();
                spDbName[1].Name = "invids";
                spDbName[1].Values.Add("1");
                spDbName[2] = new ReportParameter();
                spDbName[2].Name = "invid";
                spDbName[2].Values.Add("1");
                rptViewer.LocalReport.SetParameters(spDbName);
                // Create our DataTable for the report
                DataTable dtGeneral = new DataTable();
                dtGeneral.Columns.Add("spid");
                dtGeneral.Columns.Add("invid");
                dtGeneral.Columns.Add("spName");
                dtGeneral.Columns.Add("spAdd1");
                dtGeneral.Columns.Add("spAdd2");
                dtGeneral.Columns.Add("spCity");
                dtGeneral.Columns.Add("spState");
                dtGeneral.Columns.Add("spZip");
                dtGeneral.Columns.Add("spPhone");
                dtGeneral.Columns.Add("spRegistrationID");
                dtGeneral.Columns.Add("custID");
                dtGeneral.Columns.Add("Name");
                dtGeneral.Columns.Add("dob");
                dtGeneral.Columns.Add("License");
                dtGeneral.Columns.Add("Address");
                dtGeneral.Columns.Add("City");
                dtGeneral.Columns.Add("State");
                dtGeneral.Columns.Add("Zip");
                dtGeneral.Columns.Add("County");
                dtGeneral.Columns.Add("Phone");
                dtGeneral.Columns.Add("WorkPhone");
                dtGeneral.Columns.Add("WorkExtension");
                dtGeneral.Columns.Add("vYear");
                dtGeneral.Columns.Add("vMake");
                dtGeneral.Columns.Add("vModel");
                dtGeneral.Columns.Add("vLicense");
                dtGeneral.Columns.Add("VIN");
                dtGeneral.Columns.Add("vOdometer");
                dtGeneral.Columns.Add("ApptTime");
                dtGeneral.Columns.Add("AReason");
                dtGeneral.Columns.Add("cNextSchedAppt");
                dtGeneral.Columns.Add("cNextSvcDt");
                dtGeneral.Columns.Add("cSerialNum");
                dtGeneral.Columns.Add("InvoiceNumber");
                dtGeneral.Columns.Add("Notes");
                dtGeneral.Columns.Add("TaxableAmt");
                dtGeneral.Columns.Add("NonTaxAmt");
                dtGeneral.Columns.Add("TotalTax");
                dtGeneral.Columns.Add("InvoiceAmt");
                dtGeneral.Columns.Add("InvoiceDate");
                dtGeneral.Columns.Add("SecTax");
                dtGeneral.Columns.Add("cProgramID");
                dtGeneral.Columns.Add("ATransType");
                dtGeneral.Columns.Add("cProgType");
                dtGeneral.Columns.Add("cProbationOfficer");
                dtGeneral.Columns.Add("AcctBal");
                dtGeneral.Columns.Add("InvPmts");
                dtGeneral.Columns.Add("GracePeriodBeforeServ");
                dtGeneral.Columns.Add("GracePeriodAfterServ");
                dtGeneral.Columns.Add("cClientTypeID");
                dtGeneral.Columns.Add("cLanguageID");
                dtGeneral.Columns.Add("BrandID");
                dtGeneral.Columns.Add("InvTotal");
                dtGeneral.Columns.Add("BalDue");
                dtGeneral.Columns.Add("URL");
                dtGeneral.Columns.Add("PhoneNumber");
                dtGeneral.Columns.Add("Image");
                dtGeneral.Columns.Add("ActiveCardDisplay");
                dtGeneral.Columns.Add("ValueChargedTonight");
                dtGeneral.Columns.Add("FranchisePhoneNumber");
                dtGeneral.Columns.Add("devicetype");
                dtGeneral.Columns.Add("ShowCoupon");
                dtGeneral.Columns.Add("CouponImage");
                dtGeneral.Columns.Add("CouponCode");
                dtGeneral.Columns.Add("TechNumber");
                dtGeneral.Columns.Add("TechName");
                dtGeneral.Columns.Add("MAClient");
                dtGeneral.Columns.Add("ConvictionStateWarning");
                iReportSection++;

                String conviction_state_warning = "";
                // Spanish Utah warning for the ConvictionStateWarning column.
                if (snapshot.ConvictionStateID == RegionID.UT)
                {
                    conviction_state_warning = " ADVERTENCIA: Si no se presenta  para el monitoreo del equipo de interlock, el estado de UT extendera la restriccion por 60 dias.";
                }

                // Same positional mapping and balance arithmetic as the English invoice, except
                // InvoiceDate, which here receives the invoice DateTime or the current time rather
                // than the formatted text.
                dtGeneral.Rows.Add(
                    loc.Name, // spid
                    inv.InvoiceID == null ? -1 : inv.InvoiceID, // invid
                    loc.DisplayName, // spName
                    loc.Address1, // spAdd1
                    loc.Address2, // spAdd2
                    loc.City, // spCity
                    loc.State, // spState
                    loc.Zip, // spZip
                    loc.Phone1, // spPhone
                    loc.RegistrationNum, // spRegistrationID
                    snapshot.ClientID, // custID
                    snapshot.LastName + ", " + snapshot.FirstName + " " + snapshot.MidName, // Name
                    snapshot.DOB, // dob
                    snapshot.DLNum, // License
                    snapshot.HomeAddr1, // Address
                    snapshot.City, // City
                    snapshot.State, // State
                    snapshot.Zip, // Zip
                    snapshot.County, // County
                    snapshot.HomePhone, // Phone
                    snapshot.WorkPhone, // WorkPhone
                    snapshot.WorkExtension, // WorkExtension
                    snapshot.VehYear, // vYear
                    m_oClientData.GetDataStatic().GetVehicleMakeText((VehicleMakeID)snapshot.VehicleMakeID, ref vmkname), // vMake
                    snapshot.Model, // vModel
                    snapshot.LicensePlate, // vLicense
                    snapshot.VIN, // VIN
                    inv.Odometer == null ? -1 : inv.Odometer, // vOdometer
                    lblInvoiceDate, // ApptTime
                    appt == null ? "" : appt.Note, // AReason
                    serviceDate, // cNextSchedAppt
                    img, // cNextSvcDt 
                    inv.SerialNumber, // cSerialNum
                    inv.InvoiceNumber == null ? -1 : inv.InvoiceNumber, // InvoiceNumber
                    inv.Note, // Notes
                    inv.TaxableAmt == null ? "" : "$" + Convert.ToDecimal(inv.TaxableAmt).ToString("F2"), // TaxableAmt
                    inv.NonTaxAmt == null ? "" : "$" + Convert.ToDecimal(inv.NonTaxAmt).ToString("F2"), // NonTaxAmt
                    inv.TotalTax == null ? "" : "$" + Convert.ToDecimal(inv.TotalTax).ToString("F2"), // TotalTax
                    inv.InvoiceAmt == null ? "" : "$" + Convert.ToDecimal(inv.InvoiceAmt).ToString("F2"), // InvoiceAmt
                    inv.InvoiceDate == null ? System.DateTime.Now : inv.InvoiceDate, // InvoiceDate
                    inv.SecTax == null ? "" : "$" + Convert.ToDecimal(inv.SecTax).ToString("F2"), // SecTax
                    client_data == null ? snapshot.ProgramTypeID : client_data.ProgramTypeID, // cProgramID
                    servicedesc, // ATransType
                    snapshot.Program, // cProgType
                    snapshot.POName, // cProbationOfficer
                    "$" + Convert.ToDecimal(decimal.Round(Convert.ToDecimal(inv.PrevBal), 2, MidpointRounding.AwayFromZero)).ToString("F2"), // AcctBal
                    "$" + Convert.ToDecimal(inv.TotalPayment).ToString("F2"), // InvPmts
                    grace_service_period, // GracePeriodBeforeServ
                    service_reminder_period, // GracePeriodAfterServ
                    snapshot.ClientTypeID, // cClientTypeID
                    snapshot.LanguageID, // cLanguageID
                    inv.BrandID == null ? 1 : (int)inv.BrandID, // BrandID
                    inv.InvoiceAmt == null ? "" : "$" + Convert.ToDecimal(inv.InvoiceAmt + decimal.Round(Convert.ToDecimal(inv.PrevBal), 2, MidpointRounding.AwayFromZero)).ToString("F2"), // InvTotal
                    inv.InvoiceAmt == null ? "" : "$" + Convert.ToDecimal(inv.InvoiceAmt + decimal.Round(Convert.ToDecimal(inv.PrevBal), 2, MidpointRounding.AwayFromZero) - inv.TotalPayment + inv.TotalAdjustment).ToString("F2"), // BalDue
                    franchiseInfo, // URL
                    PhoneNumberwithPhone, // PhoneNumber
                    logo, // Image
                    directcharge, // ActiveCardDisplay
                    dValueChargedTonight, // Value Charged At EDA Invoice Creation
                    PhoneNumberwithPhone, //FranchisePhoneNumber,
                    deviceType, //devicetype
                    showCoupon,
                    couponImage,
                    couponCode
                    , m_oClientData.LoginDR.TechNumber
                    , m_oClientData.LoginDR.FullName
                    , isMA
                    , conviction_state_warning
                    );

                // Dataset name for the general row in Invoice_ES_Client.rdl.
                ReportDataSource apptsDataSet = new ReportDataSource("usp_Rpt_Invoice", dtGeneral);
                iReportSection++;

                // create a table to hold checks and credits from client
                DataTable dtPayments = new DataTable();
                dtPayments.Columns.Add("Description");
                dtPayments.Columns.Add("AddDT");
                dtPayments.Columns.Add("Amt");
                dtPayments.Columns.Add("RefNo");
                dtPayments.Columns.Add("TempOrder");
                dtPayments.Columns.Add("TransID");

                string desclPayments = "";
                // Same payment rows as the English invoice: missing dates become now and null
                // amounts empty text.
                foreach (cPayment Payment in inv.Payments)
                {
                    desclPayments = Payment.Description;
                    dtPayments.Rows.Add(desclPayments,
                         Payment.PaymentDT == null ? System.DateTime.Now : Payment.PaymentDT,
                        Payment.Amt == null ? "" : "$" + Convert.ToDecimal(Payment.Amt).ToString("F2"),
                        Payment.RefNo,
                        "TempOrder",
                        "TransID");
                }
                ReportDataSource InvPaymentsDataSet = new ReportDataSource("usp_Rpt_InvoicePayments", dtPayments);

                iReportSection++;
                DataTable dtServices = new DataTable();
                dtServices.Columns.Add("qty");
                dtServices.Columns.Add("itemdesc");
                dtServices.Columns.Add("unitprice");
                dtServices.Columns.Add("ServiceID");
                foreach (cInvoiceDetail invDetail in inv.DetailItems)
                {
                    // UnitPrice is converted to decimal directly and shown with four decimals;
                    // null quantities and service IDs become 1.
                    dtServices.Rows.Add(invDetail.Qty == null ? 1 : invDetail.Qty,
                    invDetail.Description,
                    invDetail.UnitPrice == null ? "" : "$" + Convert.ToDecimal(invDetail.UnitPrice).ToString("F4"),
                    invDetail.ServiceID == null ? 1 : invDetail.ServiceID);
                }

                ReportDataSource ServicesDataSet = new ReportDataSource("usp_Rpt_InvoiceDetail", dtServices);
                iReportSection++;

                // Single-row dataset with the Spanish charge-tonight sentence, empty without an
                // active card.
                DataTable dtDirectCharge = new DataTable();
                dtDirectCharge.Columns.Add("DirectChargeTonight");
                dtDirectCharge.Rows.Add(activecarddisplay);
                ReportDataSource ActiveDisplayDataset = new ReportDataSource("usp_Rpt_Invoice_DirectCharge", dtDirectCharge);
                iReportSection++;

                // All four datasets are registered before RefreshReport renders the report.
                rptViewer.LocalReport.DataSources.Add(apptsDataSet);
                rptViewer.LocalReport.DataSources.Add(InvPaymentsDataSet);
                rptViewer.LocalReport.DataSources.Add(ServicesDataSet);
                rptViewer.LocalReport.DataSources.Add(ActiveDisplayDataset);
                rptViewer.Refresh();
                rptViewer.RefreshReport();
            }
            catch (Exception ex)
            {
                m_oClientData.WriteLLF("LoadInvoiceES failed. Exception: " + ex.ToString() + ". InnerException: " + ex.InnerException + " Stack Trace: " + ex.StackTrace
                    + " iReportSection: " + iReportSection.ToString());
                // Same retry loop as LoadInvoiceEN, drawing on the same iRetries field, so retries
                // spent by one invoice method are no longer available to the other.
                while (iRetries > 0)
                {
                    iRetries--;
                    // Set ReportViewer to fresh if the spot was corrupted
                    LoadInvoiceES(snapshot, loc, inv, client, appt, bActiveCard, dValueChargedTonight, bIsFranchise, oNextAppointment);
                }
            }
        }

        /// <summary>
        /// Rebuilds the viewer for the chosen view from the shared eventlog, odometer and client
        /// fields. Index 2 exists only when the form was created with photo downloads allowed, and
        /// an index of -1 matches no case.
        /// </summary>
        private void cbEventLogSelect_SelectedIndexChanged(object sender, EventArgs e)
        {
            switch (cbEventLogSelect.SelectedIndex)
            {
                case 0: // Summary
                    EventLogSummary(oEventlog, mileage, m_oClientData);
                    break;
                case 1: // Full
                    FullEventlog(oEventlog, mileage, m_oClientData);
                    break;
                case 2: // Photo
                    PhotoSummaryEventlog(oEventlog, mileage, m_oClientData);
                    break;
            }
        }


    }
}
