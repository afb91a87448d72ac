/*
 * Produces one merged PDF of a service's offline installation documents. GetServiceDocuments picks
 * the service's installation report links at the current location, one per report ID, and labels
 * each with its report name. BuildDocumentFromService reads each report's RTF template, fills its
 * placeholders from the single record LoadDocData builds from client, vehicle, location, snapshot
 * and service data, converts it to PDF once per copy, merges the pages into a new file and opens
 * it. Every lookup goes through the client data given to the constructor and its current location.
 */
using DevExpress.XtraReports.UI;
using PlusBusi;
using PlusClientData;
using PlusCommon;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;
using PlusReportCommon;
using PlusReportCommon;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;

namespace PlusClientHelper
{
    public class cMergeDocs
    {
        /// <summary>
        /// Subfolder name passed to GetOfflinePath to locate the RTF report templates.
        /// </summary>
        public const string k_Dir_OfflineReports = @"reports\";

        /// <summary>
        /// Source of all data lookups and paths; set once by the constructor.
        /// </summary>
        private cClientData m_oClientData;

        public static void ShowPDFFile(string sFilePath)
        {
            // Mono runs a document as a program; on Unix the desktop's opener opens it.
            if (Environment.OSVersion.Platform == PlatformID.Unix)
                System.Diagnostics.Process.Start("xdg-open", "\"" + sFilePath + "\"");
            else
                System.Diagnostics.Process.Start(sFilePath);
        }

        /// <summary>
        /// The record data is loaded once and reused for every document in the list; documents
        /// whose report or template cannot be found are skipped without error.
        /// </summary>
        public void BuildDocumentFromService(
            ref cInvoiceServiceInfoDR oInvServiceItem,
            string sSerialNum,
            List<cReportXREF_OfflineListDR> oDocumentList)
        {
            // An empty list returns before any data is loaded, so no file is written or opened.
            if (oDocumentList.Count <= 0)
            {
                return;
            }

            LocationID iLocationID = m_oClientData.GetLocationIDCur();
            cPDFHelper oPDFHelper = new cPDFHelper(null);
            // The returned list holds exactly one record, so the inner loop below fills each
            // template once.
            List<cDynaRecord> oDocDataItems = LoadDocData(
                ref oInvServiceItem,
                iLocationID,
                sSerialNum);

            foreach (cReportXREF_OfflineListDR oDoc in oDocumentList)
            {
                cReport_OfflineListDR oRpt = GetOfflineReport((ReportID)oDoc.ReportID);
                if (oRpt == null)
                {
                    continue;
                }
                string sRptFile = System.IO.Path.Combine(m_oClientData.GetOfflinePath(k_Dir_OfflineReports), oRpt.RptFile);
                string sFile = PlusCommon.FileUtil.ReadFileToString(sRptFile);

                // An empty or whitespace-only template is skipped.
                if (string.IsNullOrWhiteSpace(sFile))
                {
                    continue;
                }

                foreach (cDynaRecord oDynaRec in oDocDataItems)
                {
                    sFile = ReplaceFields(sFile, oDynaRec);
                    // Runs after the record's own fields are replaced, so it sees only the "||"
                    // placeholders the record left unfilled.
                    sFile = PlusCommon.cFormatter.ReplaceFieldsDead(sFile, "||", null);
                    // The RTF is converted once; each copy below gets its own MemoryStream over
                    // the same bytes, so each stream keeps its own read position.
                    byte[] oPDF = PlusReportCommon.cPDFHelper.ConvertRtfToPdfBytes(sFile);
                    // Copies of 2 adds the PDF twice; 0 or less adds nothing, leaving the document
                    // out.
                    for (short iCopy = 1; iCopy <= oDoc.Copies; iCopy++)
                    {
                        oPDFHelper.AddPDFStream(new System.IO.MemoryStream(oPDF));
                    }
                }
            }

            // If every document was skipped, no file is created and nothing is opened.
            if (oPDFHelper.Count() > 0)
            {
                string sFilePath = FileUtil.GetUniqueFilePath(m_oClientData.GetPath(@"general_reports\"), "", ".pdf");
                oPDFHelper.MergeToFile(sFilePath);
                ShowPDFFile(sFilePath);
            }
        }

        /// <summary>
        /// Keeps installation-type links of the current location that belong to the service, one
        /// per report ID, each with its report name copied into Description. Example: rows for the
        /// service with report IDs 5, 3, 3 sort to 3, 3, 5 and yield one row for 3 and one for 5; a
        /// report missing from GetOfflineReport drops its rows.
        /// </summary>
        public List<cReportXREF_OfflineListDR> GetServiceDocuments(ServiceID iServiceID)
        {
            List<cReportXREF_OfflineListDR> oReportList = m_oClientData.GetDataStatic().GetReportXREFOfflineList(m_oClientData.GetLocationIDCur());
            oReportList = oReportList.Where(x => x.ReportTypeID == Convert.ToInt32(ReportTypeID.Installation)).ToList();
            // Sorting by ReportID puts a service's repeated report IDs next to each other among
            // its rows, which the single last-ID check below needs to drop them.
            oReportList = oReportList.OrderBy(x => x.ReportID).ToList();

            // Starts at -1 so the first matching row is kept unless its report ID is -1.
            ReportID iLastReportID = (ReportID)(-1);
            List<cReportXREF_OfflineListDR> oListToUse = new List<cReportXREF_OfflineListDR>();

            foreach (cReportXREF_OfflineListDR oDoc in oReportList)
            {
                if (oDoc.ServiceID == (int)iServiceID)
                {
                    if (oDoc.ReportID != (int)iLastReportID)
                    {
                        cReport_OfflineListDR oRpt = GetOfflineReport((ReportID)oDoc.ReportID);
                        if (oRpt != null)
                        {
                            oDoc.Description = oRpt.RptName;
                            oListToUse.Add(oDoc);
                        }
                    }

                    // Updated even when the report was not found, so later rows with that ID are
                    // also skipped.
                    iLastReportID = (ReportID)oDoc.ReportID;
                }
            }

            return oListToUse;
        }

        /// <summary>
        /// Asks for the location's report list on every call and returns null when no report has
        /// the ID.
        /// </summary>
        private cReport_OfflineListDR GetOfflineReport(ReportID iReportID)
        {
            List<cReport_OfflineListDR> oList = m_oClientData.GetDataStatic().GetReportsByLocation(m_oClientData.GetLocationIDCur());
            return oList.FirstOrDefault(x => x.ReportID == (int)iReportID);
        }

        /// <summary>
        /// Builds one cDynaRecord whose field names match template placeholders; each group of
        /// fields is added only when its source data is present.
        /// </summary>
        private List<cDynaRecord> LoadDocData(
            ref cInvoiceServiceInfoDR oInvServiceItem,
            LocationID iLocationID,
            string sSerialNum)
        {
            cDataLocation oDL = m_oClientData.GetDataLocation(iLocationID, JurisdictionID.NONE);
            cOfflineSnapshotDR oSnapshotDR = oDL.GetSnapshotForVehicle(oInvServiceItem.VehicleID, null);

            cLocationDR oLocationDR = m_oClientData.GetLocationDR(iLocationID);
            // A new empty location record replaces a missing one, so the location block below
            // always runs.
            if (oLocationDR == null)
            {
                oLocationDR = new cLocationDR();
            }

            cClient oClient = m_oClientData.GetClientLocal(oInvServiceItem.ClientID, iLocationID);
            cVehicle oVehicle = m_oClientData.GetVehicleLocal(oInvServiceItem.VehicleID, iLocationID);

            List<cDynaRecord> oDynaRecords = new List<cDynaRecord>();
            cDynaRecord oDyRec = new cDynaRecord();

            // Client fields require a client whose ClientID converts to a number above 0.
            if (oClient != null && PlusCommon.cNull.ToSysInt64(oClient.ClientID) > 0)
            {
                oDyRec.Add(new cDynaField("ClientID", oClient.ClientID, typeof(long)));
                oDyRec.Add(new cDynaField("cFirstName", oClient.FirstName, typeof(string)));
                oDyRec.Add(new cDynaField("cMiddleName", oClient.MidName, typeof(string)));
                oDyRec.Add(new cDynaField("cLastName", oClient.LastName, typeof(string)));
                // Example: first "Ann", middle "", last "Lee" gives "Ann Lee"; middle "B" gives
                // "Ann B Lee".
                oDyRec.Add(new cDynaField("cName", oClient.FirstName + (string.IsNullOrWhiteSpace(oClient.MidName) ? "" : " " + oClient.MidName) + " " + oClient.LastName, typeof(string)));
                oDyRec.Add(new cDynaField("cAddress1", oClient.HomeAddr1, typeof(string)));
                oDyRec.Add(new cDynaField("cAddress2", oClient.HomeAddr2, typeof(string)));
                oDyRec.Add(new cDynaField("cCity", oClient.City, typeof(string)));
                oDyRec.Add(new cDynaField("cState", oClient.State, typeof(string)));
                oDyRec.Add(new cDynaField("cZip", oClient.Zip, typeof(string)));
                oDyRec.Add(new cDynaField("cLicenseNum", oClient.DLNum, typeof(string)));
                oDyRec.Add(new cDynaField("cHomePhone", oClient.HomePhone, typeof(string)));
                oDyRec.Add(new cDynaField("cWorkPhone", oClient.WorkPhone, typeof(string)));
                oDyRec.Add(new cDynaField("cProgramID", oClient.Program, typeof(int)));
                oDyRec.Add(new cDynaField("cDOB", oClient.DOB, typeof(DateTime)));
                oDyRec.Add(new cDynaField("cSSN", oClient.SSN, typeof(string)));
                oDyRec.Add(new cDynaField("cCaseNum", oClient.CaseNum, typeof(string)));
            }

            // Vehicle fields also require the same valid client as the block above.
            if (oVehicle != null && oClient != null && PlusCommon.cNull.ToSysInt64(oClient.ClientID) > 0)
            {
                oDyRec.Add(new cDynaField("vYear", oVehicle.VehYear, typeof(string)));
                oDyRec.Add(new cDynaField("vModel", oVehicle.Model, typeof(string)));
                oDyRec.Add(new cDynaField("vPlate", oVehicle.LicensePlate, typeof(string)));
                oDyRec.Add(new cDynaField("vVIN", oVehicle.VIN, typeof(string)));
                oDyRec.Add(new cDynaField("vColor", oVehicle.Color, typeof(string)));
                oDyRec.Add(new cDynaField("vIssuingState", oVehicle.IssuingState, typeof(string)));
                oDyRec.Add(new cDynaField("vOdometer", oVehicle.Odometer, typeof(string)));

                List<cTupleID> oMakes = null;
                // The make name is looked up from VehicleMakeID and used both as vManuf and in
                // vDescription.
                string sMakeText = m_oClientData.GetDataStatic().GetVehicleMakeText(oVehicle.VehicleMakeID, ref oMakes);
                oDyRec.Add(new cDynaField("vManuf", sMakeText, typeof(string)));

                string sVehicleDescr = null;
                // Each part carries a trailing space and blank parts are left out, but the year is
                // always written. Example: year 2015, color "", make "M", model "X" gives "2015 M
                // X ".
                sVehicleDescr = $"{ oVehicle.VehYear} ";
                sVehicleDescr += string.IsNullOrWhiteSpace(oVehicle.Color) ? "" : $"{oVehicle.Color} ";
                sVehicleDescr += string.IsNullOrWhiteSpace(sMakeText) ? "" : $"{sMakeText} ";
                sVehicleDescr += string.IsNullOrWhiteSpace(oVehicle.Model) ? "" : $"{oVehicle.Model} ";
                oDyRec.Add(new cDynaField("vDescription", sVehicleDescr, typeof(string)));
            }

            if (oLocationDR != null)
            {
                oDyRec.Add(new cDynaField("spName", oLocationDR.Name, typeof(string)));
                oDyRec.Add(new cDynaField("spAddress1", oLocationDR.Address1, typeof(string)));
                oDyRec.Add(new cDynaField("spAddress2", oLocationDR.Address2, typeof(string)));
                oDyRec.Add(new cDynaField("spCity", oLocationDR.City, typeof(string)));
                oDyRec.Add(new cDynaField("spState", oLocationDR.State, typeof(string)));
                oDyRec.Add(new cDynaField("spZip", oLocationDR.Zip, typeof(string)));
                oDyRec.Add(new cDynaField("spPhone1", oLocationDR.Phone1, typeof(string)));
                oDyRec.Add(new cDynaField("spFax", oLocationDR.Fax, typeof(string)));
                // spAdd1 and spAdd2 repeat the address lines so templates using either name are
                // filled.
                oDyRec.Add(new cDynaField("spAdd1", oLocationDR.Address1, typeof(string)));
                oDyRec.Add(new cDynaField("spAdd2", oLocationDR.Address2, typeof(string)));
            }

            // Snapshot fields require a snapshot whose ClientID is above 0.
            if (oSnapshotDR != null && oSnapshotDR.ClientID > 0)
            {
                oDyRec.Add(new cDynaField("mEntity", oSnapshotDR.mEntity, typeof(string)));
                oDyRec.Add(new cDynaField("mFName", oSnapshotDR.mFName, typeof(string)));
                oDyRec.Add(new cDynaField("mLName", oSnapshotDR.mLName, typeof(string)));
                oDyRec.Add(new cDynaField("mAdd1", oSnapshotDR.mAdd1, typeof(string)));
                oDyRec.Add(new cDynaField("mAdd2", oSnapshotDR.mAdd2, typeof(string)));
                oDyRec.Add(new cDynaField("mCity", oSnapshotDR.mCity, typeof(string)));
                oDyRec.Add(new cDynaField("mState", oSnapshotDR.mState, typeof(string)));
                oDyRec.Add(new cDynaField("mZip", oSnapshotDR.mZip, typeof(string)));
                oDyRec.Add(new cDynaField("uInstallDate", oSnapshotDR.InstByDt, typeof(DateTime)));
            }

            if (oInvServiceItem != null)
            {
                oDyRec.Add(new cDynaField("aNextMonitorDt", oInvServiceItem.NextMonitorDate, typeof(DateTime)));
            }

            oDyRec.Add(new cDynaField("dSerialNum", sSerialNum, typeof(string)));

            oDynaRecords.Add(oDyRec);

            return oDynaRecords;
        }

        /// <summary>
        /// Date placeholders are filled by ReplaceFieldsDate before the record's own fields are
        /// replaced.
        /// </summary>
        private string ReplaceFields(string sFile, cDynaRecord oDynaRec)
        {
            sFile = cReportHelper.ReplaceFieldsDate(sFile, null);

            foreach (cDynaField x in oDynaRec)
            {
                // Placeholders take the form "||Name||". A null value (e.g. of the empty location
                // record) fills in as "".
                sFile = sFile.Replace("||" + x.Name + "||", PlusCommon.cFormatter.StripNullable(x.Value?.ToString()));
            }

            return sFile;
        }

        /// <summary>
        /// Every other instance method reads from the client data stored here.
        /// </summary>
        public cMergeDocs(cClientData oClientData)
        {
            m_oClientData = oClientData;
        }
    }
}
