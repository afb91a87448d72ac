/*
 * Reads and saves MD report data in the jurisdiction database. Each method makes one stored
 * procedure call through cProcCall on the connection from GetConnectionJur. The list methods pass
 * paging and filter values as an anonymous object and map the returned rows to grid or record
 * types. The save methods write the procedure's scalar result back into the record's ID property.
 */
using System;
using System.Collections.Generic;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;

namespace PlusDataMgr
{
    /// <summary>The MD report records (clients and events) in the jurisdiction's database.</summary>
    public class cMDReportMgr : cDataMgrBase
    {
        public cMDReportMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur) { }

        public List<cMDClientGridData> GetMDClientList(ReportStatusID iReportStatusID, int iCurrentPage, int iPageSize, string sClientID, string sDLNum,
            string sFirstName, string sLastName, string sServiceCode, int iLocationID, string sExceptionID, DateTime dServiceDate)
        {
            // Paging comes from iCurrentPage and iPageSize. Every filter goes to the procedure
            // unchanged, so the procedure decides how empty strings or a default ServiceDate are
            // treated.
            return cProcCall.Rows<cMDClientGridData>(GetConnectionJur(), "usp_MDClient_List", new { ReportStatusID = iReportStatusID, CurrentPage = iCurrentPage,
                PageSize = iPageSize, ClientID = sClientID, DLNum = sDLNum, FirstName = sFirstName, LastName = sLastName, ServiceCode = sServiceCode,
                LocationID = iLocationID, ExceptionID = sExceptionID, ServiceDate = dServiceDate });
        }

        public List<cMDEventGridData> GetMDEventList(byte bReturnType, int iCurrentPage, int iPageSize, string sClientID, string sDLNum, string sFirstName,
            string sLastName, int iLocationID, string sEventCode, DateTime dEventDate)
        {
            return cProcCall.Rows<cMDEventGridData>(GetConnectionJur(), "usp_MDEvent_List", new { ReturnType = (int)bReturnType, CurrentPage = iCurrentPage,
                PageSize = iPageSize, ClientID = sClientID, DLNum = sDLNum, FirstName = sFirstName, LastName = sLastName, LocationID = iLocationID,
                EventCode = sEventCode, EventDate = dEventDate });
        }

        public List<cMDReportExceptionGridData> GetMDReportExceptionList(int iMDClientRecordID, int iMDEventRecordID)
        {
            return cProcCall.Rows<cMDReportExceptionGridData>(GetConnectionJur(), "usp_MDReport_ExceptionList", new { MDClientRecordID = iMDClientRecordID, MDEventRecordID = iMDEventRecordID });
        }

        public cMDReportClientIDVehicleIDDR GetMDReportClientIDVehicleID(int iMDClientRecordID)
        {
            // List.Find with a test that is always true returns the first row, or null when the
            // procedure returns no rows.
            return cProcCall.Rows<cMDReportClientIDVehicleIDDR>(GetConnectionJur(), "usp_MDReport_ClientIDVehicleID", new { MDClientRecordID = iMDClientRecordID }).Find(x => true);
        }

        /// <summary>Saves the record; the ID it is stored under is given back to it.</summary>
        public void SaveMDClient(cMDClientDR oMDClient, WebUserID AuditID)
        {
            // The procedure's scalar result becomes MDClientRecordID, with -1 given to
            // cNull.ToSysInt32 as the fallback. The AuditID enum is sent as its int value.
            oMDClient.MDClientRecordID = cNull.ToSysInt32(cProcCall.Execute(GetConnectionJur(), "usp_MDClient_Save", oMDClient, new { AuditID = (int)AuditID }), -1);
        }

        public void SaveMDEvent(cMDEventDR oMDEvent, int iReplacesMDEventRecordID, WebUserID AuditID)
        {
            // This follows the same pattern as SaveMDClient, and iReplacesMDEventRecordID is sent
            // alongside AuditID in the extra parameter object.
            oMDEvent.MDEventRecordID = cNull.ToSysInt32(cProcCall.Execute(GetConnectionJur(), "usp_MDEvent_Save", oMDEvent,
                new { ReplacesMDEventRecordID = iReplacesMDEventRecordID, AuditID = (int)AuditID }), -1);
        }
    }
}
