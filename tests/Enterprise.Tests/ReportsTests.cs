/*
 * Tests the desktop client's reports: the report viewer's data grids built from an event log, and
 * the merging of service document templates into a PDF. It also covers the invoice and event-log
 * PDFs of cReportClient, whose text is read back with PdfPig. NewClientData writes test settings
 * into the program's configuration file before it builds a cClientData, so each test starts from
 * its own empty data folder. Find and ReportGrid search the viewer's control tree for the grid of
 * a named data set. Tests that need offline data write the JSON lists and templates into that
 * folder themselves.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using LSA_DeviceCommon;
using MelmeVan;
using Newtonsoft.Json;
using PlusClientData;
using PlusClientHelper;
using PlusDataTransfer;
using PlusDomain;
using UglyToad.PdfPig;
using Xunit;

namespace Enterprise.Tests
{
    public class ReportsTests
    {
        /// <summary>
        /// xUnit builds a new class instance for each test, so each test gets its own folder name.
        /// </summary>
        private readonly string m_sDir = Path.Combine(Path.GetTempPath(), "reports_" + Guid.NewGuid().ToString("N"));

        /// <summary>A client whose data folder is a new temp folder, with no offline data in it.</summary>
        private cClientData NewClientData()
        {
            // The settings go into the executable's own config file, and the appSettings section
            // is refreshed so that later reads of it see the new values.
            Configuration oConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
            foreach (var oSetting in new[] { ("ConfigMode", "TEST"), ("CryptKey", "test-key"), ("ClientDataDirectory", m_sDir) })
            {
                // Removing first makes the key hold just the new value when an earlier test
                // already set it.
                oConfig.AppSettings.Settings.Remove(oSetting.Item1);
                oConfig.AppSettings.Settings.Add(oSetting.Item1, oSetting.Item2);
            }
            oConfig.Save(ConfigurationSaveMode.Modified);
            ConfigurationManager.RefreshSection("appSettings");
            return new cClientData("1.0");
        }

        private static T Find<T>(Control oParent, Func<T, bool> fMatch) where T : Control
        {
            foreach (Control c in oParent.Controls)
            {
                // The search is depth-first. A control is returned if it is a T that matches;
                // otherwise its children are searched. The first match in control order wins, and
                // null means there is no match anywhere below.
                T oFound = c as T != null && fMatch((T)c) ? (T)c : Find(c, fMatch);
                if (oFound != null)
                    return oFound;
            }
            return null;
        }

        /// <summary>The grid of the viewer's page for the data set, brought to the front.</summary>
        private static DataGridView ReportGrid(Form f, string sDataSet)
        {
            TabPage oPage = Find<TabPage>(f, p => p.Text == sDataSet);
            ((TabControl)oPage.Parent).SelectedTab = oPage;
            // Pumping messages after the tab change lets the page show before its grid is looked
            // up. A data set with no page leaves oPage null, and the cast line throws.
            Application.DoEvents();
            return Find<DataGridView>(oPage, g => true);
        }

        [Fact]
        public void EventLogSummary_ListsTheWarningsAndViolationsAndCountsTheStarts()
        {
            var oLog = new cEventLogSerializable { HandsetSerialNumber = "FC1001", RelaySerialNumber = "R7", HandsetFirmwareVersion = "2.1", ServiceDate = DateTimeOffset.Now };
            var dt = new DateTimeOffset(2024, 5, 6, 8, 0, 0, TimeSpan.Zero);
            oLog.Events.Add(new SerializableEventLogDetailItem { EventCode = (int)EventLogCodeID.PwrOn, EventDate = dt });
            oLog.Events.Add(new SerializableEventLogDetailItem { EventCode = (int)L250_DLL.Protocol.Events.EVENT_HS_BAC_WARN, EventValue = 0.025, EventDate = dt.AddMinutes(1) });
            oLog.Events.Add(new SerializableEventLogDetailItem { EventCode = (int)EventLogCodeID.StartFail, EventDate = dt.AddMinutes(2) });
            // a passed test and a blow timeout (no temporary lockout) of the handset
            foreach (L250_DLL.Protocol.Events e in new[] { L250_DLL.Protocol.Events.EVENT_HS_BAC_PASS, L250_DLL.Protocol.Events.EVENT_HS_BLOW_TIMEOUT })
                oLog.Events.Add(new SerializableEventLogDetailItem { EventCode = (int)e, EventDate = dt.AddMinutes(2) });
            foreach (L250_DLL.Protocol.Events e in new[] { L250_DLL.Protocol.Events.EVENT_HS_HIGH_BAC_VIOLATION, L250_DLL.Protocol.Events.EVENT_DISCONNECT_VIOLATION, L250_DLL.Protocol.Events.EVENT_HS_LOCKOUT_VIOLATION })
                oLog.Events.Add(new SerializableEventLogDetailItem { EventCode = (int)e, EventDate = dt.AddMinutes(3) });

            // The viewer gets the client data, the log and an odometer reading as properties
            // before it is shown. Showing it and pumping messages lets it fill its grids.
            using (var f = new fSSRS_ReportViewer(true, false) { client = NewClientData(), eventlog = oLog, odometer = 1234 })
            {
                f.Show();
                Application.DoEvents();

                DataGridView oRows = ReportGrid(f, "usp_Rpt_VA_Summary_Details");
                // Eight events were added: a power-on, a warning, a start failure, a pass, a blow
                // timeout and three violations. The summary lists the warning and four violation
                // kinds, the start failure among them, and has no row for the pass or the timeout.
                Assert.Equal(new[] { "BrAC tests above warn, below fail", "Start violations", "High BrAC violations", "Disconnect violations", "Lockout violations" }, oRows.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["summarydesc"].Value));
                Assert.Equal("0.025", oRows.Rows[0].Cells["evtval"].Value);
                DataGridViewRow oHeader = ReportGrid(f, "usp_Rpt_EvtLogDetail_Client").Rows[0];
                Assert.Equal("1", oHeader.Cells["EngineStarts"].Value);
                Assert.Equal("1", oHeader.Cells["TotalTests"].Value);
                Assert.Equal("1", oHeader.Cells["TotalWarns"].Value);
                // The four violations are the start failure plus the three added at minute three;
                // TotalEvents counts all eight events.
                Assert.Equal("4", oHeader.Cells["TotalViolations"].Value);
                Assert.Equal("8", oHeader.Cells["TotalEvents"].Value);
            }
        }

        [Fact]
        public void EventLogSummary_ListsATemporaryLockoutsStartAndEnd()
        {
            var oLog = new cEventLogSerializable { HandsetSerialNumber = "FC1001", RelaySerialNumber = "R7", HandsetFirmwareVersion = "2.1", ServiceDate = DateTimeOffset.Now };
            var dt = new DateTimeOffset(2024, 5, 6, 8, 0, 0, TimeSpan.Zero);
            oLog.Events.Add(new SerializableEventLogDetailItem { EventCode = (int)L250_DLL.Protocol.Events.EVENT_TEMPORARY_LOCKOUT, EventDate = dt });
            oLog.Events.Add(new SerializableEventLogDetailItem { EventCode = (int)L250_DLL.Protocol.Events.EVENT_HS_TEMPORARY_LOCKOUT_ENDS, EventDate = dt.AddMinutes(5) });

            using (var f = new fSSRS_ReportViewer(true, false) { client = NewClientData(), eventlog = oLog, odometer = 1234 })
            {
                f.Show();
                Application.DoEvents();

                DataGridView oRows = ReportGrid(f, "usp_Rpt_VA_Summary_Details");
                // The start and the end event of a temporary lockout each give a row, both
                // described the same way.
                Assert.Equal(new[] { "Temporary lockouts", "Temporary lockouts" }, oRows.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["summarydesc"].Value));
            }
        }

        [Fact]
        public void MergeDocs_WritesOneFileWithEachCopyOfTheServiceTemplates()
        {
            cClientData oClientData = NewClientData();
            oClientData.SettingsGeneral.LocationID = LocationID.NEMA_Attleboro;
            // The offline lists below are written into this static folder under the client data
            // path.
            string sStatic = oClientData.GetOfflinePath("12\\static\\");
            int iInstall = (int)ReportTypeID.Installation;
            // Two entries for report 5 match the installation service, and one for report 6
            // belongs to the next service id. The lookup below is expected to give report 5 once.
            File.WriteAllText(Path.Combine(sStatic, "OfflineReports.json"), JsonConvert.SerializeObject(new[] {
                new cReportXREF_OfflineListDR { ReportID = 5, ReportTypeID = iInstall, ServiceID = (int)ServiceID.Installation, Copies = 2 },
                new cReportXREF_OfflineListDR { ReportID = 5, ReportTypeID = iInstall, ServiceID = (int)ServiceID.Installation, Copies = 1 },
                new cReportXREF_OfflineListDR { ReportID = 6, ReportTypeID = iInstall, ServiceID = (int)ServiceID.Installation + 1, Copies = 1 } }));
            File.WriteAllText(Path.Combine(sStatic, "Reports.json"), JsonConvert.SerializeObject(new[] {
                new cReport_OfflineListDR { ReportID = 5, RptName = "Agreement", RptFile = "agreement.rtf" },
                new cReport_OfflineListDR { ReportID = 6, RptName = "Removal", RptFile = "removal.rtf" } }));
            // Template fields sit between double bars. Only the serial number gets a value here,
            // so the other two fields merge to nothing.
            File.WriteAllText(oClientData.GetOfflinePath("reports\\") + "agreement.rtf", @"{\rtf1\ansi{\fonttbl{\f0 Arial;}}Unit ||dSerialNum|| at ||spName||\par ||cFirstName||end}");
            // the merged file is opened with the desktop's opener: a stand-in that does nothing
            string sBin = Directory.CreateDirectory(Path.Combine(m_sDir, "bin")).FullName;
            // The script needs the execute bit, and its folder must come first on PATH so that it
            // is the one found. This needs a Unix shell with chmod.
            File.WriteAllText(Path.Combine(sBin, "xdg-open"), "#!/bin/sh\n");
            System.Diagnostics.Process.Start("chmod", "+x " + Path.Combine(sBin, "xdg-open")).WaitForExit();
            Environment.SetEnvironmentVariable("PATH", sBin + ":" + Environment.GetEnvironmentVariable("PATH"));

            var oMerge = new cMergeDocs(oClientData);
            List<cReportXREF_OfflineListDR> colDocs = oMerge.GetServiceDocuments(ServiceID.Installation);
            var oService = new cInvoiceServiceInfoDR { ClientID = 3, VehicleID = 4, NextMonitorDate = DateTime.Today };
            // The service is passed by ref, and the serial number fills the ||dSerialNum|| field.
            oMerge.BuildDocumentFromService(ref oService, "FC1001", colDocs);

            Assert.Equal("Agreement", colDocs.Single().Description);
            string sFile = Directory.GetFiles(oClientData.GetPath("general_reports\\"), "*.pdf").Single();
            using (PdfDocument oPdf = PdfDocument.Open(sFile))
            {
                // Two pages come from the one template, matching a copy count of 2. The second
                // copy is read to check the merged text.
                Assert.Equal(2, oPdf.NumberOfPages);
                Assert.Equal("Unit FC1001 at end", string.Join(" ", oPdf.GetPage(2).GetWords().Select(w => w.Text)));
            }
        }

        [Fact]
        public void ReportClient_InvoicePdfOfAVehicleMadeOfflineWithoutDobOrOdometerListsItsLinesAndPayments()
        {
            cClientData oClientData = NewClientData();
            PlusBusi.cClient oClient = PlusBusi.cPlusBusiBase.Create<PlusBusi.cClient>(oClientData.GetJurInfo());
            // The client without a date of birth and the vehicle without an odometer are saved to
            // the offline manifest first. The invoice PDF must then be made from offline data that
            // lacks both.
            oClient.ClientID = 71L; oClient.LastName = "Sober"; // no date of birth
            PlusBusi.cVehicle oVehicle = PlusBusi.cPlusBusiBase.Create<PlusBusi.cVehicle>(oClientData.GetJurInfo());
            oVehicle.VehicleID = 7101L; oVehicle.ClientID = 71L; oVehicle.VIN = "1M8GDM9AXKP042788"; oVehicle.VehYear = "2019"; // no odometer, none on the invoice
            oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.Client, oClient);
            oClientData.GetManifestWork().SaveManifestObject(PlusBusi.ManifestItemType.Vehicle, oVehicle);
            PlusBusi.cInvoice oInvoice = PlusBusi.cPlusBusiBase.Create<PlusBusi.cInvoice>(oClientData.GetJurInfo());
            oInvoice.ClientID = 71L; oInvoice.VehicleID = 7101L; oInvoice.InvoiceDate = DateTime.Now;
            oInvoice.DetailItems.Add(new cInvoiceDetail(new cInvoiceDetailDR { Description = "Monitoring check", Qty = 1, UnitPrice = 45m }));
            oInvoice.Payments.Add(new cPayment { Description = "Cash", Amt = 45m, PaymentDT = DateTime.Today });

            // The PDF is written under k_Dir_RptInvoice with the invoice's PDFFileName, which the
            // next line opens.
            new cReportClient(oClientData).GetInvoicePDF(oInvoice, oClientData.GetLocationIDCur());

            using (PdfDocument oPdf = PdfDocument.Open(oClientData.GetPath(cReportClient.k_Dir_RptInvoice) + oInvoice.PDFFileName))
            {
                string sText = string.Join(" ", oPdf.GetPages().SelectMany(p => p.GetWords()).Select(w => w.Text));
                Assert.Contains("VIN: 1M8GDM9AXKP042788", sText);
                Assert.Contains("itemdesc: Monitoring check", sText);
                // A payment described as 'Cash' is printed as 'Cash Payment'.
                Assert.Contains("Description: Cash Payment", sText);
            }
        }

        [Fact]
        public void ReportClient_EventlogSummaryCountsTheHandsetsPassesAsTestsAndItsWarnings()
        {
            cClientData oClientData = NewClientData();
            var oLog = new cEventLogSerializable { HandsetSerialNumber = "0250123", ServiceDate = DateTimeOffset.Now };
            var dt = new DateTimeOffset(2024, 5, 6, 8, 0, 0, TimeSpan.Zero);
            foreach (L250_DLL.Protocol.Events e in new[] { L250_DLL.Protocol.Events.EVENT_HS_BAC_WARN, L250_DLL.Protocol.Events.EVENT_HS_BAC_PASS, L250_DLL.Protocol.Events.EVENT_HS_BAC_PASS, L250_DLL.Protocol.Events.EVENT_HS_BAC_FAILED, L250_DLL.Protocol.Events.EVENT_HS_HUM_ABORT })
                oLog.Events.Add(new SerializableEventLogDetailItem { EventCode = (int)e, EventDate = dt });
            string sLogFile = Path.Combine(m_sDir, "log.ev2");
            // The log is written to an encrypted file because the report methods take a file path,
            // not the object.
            cEventLogSerializable.EncryptEventlog(oLog, sLogFile);

            string sPdf = new cReportClient(oClientData).GetEventlogSummaryPDF(sLogFile, 1500);

            // Of the five events, the two passes count as tests, and the warning and the failure
            // count once each. The HUM abort only adds to TotalEvents.
            using (PdfDocument oPdf = PdfDocument.Open(sPdf))
                Assert.Contains("TotalEvents: 5 TotalTests: 2 TotalWarns: 1 TotalFails: 1", string.Join(" ", oPdf.GetPage(1).GetWords().Select(w => w.Text)));
        }

        [Fact]
        public void ReportClient_EventlogSummarySectionsHoldTheRowsAroundTheirEventsOnce()
        {
            cClientData oClientData = NewClientData();
            var oLog = new cEventLogSerializable { HandsetSerialNumber = "0250123", ServiceDate = DateTimeOffset.Now };
            var dt = new DateTimeOffset(2024, 5, 6, 8, 0, 0, TimeSpan.Zero);
            // warnings at 0 and 4 among passes, a power disconnect (None) at 12; row 8 is near neither
            for (int i = 0; i < 13; i++)
                oLog.Events.Add(new SerializableEventLogDetailItem { EventCode = (int)(i % 4 == 0 && i < 8 ? L250_DLL.Protocol.Events.EVENT_HS_BAC_WARN : i == 12 ? L250_DLL.Protocol.Events.EVENT_POWER_DISCONNECT : L250_DLL.Protocol.Events.EVENT_HS_BAC_PASS), EventDate = dt.AddHours(i) });
            string sLogFile = Path.Combine(m_sDir, "log.ev2");
            cEventLogSerializable.EncryptEventlog(oLog, sLogFile);

            // Besides the PDF, the call writes each section's rows to eventlogdetails_<code>.xml
            // in the client folder, which fSection reads back by event code.
            new cReportClient(oClientData).GetEventlogSummaryPDF(sLogFile, 1500);

            Func<EventLogCodeID, List<cRptEventLogDetailDR>> fSection = n => {
                using (var oReader = new StreamReader(oClientData.GetPath("eventlogdetails_" + (int)n + ".xml")))
                    return (List<cRptEventLogDetailDR>)new System.Xml.Serialization.XmlSerializer(typeof(List<cRptEventLogDetailDR>)).Deserialize(oReader);
            };
            List<cRptEventLogDetailDR> colWarn = fSection(EventLogCodeID.AlcoholWarning), colNone = fSection(EventLogCodeID.None);
            // The warnings at hours 0 and 4 have overlapping neighbourhoods. Eight rows with eight
            // distinct times mean that the shared rows appear only once.
            Assert.Equal(8, colWarn.Select(r => r.EvtDT).Distinct().Count());
            Assert.Equal(8, colWarn.Count);
            // The disconnect section holds four rows, with the '**' alert only on the last one; a
            // null alert counts as empty in the comparison.
            Assert.Equal(new[] { "", "", "", "**" }, colNone.Select(r => r.Alert ?? ""));
        }

        [Fact]
        public void ReportClient_EventlogPdfListsEachEventWithItsShownValue()
        {
            cClientData oClientData = NewClientData();
            var oLog = new cEventLogSerializable { HandsetSerialNumber = "FC1001", ServiceDate = DateTimeOffset.Now };
            var dt = new DateTimeOffset(2024, 5, 6, 8, 0, 0, TimeSpan.Zero);
            oLog.Events.Add(new SerializableEventLogDetailItem { EventCode = (int)EventLogCodeID.AlcoholWarning, EventValue = 0.0251, EventDate = dt });
            oLog.Events.Add(new SerializableEventLogDetailItem { EventCode = (int)EventLogCodeID.NDIRClosedness, EventValue = 84.88659106070715, EventDate = dt.AddMinutes(1) });
            string sLogFile = Path.Combine(m_sDir, "log.sevt");
            cEventLogSerializable.EncryptEventlog(oLog, sLogFile);

            // Unlike the summary, this report lists each event; the returned path is opened below.
            string sPdf = new cReportClient(oClientData).GetEventlogPDF(sLogFile, 1500);

            using (PdfDocument oPdf = PdfDocument.Open(sPdf))
            {
                string sText = string.Join(" ", oPdf.GetPages().SelectMany(p => p.GetWords()).Select(w => w.Text));
                // the reading as logged; the NDIR closedness rescaled to the 0..5 scale
                Assert.Contains("EvtVal: 0.025", sText);
                Assert.Contains("EvtVal: 5.01", sText);
            }
        }
    }
}
