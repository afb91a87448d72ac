/*
 * Reads and saves NM report records in the jurisdiction database through cProcCall stored
 * procedure calls, and every call uses the connection from GetConnectionJur. Two private helpers
 * carry the pattern: Rows maps a procedure's result set to a list of T, and Save runs a save
 * procedure on a record and turns its scalar result into an int. Each public Save method stores
 * that int on the record's own ID property and also returns it. Each Get method takes the first
 * row of a lookup by one id, and the list methods page with a current page and a page size.
 */
using System;
using System.Collections.Generic;
using PlusCommon;
using PlusDataTransfer;

namespace PlusDataMgr
{
    /// <summary>The NM report records (clients, devices, events, services, vehicles) in the jurisdiction's database.</summary>
    public class cNMReportMgr : cDataMgrBase
    {
        public cNMReportMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur) { }

        /// <summary>
        /// Shortens the call that every list and get method makes, so they all share the
        /// jurisdiction connection.
        /// </summary>
        private List<T> Rows<T>(string sProc, object oParams) where T : new()
        {
            return cProcCall.Rows<T>(GetConnectionJur(), sProc, oParams);
        }

        /// <summary>Saves the record; its new or kept ID is given back to the record.</summary>
        private int Save(string sProc, object oRecord)
        {
            // The record object itself is the parameter source, and -1 is the fallback handed to
            // cNull.ToSysInt32 for the procedure's result.
            return cNull.ToSysInt32(cProcCall.Execute(GetConnectionJur(), sProc, oRecord), -1);
        }

        public bool GetNMIsAnniversary(long iVehicleID)
        {
            // Reads a single scalar rather than a row set, and cNull.ToSysBoolean turns it into
            // the answer.
            return cNull.ToSysBoolean(cProcCall.Execute(GetConnectionJur(), "usp_NM_IsAnniversary", new { VehicleID = iVehicleID }));
        }

        /// <summary>
        /// Each of these lines assigns and returns at once, because an assignment's value is the
        /// value assigned. For example, if usp_NMClient_Save yields 57, NMClientID becomes 57 and
        /// 57 is returned. A -1 fallback is stored on the record in the same way.
        /// </summary>
        public int SaveNMClient(cNMClientGridData oRecord) { return oRecord.NMClientID = Save("usp_NMClient_Save", oRecord); }
        public int SaveNMDevice(cNMDeviceGridData oRecord) { return oRecord.NMDeviceID = Save("usp_NMDevice_Save", oRecord); }
        public int SaveNMEvent(cNMEventGridData oRecord) { return oRecord.NMEventID = Save("usp_NMEvent_Save", oRecord); }
        public int SaveNMService(cNMServiceGridData oRecord) { return oRecord.NMServiceID = Save("usp_NMService_Save", oRecord); }
        public int SaveNMVehicle(cNMVehicleGridData oRecord) { return oRecord.NMVehicleID = Save("usp_NMVehicle_Save", oRecord); }

        public cNMDeviceGridData GetNMDevice(int iNMDeviceID)
        {
            // Find with a test that is always true gives the first row, or null when the id
            // matches nothing. The same holds for the three Get methods below.
            return Rows<cNMDeviceGridData>("usp_NMDevice_Get", new { NMDeviceID = iNMDeviceID }).Find(x => true);
        }

        public cNMEventGridData GetNMEvent(int iNMEventID)
        {
            return Rows<cNMEventGridData>("usp_NMEvent_Get", new { NMEventID = iNMEventID }).Find(x => true);
        }

        public cNMServiceGridData GetNMService(int iNMServiceID)
        {
            return Rows<cNMServiceGridData>("usp_NMService_Get", new { NMServiceID = iNMServiceID }).Find(x => true);
        }

        public cNMVehicleGridData GetNMVehicle(int iNMVehicleID)
        {
            return Rows<cNMVehicleGridData>("usp_NMVehicle_Get", new { NMVehicleID = iNMVehicleID }).Find(x => true);
        }

        public List<cNMClientGridData> GetNMClientListSearch(NMReportStatusID iReportStatusID, int iCurrentPage, int iPageSize, cNMSearchCriteria crit)
        {
            return Rows<cNMClientGridData>("usp_NMClient_ListSearch", new { ReportStatusID = iReportStatusID, CurrentPage = iCurrentPage, PageSize = iPageSize });
        }

        public List<cNMDeviceGridData> GetNMDeviceList(NMReportStatusID iReturnType, int iCurrentPage, int iPageSize)
        {
            // The argument iReturnType is sent under the procedure parameter name ReportStatusID,
            // the same name the search lists use.
            return Rows<cNMDeviceGridData>("usp_NMDevice_List", new { ReportStatusID = iReturnType, CurrentPage = iCurrentPage, PageSize = iPageSize });
        }

        public List<cNMEventGridData> GetNMEventListSearch(NMReportStatusID iReportStatusID, int iCurrentPage, int iPageSize, string sEventCode, string sSerialNum, DateTime dEventDate, DateTime dSentDate)
        {
            // Both dates are non-nullable, so a caller with no date still sends a value, which is
            // DateTime.MinValue when left at its default.
            return Rows<cNMEventGridData>("usp_NMEvent_ListSearch", new { ReportStatusID = iReportStatusID, CurrentPage = iCurrentPage, PageSize = iPageSize, EventCode = sEventCode, SerialNum = sSerialNum, EventDate = dEventDate, SentDate = dSentDate });
        }

        public List<cNMEventGridData> GetNMEventExceptionListbyEventLog(int iCurrentPage, int iPageSize, int iEventlogID)
        {
            // Takes no status filter, only the paging values and the event log id.
            return Rows<cNMEventGridData>("usp_NMEvent_ExceptionListByEventLog", new { CurrentPage = iCurrentPage, PageSize = iPageSize, EventlogID = iEventlogID });
        }

        public List<cNMServiceGridData> GetNMServiceListSearch(NMReportStatusID iReportStatusID, int iCurrentPage, int iPageSize, string sVIN, string sSerialNum, DateTime dServiceDate, DateTime dSentDate)
        {
            return Rows<cNMServiceGridData>("usp_NMService_ListSearch", new { ReportStatusID = iReportStatusID, CurrentPage = iCurrentPage, PageSize = iPageSize, VIN = sVIN, SerialNum = sSerialNum, ServiceDate = dServiceDate, SentDate = dSentDate });
        }

        public List<cNMVehicleGridData> GetNMVehicleListSearch(NMReportStatusID iReportStatusID, int iCurrentPage, int iPageSize, string sVIN, DateTime dSentDate)
        {
            return Rows<cNMVehicleGridData>("usp_NMVehicle_ListSearch", new { ReportStatusID = iReportStatusID, CurrentPage = iCurrentPage, PageSize = iPageSize, VIN = sVIN, SentDate = dSentDate });
        }
    }
}
