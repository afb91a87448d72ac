/*
 * Turns stored invoice records and device event log files into PDF reports. Every build follows
 * the same path: it gathers data through the shared cClientData into report row objects, writes
 * those rows to fixed-name XML files under the client data path, loads a named report object that
 * reads that XML, and exports it to a PDF path made unique by FileUtil. An invoice is built only
 * once, and only the resulting file name is stored on the invoice. Event logs are parsed into a
 * header and detail rows; the summary variant first tags detail rows with alert groups and writes
 * one filtered XML file per group. Because the XML file names are fixed, each build overwrites the
 * data files left by the previous one.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Linq;

using PlusClientData;
using PlusReportCommon;
using PlusBusiCommon;
using PlusDataTransfer;
using PlusResource;
using PlusBusi;
using PlusCommon;
using PlusDomain;
using BRIDEVEL_DeviceCommon;

using UnifiedLocalRepository;

namespace PlusClientHelper
{
    public class cReportClient
    {
        /// <summary>
        /// Subfolder, relative to the client data path, that receives the generated invoice PDFs.
        /// </summary>
        public const string k_Dir_RptInvoice = @"invoice\";

        /// <summary>
        /// Shared client data source used for lookups, path resolution, language text and exception
        /// logging; set once in the constructor.
        /// </summary>
        private readonly cClientData m_oClientData;

        public cReportClient(cClientData oClientData)
        {
            m_oClientData = oClientData;
        }

        /// <summary>
        /// Returns the same invoice object. The PDF is generated only while PDFFileName is null. On
        /// success only the bare file name is stored, not the folder, so the invoice folder must be
        /// resolved again to open it. When the build fails the name stays null and the next call
        /// tries again.
        /// </summary>
        public cInvoice GetInvoicePDF(cInvoice oInvoice,LocationID iClientLocationID)
        {
            if (oInvoice.PDFFileName == null)//create it
            {
                string sInvoicePdfPath = BuildInvoiceReport(oInvoice, iClientLocationID);
                if (!string.IsNullOrWhiteSpace(sInvoicePdfPath))
                {
                    oInvoice.PDFFileName = Path.GetFileName(sInvoicePdfPath);
                }
            }

            return oInvoice;
        }

        /// <summary>
        /// Does nothing here, so messages raised while building go nowhere unless a derived class
        /// overrides this method to show them.
        /// </summary>
        public virtual void Interaction_MsgBox(string s)
        {
            // blank
        }

        /// <summary>
        /// Assembles the invoice header, payment rows and detail rows from the invoice plus local
        /// location, vehicle, client, option and fee data, then hands them to BuildInvoicePDF.
        /// Returns the PDF path, or null when no vehicle snapshot can be found or the export fails.
        /// </summary>
        private string BuildInvoiceReport(cInvoice oInvoice, LocationID iClientLocationID)
        {
            // Service provider details come from the current location, not from iClientLocationID.
            // A missing record is replaced with an empty one, so the sp fields below read defaults
            // instead of failing.
            cLocationDR oLocationDR = m_oClientData.GetLocationDR(m_oClientData.GetLocationIDCur());
            if (oLocationDR == null)
            {
                oLocationDR = new cLocationDR();
            }

            // get the vehicle snapshot for current client      
            // first pass, use what's in the manifest if available, but don't create it there if not
            cOfflineSnapshotDR oSnapshotVehicle = m_oClientData.GetVehicleSnapshotFromManifest(cNull.ToSysInt64(oInvoice.VehicleID));
            // A VehicleID of 0 means the manifest had no snapshot. The snapshot may still come
            // back null from regular storage, in which case no report is built.
            if (oSnapshotVehicle.VehicleID == 0)
            {
                // if we don't find it in the manifest then try regular snapshot storage
                cDataLocation oDataLocation = m_oClientData.GetDataLocation(iClientLocationID, JurisdictionID.NONE);//no need use invoice JUR
                // The fallback lookup uses the invoice's vehicle ID against the client location's
                // storage.
                oSnapshotVehicle = oDataLocation.GetSnapshotForVehicle(Convert.ToInt64(oInvoice.VehicleID));
                // When neither source has a snapshot, a message is raised and null is returned, so
                // GetInvoicePDF leaves PDFFileName null.
                if (oSnapshotVehicle == null)
                {
                    this.Interaction_MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.msgNoVehicleSnapshotForInvoice));
                    return null;
                }
            }

            // When the vehicle isn't stored locally, a blank vehicle built from the jurisdiction
            // info is used, so VIN, plate, make and model come out empty or default.
            cVehicle oVehicle = m_oClientData.GetVehicleLocal(cNull.ToSysInt64(oInvoice.VehicleID), iClientLocationID);
            if (oVehicle == null)
            {
                oVehicle = cPlusBusiBase.Create<cVehicle>(m_oClientData.GetJurInfo(), null);
            }

            cClient oClient = m_oClientData.GetClientLocal(cNull.ToSysInt64(oInvoice.ClientID), iClientLocationID);
            // A null OptionSettingID becomes -1 before the lookup. This setting is only read
            // later, when the unified options can't be used.
            OptionSetting oOptionSetting = m_oClientData.GetDataStatic().LoadLocalOptionSetting(cNull.ToSysInt32(oClient.OptionSettingID,-1), iClientLocationID);

            // Only IDs above zero use the unified options repository. A null ID becomes -1, and
            // both that and zero skip the repository, leaving the success flag false.
            int iUnifiedOptionsID = cNull.ToSysInt32(oClient.UnifiedOptionID, -1);
            int nServiceReminderPeriod = 0;
            int nGracePeriod = 0;
            bool fUnifiedResultSuccess = false;

            if (iUnifiedOptionsID > 0)// not a Lite user
            {
                try
                {
                    // The flag is set before any work so that any exception in the block resets it
                    // in the catch. That includes a missing key, where FirstOrDefault yields a
                    // default pair with no value, and text that TimeSpan can't parse. In either
                    // case the report uses the option setting values instead.
                    fUnifiedResultSuccess = true;
                    // Options are read for the current location ID, not for iClientLocationID.
                    var unifiedOptions = UnifiedLocalRepository.Options.GetAllOptions(iUnifiedOptionsID, (int)m_oClientData.GetLocationIDCur());
                    var kvGracePeriod = unifiedOptions.Where(x => x.Key.Equals("Grace Service Period")).FirstOrDefault();
                    var kvReminderPeriod = unifiedOptions.Where(x => x.Key.Equals("Service Reminder Period")).FirstOrDefault();
                    // Only whole days are kept: a stored value of "7.12:00:00" parses to 7 days 12
                    // hours and becomes 7.
                    var gracePeriod = TimeSpan.Parse(kvGracePeriod.Value.ToString());
                    nGracePeriod = gracePeriod.Days;
                    var reminderPeriod = TimeSpan.Parse(kvReminderPeriod.Value.ToString());
                    nServiceReminderPeriod = reminderPeriod.Days;
                }
                catch (Exception)
                {
                    // Either period may already have been assigned before the failure, but both
                    // are ignored once the flag is false.
                    fUnifiedResultSuccess = false;
                }
            }

            // Name is built as last name with its optional suffix, then first and middle names,
            // separated by spaces; the probation officer comes from the vehicle snapshot, not the
            // client.
            cRptInvoiceDR oRptInvoiceDR = new cRptInvoiceDR
            {
                AcctBal = cNull.ToSysDecimal(oInvoice.PrevBal),
                custID = cNull.ToSysInt64(oInvoice.ClientID),
                Name = oClient.LastName + m_oClientData.GetDataStatic().GetNameSuffixWithSpace(cNull.ToSysInt32(oClient.NameSuffixID,-1)) + " " + oClient.FirstName + " " + oClient.MidName,
                Address = oClient.HomeAddr1 + " " + oClient.HomeAddr2,
                City = oClient.City,
                State = oClient.State,
                Zip = oClient.Zip,
                Phone = oClient.HomePhone,
                WorkPhone = oClient.WorkPhone,
                WorkExtension = oClient.WorkExtension,
                dob = Convert.ToString(oClient.DOB),
                License = oClient.DLNum,
                County = oClient.County,
                cProbationOfficer = oSnapshotVehicle.POName,
                cProgramID = oClient.Program,
                BrandID = cNull.ToSysInt32(oInvoice.BrandID, -1)
            };
            // Program type text is looked up from the client's program type, with null mapped to
            // -1.
            oRptInvoiceDR.cProgType = m_oClientData.GetDataStatic().GetProgramTypeText((ProgramTypeID)cNull.ToSysInt32(oClient.ProgramTypeID,-1));

            // When the snapshot's next appointment is this invoice's appointment, the scheduled
            // time is printed; otherwise the invoice date stands in as the service date. A null
            // AppointmentID becomes -1, so it matches only a snapshot whose NextApptID is also -1.
            if (oSnapshotVehicle.NextApptID == cNull.ToSysInt32(oInvoice.AppointmentID, -1))// calendared
            {
                oRptInvoiceDR.ApptTime = oSnapshotVehicle.NextApptDT.ToString();
            }
            else
            {
                oRptInvoiceDR.ApptTime = oInvoice.InvoiceDate.ToString();//date of service
            }
            
            // Fee list for the client's location. When it is empty a message is raised but the
            // build continues, and the reason and transaction type fields stay unset.
            List<cFeeListLocClientDR> oFeeListLocClientDR = m_oClientData.GetDataStatic().GetFeeList(iClientLocationID);

            if (oFeeListLocClientDR.Count <= 0)
            {
                this.Interaction_MsgBox(m_oClientData.LangResource.GetTextC(ResTextClient.msgNoVehicleSnapshotForInvoice) + m_oClientData.GetLocationPath(iClientLocationID, "FeeList"));
            }

            // Narrows the list to rows for the snapshot's fee group and the invoice's service.
            // When more than one row remains, the first one supplies the reason and description.
            oFeeListLocClientDR = oFeeListLocClientDR.Where(x => x.FeeGroupID == oSnapshotVehicle.FeeGroupID).ToList();
            oFeeListLocClientDR = oFeeListLocClientDR.Where(x => x.ServiceID == Convert.ToInt32(oInvoice.ServiceID)).ToList();

            if (oFeeListLocClientDR.Count > 0)
            {
                oRptInvoiceDR.AReason = oFeeListLocClientDR[0].Reason;
                oRptInvoiceDR.ATransType = oFeeListLocClientDR[0].Description;
            }

            oRptInvoiceDR.VIN = oVehicle.VIN; 
            oRptInvoiceDR.vLicense = oVehicle.LicensePlate;
            List<cTupleID> oTupleVehicleMake = null;
            oRptInvoiceDR.vMake = m_oClientData.GetDataStatic().GetVehicleMakeText((VehicleMakeID)cNull.ToSysInt32(oVehicle.VehicleMakeID,-1), ref oTupleVehicleMake);
            oRptInvoiceDR.vModel = oVehicle.Model;

            // The invoice's own odometer reading wins when it is above zero. A null reading
            // becomes -1 and, like zero, falls back to the vehicle's stored odometer.
            if (cNull.ToSysInt32(oInvoice.Odometer, -1) > 0)
            {
                oRptInvoiceDR.vOdometer = oInvoice.Odometer.ToString();
            }
            else
            {
                oRptInvoiceDR.vOdometer = Convert.ToString(oVehicle.Odometer);
            }

            oRptInvoiceDR.vYear = oVehicle.VehYear.ToString();
            oRptInvoiceDR.cNextSchedAppt = oInvoice.NextAppointmentDT.ToString();
            oRptInvoiceDR.cNextSvcDt = oInvoice.NextServiceDate.ToString();
            oRptInvoiceDR.cSerialNum = oInvoice.SerialNumber;
            oRptInvoiceDR.InvoiceDate = oInvoice.InvoiceDate.ToString();
            oRptInvoiceDR.InvoiceNumber = cNull.ToSysInt64(oInvoice.InvoiceNumber);
            oRptInvoiceDR.TaxableAmt = cNull.ToSysDecimal(oInvoice.TaxableAmt);
            oRptInvoiceDR.TotalTax = cNull.ToSysDecimal(oInvoice.TotalTax);
            oRptInvoiceDR.NonTaxAmt = cNull.ToSysDecimal(oInvoice.NonTaxAmt);
            oRptInvoiceDR.InvoiceAmt = cNull.ToSysDecimal(oInvoice.InvoiceAmt);
            oRptInvoiceDR.Notes = oInvoice.Note;
            oRptInvoiceDR.spid = oLocationDR.LocationID;
            oRptInvoiceDR.spName = oLocationDR.DisplayName;
            oRptInvoiceDR.spAdd1 = oLocationDR.Address1;
            oRptInvoiceDR.spAdd2 = oLocationDR.Address2;
            oRptInvoiceDR.spCity = oLocationDR.City;
            oRptInvoiceDR.spState = oLocationDR.State;
            oRptInvoiceDR.spZip = oLocationDR.Zip;

            // The second phone number is preferred; the first is used only when the second is null
            // or empty.
            if (oLocationDR.Phone2 == null || oLocationDR.Phone2 == "")
            {
                oRptInvoiceDR.spPhone = oLocationDR.Phone1;
            }
            else
            {
                oRptInvoiceDR.spPhone = oLocationDR.Phone2;
            }

            oRptInvoiceDR.spRegistrationID = oLocationDR.RegistrationNum;
            // The reminder period maps to the before-service grace field and the grace period to
            // the after-service field.
            if(fUnifiedResultSuccess)
            {
                oRptInvoiceDR.GracePeriodBeforeServ = nServiceReminderPeriod;
                oRptInvoiceDR.GracePeriodAfterServ = nGracePeriod;
            }
            else
            {
                oRptInvoiceDR.GracePeriodBeforeServ = oOptionSetting.Grace_Period_Before_Serv;
                oRptInvoiceDR.GracePeriodAfterServ = oOptionSetting.Grace_Period_After_Serv;
            }
            oRptInvoiceDR.ClientTypeID = cNull.ToSysInt32(oClient.ClientTypeID,-1);
            oRptInvoiceDR.LanguageID = cNull.ToSysInt32(oClient.LanguageID,-1);
                      
            // payments
            List<cRptInvoicePaymentsDR> oColRptInvPayments = new List<cRptInvoicePaymentsDR>();
            // Payments are printed as negative amounts so they read as credits: a payment of 50.00
            // appears as -50.00. TempOrder 1 places payments ahead of adjustments, which use 2.
            foreach (cPayment oPayment in oInvoice.Payments)
            {
                cRptInvoicePaymentsDR oRptInvPaymentsDR = new cRptInvoicePaymentsDR
                {
                    Amt = (cNull.ToSysDecimal(oPayment.Amt) * -1),
                    Description = oPayment.Description + " Payment",
                    AddDT = oPayment.PaymentDT.ToString(),
                    RefNo = oPayment.RefNo,
                    TempOrder = 1
                };

                oColRptInvPayments.Add(oRptInvPaymentsDR);
            }
            foreach (cAdjustment oAdjustment in oInvoice.Adjustments)
            {
                // The adjustment's sign comes from its Factor: 20.00 with a factor of -1 appears
                // as -20.00, and with a factor of 1 as 20.00. An adjustment with no date is
                // stamped with the current time.
                cRptInvoicePaymentsDR oRptInvPaymentsDR = new cRptInvoicePaymentsDR
                {
                    Amt = (cNull.ToSysDecimal(oAdjustment.Amt) * cNull.ToSysDecimal(oAdjustment.Factor)),
                    Description = oAdjustment.Description + " Adjustment",
                    AddDT = (oAdjustment.AdjustmentDT == null) ? DateTime.Now.ToString() : oAdjustment.AdjustmentDT.ToString(),
                    TempOrder = 2
                };

                oColRptInvPayments.Add(oRptInvPaymentsDR);
            }

            
            // detail items
            List<cRptInvoiceDetailDR> oColRptInvDetails = new List<cRptInvoiceDetailDR>();
            // Quantity and service ID are narrowed to 16-bit values for the report rows.
            foreach (cInvoiceDetail oInvDetail in oInvoice.DetailItems)
            {
                cRptInvoiceDetailDR oRptInvDetailDR = new cRptInvoiceDetailDR
                {
                    itemdesc = oInvDetail.Description,
                    qty = cNull.ToSysInt16(oInvDetail.Qty),
                    unitprice = cNull.ToSysDecimal(oInvDetail.UnitPrice),
                    ServiceID = cNull.ToSysInt16(oInvDetail.ServiceID)
                };

                oColRptInvDetails.Add(oRptInvDetailDR);
            }
                      
            return BuildInvoicePDF(oRptInvoiceDR, oColRptInvPayments, oColRptInvDetails);
        }

        /// <summary>
        /// Writes the three data sets to fixed-name XML files in the client data path, points the
        /// invoice report object at the header file, and exports the PDF into the invoice folder.
        /// Any exception in that sequence is logged and becomes a null return, which GetInvoicePDF
        /// treats as no file.
        /// </summary>
        private string BuildInvoicePDF(cRptInvoiceDR oRptInvoiceDR, List<cRptInvoicePaymentsDR> oColRptInvPayments, List<cRptInvoiceDetailDR> oColRptInvDetails)
        {
            string sDestinationDir = m_oClientData.GetPath(k_Dir_RptInvoice);
            // The unique target path is chosen before the try block; the folder itself is created
            // just before export.
            string sFileName = FileUtil.GetUniqueFilePath(sDestinationDir, "", ".pdf");

            try
            {
                // serialize the data to xml
                cObject.ToFileXML(m_oClientData.GetPath("invoice.xml"), oRptInvoiceDR);
                // Details and payments go to their own fixed file names beside invoice.xml; only
                // the header file path is handed to the report object.
                cObject.ToFileXML(m_oClientData.GetPath("invoicedetails.xml"), oColRptInvDetails);
                cObject.ToFileXML(m_oClientData.GetPath("invoicepayments.xml"), oColRptInvPayments);

                // create the report object
                var oXrReport = PlusReportCommon.cXtraReport.GetReportObject("BRIDEVEL_ReportClient.OfflineInvoice");
                oXrReport.XmlDataPath = m_oClientData.GetPath("invoice.xml");

                // export it to pdf
                FileUtil.DirCreate(sDestinationDir);
                // Removes any file already at the chosen path before export.
                FileUtil.FileDelete(sFileName);
                oXrReport.ExportToPdf(sFileName);

                return sFileName;
            }
            catch (Exception ex)
            {
                this.m_oClientData.LogException(ex, false);

                return null;
            }
        }
 
        /// <summary>
        /// Given the path to a xml eventlog file, will build xml for a pdf based upon that file
        /// </summary>
        public string GetEventlogPDF(string sFileName, int iTodaysMileage)
        {
            // Header and detail rows start empty and are filled by BuildEventlogData. If the file
            // cannot be read they stay empty, and the report is still produced from them.
            cRptEventLogDR oRptEventlogDR = new cRptEventLogDR();
            List<cRptEventLogDetailDR> oColRptEventlogDetailsDR = new List<cRptEventLogDetailDR>();

            BuildEventlogData(sFileName, iTodaysMileage, ref oRptEventlogDR, ref oColRptEventlogDetailsDR);

            // The full listing uses every detail row, with no alert tagging.
            return BuildEventlogPDF(oRptEventlogDR, oColRptEventlogDetailsDR, "BRIDEVEL_ReportClient.EventLogXML");

        }
 
        /// <summary>
        /// Given the path to a xml eventlog file, will build xml for a pdf based upon that file
        /// </summary>
        public string GetEventlogSummaryPDF(string sFileName, int iTodaysMileage)
        {
            cRptEventLogDR oRptEventlogDR = new cRptEventLogDR();
            List<cRptEventLogDetailDR> oColRptEventlogDetailsDR = new List<cRptEventLogDetailDR>();

            BuildEventlogData(sFileName, iTodaysMileage, ref oRptEventlogDR, ref oColRptEventlogDetailsDR);

            // Tagging must run before serialization, because BuildEventlogSummaryPDF filters rows
            // by their alert code.
            BuildELSummaryValues(ref oColRptEventlogDetailsDR);

            return BuildEventlogSummaryPDF(oRptEventlogDR, oColRptEventlogDetailsDR, "BRIDEVEL_ReportClient.ELSummaryMainXML");
        }

        /// <summary>
        /// Uses the same data path as GetEventlogPDF, but renders with the photo report, which
        /// reads the header file rather than the detail file.
        /// </summary>
        public string GetEventlogPhotoPDF(string sFileName, int iTodaysMileage)
        {
            cRptEventLogDR oRptEventlogDR = new cRptEventLogDR();
            List<cRptEventLogDetailDR> oColRptEventlogDetailsDR = new List<cRptEventLogDetailDR>();

            BuildEventlogData(sFileName, iTodaysMileage, ref oRptEventlogDR, ref oColRptEventlogDetailsDR);

            return BuildEventlogPhotoPDF(oRptEventlogDR, oColRptEventlogDetailsDR, "BRIDEVEL_ReportClient.PhotoELSummaryMainXML");

        }

        /// <summary>
        /// Runs the summary preparation with a mileage of 1 and returns the tagged detail rows
        /// instead of a PDF, so the tagging can be inspected without exporting.
        /// </summary>
        public List<cRptEventLogDetailDR> GetTestData(string sFileName)
        {
            cRptEventLogDR oRptEventlogDR = new cRptEventLogDR();
            List<cRptEventLogDetailDR> oColRptEventlogDetailsDR = new List<cRptEventLogDetailDR>();

            BuildEventlogData(sFileName, 1, ref oRptEventlogDR, ref oColRptEventlogDetailsDR);

            BuildELSummaryValues(ref oColRptEventlogDetailsDR);

            return oColRptEventlogDetailsDR;
        }

        /// <summary>
        /// Same preparation as GetTestData, but returns the header row wrapped in a one-item list.
        /// Its counters and dates are filled; the tagging only affects the detail rows.
        /// </summary>
        public List<cRptEventLogDR> GetTestData2(string sFileName)
        {
            cRptEventLogDR oRptEventlogDR = new cRptEventLogDR();
            List<cRptEventLogDetailDR> oColRptEventlogDetailsDR = new List<cRptEventLogDetailDR>();

            BuildEventlogData(sFileName, 1, ref oRptEventlogDR, ref oColRptEventlogDetailsDR);

            BuildELSummaryValues(ref oColRptEventlogDetailsDR);

            return new List<cRptEventLogDR>() { oRptEventlogDR };
        }

        /// <summary>
        /// Parses the event log file, fills the header passed in and appends one row per event to
        /// the list passed in, counting starts, tests, warnings, fails and violations along the
        /// way. Event codes are converted and given localized descriptions, and some values are
        /// rewritten before being stored.
        /// </summary>
        private void BuildEventlogData(string sFileName, int iTodaysMileage, ref cRptEventLogDR oRptEventlog, 
                                                ref List<cRptEventLogDetailDR> colRptEventlogDetail)
        {
            cEventlogFileDR oEventlogDR = new cEventlogFileDR();
            // On a read failure the method returns before touching the header or list, so counts
            // and dates stay at their defaults.
            if (!oEventlogDR.Read_EventLog(sFileName, m_oClientData.GetLogPhotosDir())) 
            {
                this.Interaction_MsgBox("Failed to load eventlog: " + sFileName);
                return;
            }

            // eventlog header
            oRptEventlog.Mileage = iTodaysMileage;
            // Distance since the previous monitor visit is today's mileage minus the odometer
            // stored in the log: 12,500 today with 12,000 in the log gives 500.
            oRptEventlog.MilesSinceLastMonitor = iTodaysMileage - oEventlogDR.Odometer;
            oRptEventlog.relayserial = oEventlogDR.RelayNumber;
            oRptEventlog.serialnumber = oEventlogDR.SerialNumber;
            oRptEventlog.ServiceDate = oEventlogDR.LogDownloadDT.ToString();
            oRptEventlog.TotalEvents = oEventlogDR.EventCount;
            oRptEventlog.FirmwareDisplayDescription = oEventlogDR.FirmwareVersion;
            oRptEventlog.FirstName = oEventlogDR.FirstName;
            oRptEventlog.MidName = oEventlogDR.MiddleName;
            oRptEventlog.LastName = oEventlogDR.LastName;
            oRptEventlog.ClientPhotoFile = oEventlogDR.ClientPhotoFile;

            // eventlog details
            short nStarts = 0;
            short nAlcoholTestsDone = 0;
            short nWarns = 0;
            short nFails = 0;
            short nInvalidSamples = 0;

            cRptEventLogDetailDR dr = null;
            if (oEventlogDR.EventCount > 0)
            {
                // get the list of eventcodes
                List<EventLogCodeDO> oListEventCode = this.m_oClientData.GetDataStatic().GetEventLogCodeList();
                // Descriptions are limited to the jurisdiction's default language.
                oListEventCode = oListEventCode.Where(x => x.LanguageID == Convert.ToInt32(this.m_oClientData.GetJurInfo().LanguageDefault)).ToList();

                // Time of the latest temp, current or remote start. Until one is seen it holds
                // DateTime.MinValue, so the first direct, bypass or service start always counts as
                // more than two days later.
                DateTime dDate = new DateTime();
                // Each raw code is converted with the previous converted code as context, so
                // events must be processed in log order.
                string sLastEvtCode = "";
                // Assumes EventLogDetails holds at least EventCount entries.
                for (int i = 0; i < oEventlogDR.EventCount; i++)
                {
                    cEventlogFileDetailDR oEventlogDetailDR = oEventlogDR.EventLogDetails[i];
                    int n = oEventlogDetailDR.EventType;
                    string s = cEventLogCode.ConvertEventCode(n.ToString(), sLastEvtCode);
                    sLastEvtCode = s;

                    // eventLog description, and values
                    n = int.Parse(s);
                    // An EventValue of -1 prints as blank; other values get three decimals, so
                    // 0.0456 prints as 0.046.
                    dr = new cRptEventLogDetailDR
                    {
                        EventLogCodeID = n,
                        EvtDesc = m_oClientData.GetDataStatic().GetEventlogCodeText((EventLogCodeID)n, oListEventCode),
                        EvtDT = oEventlogDetailDR.EventTime.ToString(),
                        EvtVal = oEventlogDetailDR.EventValue == -1 ? "" : oEventlogDetailDR.EventValue.ToString("#0.000"),
                        PhotoFile = oEventlogDetailDR.PhotoFile
                    };

                    switch ((EventLogCodeID)n)
                    {
                        case EventLogCodeID.TempStart:
                        case EventLogCodeID.CurrentStart:
                        case EventLogCodeID.RemoteStart:
                            dDate = oEventlogDetailDR.EventTime;
                            break;

                        case EventLogCodeID.DirectStart:
                        case EventLogCodeID.BypassStart:
                        case EventLogCodeID.ServiceStart:
                            nStarts++;
                            // A gap counts only when its whole-day part exceeds two: a start 2
                            // days 23 hours after the marker is ignored, while one 3 days later is
                            // recorded. Each later qualifying start overwrites the text, so only
                            // the last such pair is shown.
                            if ((Convert.ToDateTime(dr.EvtDT) - Convert.ToDateTime(dDate)).Days > 2)
                            {
                                oRptEventlog.OverDaysBetweenStarts = dDate.ToString() + " and " + dr.EvtDT;
                            }
                            break;

                        case EventLogCodeID.AlcoholWarning:
                            nWarns++;
                            break;

                        case EventLogCodeID.AlcoholFail:
                        case EventLogCodeID.RetestFail:
                            nFails++;
                            break;

                        // Every event listed here adds to the violations total, not only invalid
                        // samples.
                        case EventLogCodeID.InvalidSample:
                        case EventLogCodeID.NotUsedForLongTime:
                        case EventLogCodeID.DSFail:
                        case EventLogCodeID.EngineStopped:
                        case EventLogCodeID.TempAlarm:
                        case EventLogCodeID.CanLimiterExpired:
                        case EventLogCodeID.AlcoholHighTemp:
                        case EventLogCodeID.AlcoholLowTemp:
                        case EventLogCodeID.PowerReset:
                        case EventLogCodeID.PowerRemoved:
                        case EventLogCodeID.PowerResent:
                        case EventLogCodeID.AlcoholSaturation:
                        case EventLogCodeID.BufferError:
                        case EventLogCodeID.CanBusConnectionLost:
                            nInvalidSamples++;
                            break;

                        case EventLogCodeID.RollingRetestResult:
                        case EventLogCodeID.RetestNoStart:
                        case EventLogCodeID.ManualRetestResult:

                            // test record
                            nAlcoholTestsDone++;

                            // Blank values, from an EventValue of -1, skip the clamp. Nonzero
                            // readings below the jurisdiction's BrAC filter level print as 0.000:
                            // with a level of 0.020, a reading of 0.015 becomes 0.000 while 0.025
                            // is kept.
                            if (cNull.IsNumeric(dr.EvtVal))
                            {
                                decimal cAlcoholBrAcFilterClamp = m_oClientData.GetJurDO().BrACFilterLevel;
                                decimal dAlval = cNull.ToSysDecimal(dr.EvtVal);
                                if (dAlval != 0 && dAlval < cAlcoholBrAcFilterClamp)
                                {
                                    // clamp it
                                    dr.EvtVal = "0.000";
                                }
                            }

                            break;

                        case EventLogCodeID.NDIRClosedness:
                            // The stored text value is converted back to a number, rescaled with
                            // the fixed factors, offset by 0.005 and rounded to two decimals
                            // before being written back as text.
                            double pc = cNull.ToSysDouble(dr.EvtVal);
                            double f = (pc * 5 / 84.88659106070715) + 0.005;//format back to a number
                            dr.EvtVal = Math.Round(f, 2).ToString();
                            break;

                        default:
                            break;
                    }

                    colRptEventlogDetail.Add(dr);

                    // The first row's time becomes the log start; after the loop, the last row's
                    // time becomes the log end.
                    if (i == 0)
                    {
                        oRptEventlog.LogBeginDt = dr.EvtDT;
                    }
                }

                if (dr != null)
                    oRptEventlog.LogEndDt = dr.EvtDT;
            }
            else
            {
                // build a fake record to force an report header
                dr = new cRptEventLogDetailDR
                {
                    EventLogCodeID = -1,
                    EvtDesc = "No Events",
                    EvtDT = DateTime.Now.ToString(),
                    EvtVal = ""
                };
                // A placeholder row with code -1 keeps the detail data non-empty so the report
                // still renders its header; begin and end times are both set to the current time.
                colRptEventlogDetail.Add(dr);

                oRptEventlog.LogBeginDt = DateTime.Now.ToString();
                oRptEventlog.LogEndDt = DateTime.Now.ToString();
            }


            // calculated values
            oRptEventlog.EngineStarts = nStarts;
            // Counters are copied even when the file had no events, leaving them at zero.
            oRptEventlog.TotalTests = nAlcoholTestsDone;
            oRptEventlog.TotalWarns = nWarns;
            oRptEventlog.TotalFails = nFails;
            oRptEventlog.TotalViolations = nInvalidSamples;
        }

        /// <summary>
        /// Walks only the rows that existed when it started: nCount is captured once, so duplicates
        /// appended by TagELSummaryAlert are never scanned themselves. Each alerting event tags
        /// itself and its neighbors with an alert group. Some groups gather several event codes
        /// under one code; for example, BatteryLow and PowerRemoved both go under PowerReset.
        /// </summary>
        private void BuildELSummaryValues(ref List<cRptEventLogDetailDR> colRptEventlogDetail)
        {
            for (int i = 0, nCount = colRptEventlogDetail.Count; i < nCount; i++) 
            {
                cRptEventLogDetailDR dr = colRptEventlogDetail[i];

                switch ((EventLogCodeID)dr.EventLogCodeID)
                {
                    case EventLogCodeID.None:
                    case EventLogCodeID.NotUsedForLongTime:
                    case EventLogCodeID.EngineStopLong:
                    case EventLogCodeID.DSFail:
                    case EventLogCodeID.AlcoholFail:
                    case EventLogCodeID.TamperingAttempt:
                    case EventLogCodeID.TempAlarm:
                    case EventLogCodeID.CanLimiterExpired:
                    case EventLogCodeID.AlcoholWarning:
                    case EventLogCodeID.BatteryRemovedWarning:
                    case EventLogCodeID.RelayReboot:
                    case EventLogCodeID.CanBusConnectionLost:
                        TagELSummaryAlert(ref colRptEventlogDetail, i, (EventLogCodeID)dr.EventLogCodeID);
                        break;

                    case EventLogCodeID.EngineStopped:
                    case EventLogCodeID.PowerReset:
                    case EventLogCodeID.EngineStopUnexpected:
                    case EventLogCodeID.EngineRunningNoStart:
                        TagELSummaryAlert(ref colRptEventlogDetail, i, EventLogCodeID.EngineStopped);
                        break;

                    case EventLogCodeID.PowerRemoved:
                    case EventLogCodeID.PowerResent:
                    case EventLogCodeID.BatteryLow:
                    case EventLogCodeID.BatteryHigh:
                        TagELSummaryAlert(ref colRptEventlogDetail, i, EventLogCodeID.PowerReset);
                        break;

                    case EventLogCodeID.InvalidSample:
                    case EventLogCodeID.AlcoholHighTemp:
                    case EventLogCodeID.AlcoholLowTemp:
                    case EventLogCodeID.AlcoholSaturation:
                    case EventLogCodeID.BufferError:
                    case EventLogCodeID.BlowTooShort:
                    case EventLogCodeID.BlowInterrupted:
                    case EventLogCodeID.BreathTempHigh:
                    case EventLogCodeID.BreathTempLow:
                        TagELSummaryAlert(ref colRptEventlogDetail, i, EventLogCodeID.InvalidSample);
                        break;

                    case EventLogCodeID.IgnitionRetestResult:
                    case EventLogCodeID.RandomRetestSkip:
                    case EventLogCodeID.RetestMissed:
                    case EventLogCodeID.RetestRefused:
                        TagELSummaryAlert(ref colRptEventlogDetail, i, EventLogCodeID.IgnitionRetestResult);
                        break;

                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Tags rows from three before to three after iLogItem, clamped to the list bounds: for
        /// item 5 in a 7-row list, rows 2 through 6 are tagged, and for item 1 the window starts at
        /// row 0. The alerting row itself also gets the "**" marker.
        /// </summary>
        private void TagELSummaryAlert(ref List<cRptEventLogDetailDR> colRptEventlogDetail, int iLogItem,EventLogCodeID iTagCode)
        {
            // tag this item and nearby items
            for (int i = iLogItem - 3; i <= iLogItem+3; i++)
            {
                // Resetting a negative index to 0 makes the window start at the first row; the
                // loop then continues upward to iLogItem+3.
                if(i<0)
                    i = 0;

                if(i>(colRptEventlogDetail.Count-1))
                    break;

                cRptEventLogDetailDR drTag = colRptEventlogDetail[i];
                // A value of -1 is treated as untagged, so the row simply takes this group's code.
                if (drTag.AlertEventLogCodeID == -1)
                {
                    if (i == iLogItem)
                        drTag.Alert = "**";

                    // A row reached first by one group keeps that group; a later, different group
                    // covering it goes through the duplicate branch instead, and the same group is
                    // ignored.
                    drTag.AlertEventLogCodeID = (int)iTagCode;
                }
                else if (drTag.AlertEventLogCodeID != (int)iTagCode)
                {
                    //add a duplicate, but tagged-with-a-different code
                    cRptEventLogDetailDR drDuplicate = new cRptEventLogDetailDR
                    {
                        EventLogCodeID = drTag.EventLogCodeID,
                        EvtDesc = drTag.EvtDesc,
                        EvtDT = drTag.EvtDT,
                        EvtVal = drTag.EvtVal,
                        AlertEventLogCodeID = (int)iTagCode
                    };

                    if (i == iLogItem)
                        drDuplicate.Alert = "**";

                    // The copy keeps code, description, time and value and is appended at the end
                    // of the list, outside every window's index range. The row can therefore
                    // appear in the filtered files of both groups.
                    colRptEventlogDetail.Add(drDuplicate);
                }
            }
        }

        /// <summary>
        /// Writes the header and all detail rows, then points the report at the detail file; the
        /// output goes to a unique path under general_reports. Unlike the invoice build, exceptions
        /// here are not caught and the folder isn't created first.
        /// </summary>
        private string BuildEventlogPDF(cRptEventLogDR oRptEventlog, List<cRptEventLogDetailDR> colRptEventlogDetail, string sReportFile)
        {
            // serialize the data to xml
            cObject.ToFileXML(m_oClientData.GetPath("eventlog.xml"), oRptEventlog);
            cObject.ToFileXML(m_oClientData.GetPath("eventlogdetails.xml"), colRptEventlogDetail);

            // just to free up some memory
            oRptEventlog = null;
            // Clearing the parameters drops only this method's references; the callers' own
            // variables still point at the objects.
            colRptEventlogDetail = null;

            // create the report object
            var oXrReport = PlusReportCommon.cXtraReport.GetReportObject(sReportFile);
            oXrReport.XmlDataPath = m_oClientData.GetPath("eventlogdetails.xml");
            oXrReport.FillDataSource();

            // export it to pdf
            string sDestinationDir = m_oClientData.GetPath("general_reports\\");
            string sFileName = FileUtil.GetUniqueFilePath(sDestinationDir, "", ".pdf");
            oXrReport.ExportToPdf(sFileName);

            return sFileName;
        }

        /// <summary>
        /// Writes the header plus one filtered detail file per alert group, then points the report
        /// at the header file.
        /// </summary>
        private string BuildEventlogSummaryPDF(cRptEventLogDR oRptEventlog, List<cRptEventLogDetailDR> colRptEventlogDetail, string sReportFile)
        {
            // serialize the data to xml
            cObject.ToFileXML(m_oClientData.GetPath("eventlog.xml"), oRptEventlog);
            // The sixteen calls match the sixteen group codes that BuildELSummaryValues can
            // assign. A group code added there needs a call here as well for its rows to be
            // written.
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.AlcoholWarning);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.AlcoholFail);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.DSFail);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.NotUsedForLongTime);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.EngineStopped);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.None);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.TempAlarm);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.CanLimiterExpired);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.PowerReset);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.TamperingAttempt);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.InvalidSample);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.IgnitionRetestResult);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.EngineStopLong);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.BatteryRemovedWarning);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.RelayReboot);
            SerializeFilteredELDetail(colRptEventlogDetail, EventLogCodeID.CanBusConnectionLost);

            // create the report object
            var oXrReport = PlusReportCommon.cXtraReport.GetReportObject(sReportFile);
            // The summary report reads eventlog.xml; the per-group files are written alongside it.
            oXrReport.XmlDataPath = m_oClientData.GetPath("eventlog.xml");
            oXrReport.FillDataSource();

            // export it to pdf
            string sDestinationDir = m_oClientData.GetPath("general_reports\\");
            string sFileName = FileUtil.GetUniqueFilePath(sDestinationDir, "", ".pdf");
            oXrReport.ExportToPdf(sFileName);

            return sFileName;
        }

        private string BuildEventlogPhotoPDF(cRptEventLogDR oRptEventlog, List<cRptEventLogDetailDR> colRptEventlogDetail, string sReportFile)
        {
            // serialize the data to xml
            cObject.ToFileXML(m_oClientData.GetPath("eventlog.xml"), oRptEventlog);
            // Writes the full detail list like BuildEventlogPDF, but the report is pointed at the
            // header file instead.
            cObject.ToFileXML(m_oClientData.GetPath("eventlogdetails.xml"), colRptEventlogDetail);

            // just to free up some memory
            oRptEventlog = null;
            colRptEventlogDetail = null;

            // create the report object
            var oXrReport = PlusReportCommon.cXtraReport.GetReportObject(sReportFile);
            oXrReport.XmlDataPath = m_oClientData.GetPath("eventlog.xml");
            oXrReport.FillDataSource();

            // export it to pdf
            string sDestinationDir = m_oClientData.GetPath("general_reports\\");
            string sFileName = FileUtil.GetUniqueFilePath(sDestinationDir, "", ".pdf");
            oXrReport.ExportToPdf(sFileName);

            return sFileName;
        }
      
        private void SerializeFilteredELDetail(List<cRptEventLogDetailDR> colRptEventlogDetail, EventLogCodeID nEventLogCodeID)
        {
            // Inserts the numeric code before the extension: a code whose value is 12 writes
            // eventlogdetails_12.xml.
            string sFilename = "eventlogdetails.xml".Replace(".xml", "_" + Convert.ToString(Convert.ToInt32(nEventLogCodeID)) + ".xml");
            // Only rows whose alert code equals this code are written. The file is written even
            // when no rows match, so an empty list still overwrites the file left by an earlier
            // run.
            cObject.ToFileXML(m_oClientData.GetPath(sFilename), colRptEventlogDetail.Where(x => x.AlertEventLogCodeID == Convert.ToInt32(nEventLogCodeID)).ToList());
        }
    }
}
