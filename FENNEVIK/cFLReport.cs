/*
 * Builds, reads and edits fixed-width DHSMV report lines, and hands them to a data manager for
 * storage and status changes. A line's first two characters give its report type, and the type
 * picks a list of field definitions with names and widths. The readable view, the field editor and
 * the export builder all walk that list in order, adding up widths to find each field's offset.
 * Batch methods fetch row data from a lazily created cFLReportMgr, turn each row into a report
 * line with an approval flag, then insert the lines. Approving, hiding, resending and updating go
 * straight to the same manager.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PlusDataTransfer;
using PlusCommon;
using PlusDomain;
using System.Reflection;
using ALRIREX;
using PlusBusiCommon;

namespace FENNEVIK
{
    [Serializable]
    public class cFLReport : PlusBusi.cPlusBusiBase
    {
        /// <summary>
        /// Not serialized, so after deserialization this is null and DataMgrBase builds a new
        /// manager on the next call.
        /// </summary>
        [NonSerialized]
        private cFLReportMgr m_oDataMgr;

        public cFLReport()
            : base()
        {
        }

        public cFLReport(cJurisdictionInfo oJurInfo, PlusCommon.cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        {
        }

        //---- Data Mgr ----//

        protected virtual ALRIREX.cDataMgrBase DataMgrBase()
        {
            // Created once per instance and then reused, so every DataMgr() call in this class
            // shares one manager.
            if (m_oDataMgr == null)
            {
                m_oDataMgr = new cFLReportMgr(ConfigInfo(), GetConnectionStringJur());
            }

            return m_oDataMgr;
        }

        /// <summary>
        /// A subclass that overrides DataMgrBase must still return a cFLReportMgr, or this cast
        /// throws InvalidCastException.
        /// </summary>
        protected cFLReportMgr DataMgr()
        {
            return (cFLReportMgr)DataMgrBase();
        }



        //---- BLL Functions ----//

        public List<cTupleID> GetDHSMVReportStatusTypeList()
        {
            // Pairs each status ID with its text from the "USA" language resource, in the order
            // pending, approved, approved-sent, sent-failed.
            return new List<cTupleID>()
            {
                new cTupleID(DHSMVReportStatusID.PENDING, LangResource("USA").GetTextC(PlusResource.ResTextClient.DHSMVReportStatusIDPending)),
                new cTupleID(DHSMVReportStatusID.APPROVED, LangResource("USA").GetTextC(PlusResource.ResTextClient.DHSMVReportStatusIDApproved)),
                new cTupleID(DHSMVReportStatusID.Apr_Sent,LangResource("USA").GetTextC(PlusResource.ResTextClient.DHSMVReportStatusIDApprSent)),
                new cTupleID(DHSMVReportStatusID.Sent_Failed, LangResource("USA").GetTextC(PlusResource.ResTextClient.DHSMVReportStatusIDSentFailure))
            };
        }

        // used by Format
        public string GetReadableReport2(string sRawReportLine, bool bShowComments = false)
        {
            // The following code could be shorter
            // but full knowledge of the variables is 
            // being spelled out because I don't trust myself (or others)
            // to nest the variables properly.

            string sReadableReport;
            DHSMVReportTypeID rptType;
            List<DHSMVReportDO.FieldDef> fldDefs;
            int nOffset;

            // Empty or whitespace-only input gives an empty string, not an empty record frame.
            if (string.IsNullOrWhiteSpace(sRawReportLine))
                return "";

            sReadableReport = " -------------- BEGIN OF RECORD -------------- \r\n";
            // The leading two characters are read as the report type number, and non-numeric text
            // makes Convert.ToInt32 throw FormatException.
            rptType = (DHSMVReportTypeID)Convert.ToInt32(sRawReportLine.Truncate(2));
            fldDefs = DHSMVReportDO.GetFieldDefinitions(rptType);
            nOffset = 0;

            // Fields lie end to end in definition order, so each offset is the sum of the earlier
            // widths. Widths 2, 10 and 5 give offsets 0, 2 and 12. A line shorter than the
            // definitions need makes Substring throw.
            for (int i = 0; i < fldDefs.Count; i++)
            {
                // Filler is never printed, and Comments is printed only with bShowComments. Both
                // still advance the offset below, so later fields stay aligned.
                if (fldDefs[i].m_sName != "Filler")
                {
                    if (fldDefs[i].m_sName != "Comments")
                        sReadableReport += fldDefs[i].m_sName + ": " + sRawReportLine.Substring(nOffset, fldDefs[i].m_iLength) + "\r\n";
                    else if (bShowComments)
                        sReadableReport += fldDefs[i].m_sName + ": " + sRawReportLine.Substring(nOffset, fldDefs[i].m_iLength) + "\r\n";
                }
                nOffset += fldDefs[i].m_iLength;
            }

            sReadableReport += " --------------- END OF RECORD --------------- \r\n";

            return sReadableReport;
        }

        // used by Format
        public string UpdateRptFields(List<cTupleID> aNewData, string sRawReportLine)
        {
            string sUpdatedRptLine;

            // Each entry replaces one field in the running line, so later entries see earlier
            // ones. The line keeps its length only when the validated text is exactly the field's
            // width.
            sUpdatedRptLine = sRawReportLine;

            // A failing entry (such as a field the report type does not have) throws on to the
            // caller, so nothing of the edit is saved.
            try
            {
                // The report type comes from the first two characters, as in GetReadableReport2,
                // and int.Parse throws on non-numeric text.
                List<DHSMVReportDO.FieldDef> fldList = DHSMVReportDO.GetFieldDefinitions((DHSMVReportTypeID)int.Parse(sRawReportLine.Truncate(2)));
                int iFieldOffset;
                int iFldID;
                string sFieldVal;

                for (int i = 0; i < aNewData.Count; i++)
                {
                    // The tuple ID is the field's index in the definition list, not a character
                    // offset, and Description holds the new text. An index outside the list throws
                    // ArgumentOutOfRangeException.
                    iFldID = aNewData[i].ID;
                    sFieldVal = DHSMVReportDO.GetValidFieldText(fldList[iFldID], aNewData[i].Description);
                    iFieldOffset = DHSMVReportDO.GetFieldOffset(fldList, iFldID);
                    // With offset 12 and width 5, this keeps characters 0 to 11, inserts the new
                    // text, then resumes at character 17 of the old line.
                    sUpdatedRptLine = sUpdatedRptLine.Substring(0, iFieldOffset) + sFieldVal + sUpdatedRptLine.Substring(iFieldOffset + fldList[iFldID].m_iLength);
                }
            }
            catch { throw; }

            return sUpdatedRptLine;
        }

        // Used by change, comment, lockout
        protected List<cDHSMVData_InsertDR> BuildExport(List<cDHSMVReportDataDR> colData, DHSMVReportTypeID iRptTypeID, int iEventLogID, long iClientID, long iVehicleID, bool bIsUpdate, bool bIsLockout, string sVIN, bool bDoNotSend, bool bMarkApprove)
        {
            // One insert row is made per data row. The row's line is built by reading, through
            // reflection, the property named by each field definition, in definition order.
            List<cDHSMVData_InsertDR> colInserts = new List<cDHSMVData_InsertDR>();
            // Declared outside the loop and never reset, so once one row sets it true, every later
            // row in the same call is approved too.
            bool bIsApproved = false;
            List<DHSMVReportDO.FieldDef> fldList;

            fldList = DHSMVReportDO.GetFieldDefinitions(iRptTypeID);

            foreach (cDHSMVReportDataDR data in colData)
            {
                string sRptText = "";

                for (int x = 0; x < fldList.Count; x++)
                {
                    // GetProperty returns null when the row type has no property of that name, and
                    // the GetValue call then throws NullReferenceException.
                    PropertyInfo oInfo = data.GetType().GetProperty(fldList[x].m_sPropName);
                    object objValue;
                    string sVal = null;

                    objValue = oInfo.GetValue(data, null);
                    if (objValue != null)
                    {
                        sVal = objValue.ToString();
                    }
                    else
                    {
                        // this happens for optional fields (esp. at end of record)
                        sVal = "";
                    }
                    // Every value, including the empty text for nulls, goes through
                    // GetValidFieldText before it is appended.
                    sVal = DHSMVReportDO.GetValidFieldText(fldList[x], sVal);
                    sRptText += sVal;
                }

                // Determine if report should be in status pending or approved
                if (!bDoNotSend)
                {
                    // Type numbers below 4 are approved whenever sending is allowed. Other types
                    // need a positive client or vehicle ID plus the update or lockout flag. A
                    // lockout with client -1, vehicle 50 and bIsLockout true is approved.
                    if ((int)iRptTypeID < 4) // Add and Delete are tracked manually so send right away
                        bIsApproved = true;
                    else if ((iClientID > 0 || iVehicleID > 0) && (bIsUpdate || bIsLockout))
                    {
                        bIsApproved = true;
                    }
                }

                // Forces approval even when bDoNotSend is true.
                if (bMarkApprove)
                {
                    bIsApproved = true;
                }

                // The text is cut with Truncate(551) before storing, and only Delete reports carry
                // the VIN.
                cDHSMVData_InsertDR dr = new cDHSMVData_InsertDR()
                {
                    EventLogID = iEventLogID,
                    ClientID = iClientID,
                    VehicleID = iVehicleID,
                    DHSMVReportTypeID = (int)iRptTypeID,
                    RptText = sRptText.Truncate(551),
                    Approved = bIsApproved,
                    IsUpdate = bIsUpdate
                };

                if (iRptTypeID == DHSMVReportTypeID.Delete)
                    dr.VIN = sVIN;

                colInserts.Add(dr);
            }

            return colInserts;
        }

        public string GetRawReportLine(int iDHSMVReportID)
        {
            return PlusRepository.cRepoGeneric.GetUnique<DHSMVReport>(RepoJur().DHSMVReports, x => x.DHSMVReportID == iDHSMVReportID).RptText;
        }

        public string GetReportComments(int iDHSMVReportID)
        {
            // Pulls the Comments field out of the stored line by name, with null as the third
            // argument.
            return PlusDomain.DHSMVReportDO.GetFieldValueByName(GetRawReportLine(iDHSMVReportID), "Comments", null);
        }

        public string GetReadableReport(int iDHSMVReportID)
        {
            // Uses the default bShowComments of false, so the Comments field is left out.
            return GetReadableReport2(GetRawReportLine(iDHSMVReportID));
        }

        /// <summary>
        /// True when any non-Add report has an event log whose vehicle belongs to the client. Rows
        /// without an EventLog or Vehicle do not match.
        /// </summary>
        private bool CheckForClientDHSMV(long nClientID)
        {
            return PlusRepository.cRepoGeneric.GetAny<DHSMVReport>(RepoJur().DHSMVReports, x => x.DHSMVReportTypeID != (int)DHSMVReportTypeID.Add &&
                                                                                  x.EventLog != null &&
                                                                                  x.EventLog.Vehicle != null &&
                                                                                  x.EventLog.Vehicle.ClientID == nClientID);
        }


        public virtual DHSMVReturnCodeID GetDHSMVReturnCodeID(long nClientID)
        {
            // Takes the newest matching report by highest DHSMVReportID, skipping Add reports and
            // those with RptFile "xxx". A null return code becomes -1 before the cast.
            return (DHSMVReturnCodeID)PlusRepository.cRepoGeneric.GetFirstOrDefault<DHSMVReport, Int16>(RepoJur().DHSMVReports.Where(r => r.DHSMVReportTypeID != (int)DHSMVReportTypeID.Add
                                                && r.RptFile != "xxx"
                                                && r.EventLog != null
                                                && r.EventLog.Vehicle != null
                                                && r.EventLog.Vehicle.ClientID == nClientID).OrderByDescending(r => r.DHSMVReportID), r => r.DHSMVReturnCodeID ?? -1);
        }

        public string GetErrorDescription(int iDHSMVReportID)
        {
            // Gives the description of the return code linked to the given report.
            return PlusRepository.cRepoGeneric.GetFirstOrDefault<DHSMVReport, string>(RepoJur().DHSMVReports.Where(x => x.DHSMVReportID == iDHSMVReportID), x => x.DHSMVReturnCode.Description);
        }

        public virtual List<cDHSMVQueue_ListDR> GetDHSMVQueueList(DHSMVReportStatusID iStatus, LocationID iLocationID, string SrchClientID, string SrchDLNum, DateTime SrchDate, string SrchFirstName, string SrchLastName, DateTime dBeginDT, DateTime dEndDT)
        {
            // The manager takes the dates before the location, so the order differs from this
            // method's parameters.
            return DataMgr().GetDHSMVQueueList(iStatus, dBeginDT, dEndDT, iLocationID, SrchClientID, SrchDLNum, SrchDate, SrchFirstName, SrchLastName);
        }


        private void SaveReports(List<cDHSMVData_InsertDR> colReportInserts, cFLReportMgr oMgr = null)
        {
            // With no manager passed, the shared one from DataMgr() is used.
            if (oMgr == null)
                oMgr = DataMgr();

            oMgr.DHSMVData_InsertCollection(colReportInserts);
        }
        //---- Batch functions ----//

        public void BuildClientSwap(long iOldClientID, long iNewClientID)
        {
            List<cDHSMVReportDataDR> colData;

            colData = DataMgr().GetDHSMVReportData_ClientSwap(iOldClientID, iNewClientID);

            // No swap rows means nothing is inserted.
            if (colData.Count == 0)
                return;

            // An empty swap query returns before this point. bDoNotSend is true and
            // bMarkApprove is false, so swap reports are always stored unapproved.
            List<cDHSMVData_InsertDR> colReportData = BuildExport(colData, DHSMVReportTypeID.Swap, 0, iNewClientID, 0, true, false, colData[0].VIN, true, false);
            // Inserts directly, with the same effect as calling SaveReports without a manager.
            DataMgr().DHSMVData_InsertCollection(colReportData);
        }

        public void BuildChangeFile(long iClientID)
        {
            // Change reports are built only for clients that already have a non-Add report.
            if (CheckForClientDHSMV(iClientID) == true)
            {
                List<cDHSMVReportDataDR> colData;
                List<cDHSMVData_InsertDR> colReportData;

                colData = DataMgr().GetDHSMVReportData_Change(iClientID);

                if (colData.Count == 0)
                    return;

                // The first row's Rectype sets the type for all rows. Because bIsUpdate is true, a
                // positive client ID makes every row approved.
                colReportData = BuildExport(colData, (DHSMVReportTypeID)int.Parse(colData[0].Rectype), -1, iClientID, -1, true, false, "", false, false);
                SaveReports(colReportData);
            }
        }

        public void BuildLockoutFile(long iVehicleID, string sComment, WebUserID iWebUserID, bool bApprove = false)
        {
            List<cDHSMVReportDataDR> colData;
            List<cDHSMVData_InsertDR> colReportData;

            colData = DataMgr().GetDHSMVReportData_Lockout(iVehicleID, sComment, iWebUserID);
            // Lockouts are stored as Comment-type reports keyed by vehicle, with client -1. With
            // bIsLockout true they are approved when the vehicle ID is positive or bApprove is
            // set.
            colReportData = BuildExport(colData, DHSMVReportTypeID.Comment, -1, -1, iVehicleID, false, true, "", false, bApprove);

            SaveReports(colReportData);
        }

        public virtual bool ApproveReport(int iDHSMVReportID)
        {
            return DataMgr().ApproveReport(iDHSMVReportID);
        }

        public virtual bool HideReport(int iDHSMVReportID, bool bHide)
        {
            return DataMgr().HideReport(iDHSMVReportID, bHide);
        }

        public virtual bool ResendReport(int iDHSMVReportID)
        {
            return DataMgr().ResendReport(iDHSMVReportID);
        }

        public void UpdateDHSMVComment(int iDHSMVReportID, string sComment, WebUserID iAuditID, bool bApprove)
        {
            // The comment is written into the stored line first, then the line is saved, then it
            // is optionally approved.
            string sRptLine = GetRawReportLine(iDHSMVReportID);

            // hard coded here because I don't know of any way to determine the field name first
            List<DHSMVReportDO.FieldDef> fldDefList = DHSMVReportDO.GetFieldDefinitions((DHSMVReportTypeID)int.Parse(sRptLine.Truncate(2)));
            List<cTupleID> aNewData = new List<cTupleID>();
            int fldOffset;

            // The Comments index is looked up by name, and the out offset is not used here because
            // UpdateRptFields works out its own.
            aNewData.Add(new cTupleID(DHSMVReportDO.GetFieldIndexByName(fldDefList, "Comments", out fldOffset), sComment));

            sRptLine = UpdateRptFields(aNewData, sRptLine);

            // Saved as a normal, non-failed update. Approval and the client comment follow only
            // when bApprove is true.
            UpdateReport(iDHSMVReportID, sRptLine, false);
            
            if (bApprove)
            {
                ApproveReport(iDHSMVReportID);
                DataMgr().SaveClientComment(iDHSMVReportID, sComment, iAuditID);
            }
        }

        public virtual bool UpdateReport(int iDHSMVReportID, string sReportText, bool bFailed)
        {
            // Failed reports are corrected through CorrectFailedReport, and all others through
            // UpdateReport.
            if (bFailed == true)
                return (DataMgr().CorrectFailedReport(iDHSMVReportID, sReportText));

            return DataMgr().UpdateReport(iDHSMVReportID, sReportText);
        }

        public virtual cDHSMVQueue_UpdateDR GetDHSMVQueue_Update(int iDHSMVReportID, DateTime dDateSent, DHSMVReturnCodeID bDHSMVReturnCodeID, DateTime dDateReturned)
        {
            return DataMgr().GetDHSMVQueue_Update(iDHSMVReportID, dDateSent, bDHSMVReturnCodeID, dDateReturned);
        }
    }
}
