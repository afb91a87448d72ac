/*
 * Handles tamper alerts for DC units by passing the current jurisdiction and event-log-detail IDs
 * to cDCReportMgr. Callers set JurisdictionID and EventLogDetailID before calling HandleDCTamper.
 * The out-parameter overload catches failures, writes them to the error log and returns the
 * message. The other overload turns that message into an exception. The four generic tamper-report
 * overrides throw NotSupportedException.
 */
using System;
using PlusDomain;
using PlusCommon;
using PlusDataTransfer;
using PlusBusiCommon;
using PlusDataMgr;

namespace PlusBusi
{
    public class cClientReportRuleDC : cClientReportRule
    {
        /// <summary>
        /// Each property overrides an abstract member of cClientReportRule as a plain
        /// auto-property; in this class only JurisdictionID and EventLogDetailID are read, by the
        /// tamper handler.
        /// </summary>
        override public eLogType LogType { get; set; }
        override public Nullable<int> EventLogID { get; set; }        
        override public long EventLogDetailID { get; set; }
        override public long EventLogRealTimeID { get; set; }
        override public long JurisdictionID { get; set; }
        override public long VehicleID { get; set; }
        override public long ClientID { get; set; }
        override public int EventJurID { get; set; }

        #region constructors

        public cClientReportRuleDC(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo) { }

        public cClientReportRuleDC() { }
        #endregion

        #region Alert Report Rules for DC Units - EventLogDetail Table : TAMPER

        public bool HandleDCTamper(int iWebUserID, string sEventDescription)
        {
            string sErrMsg;
            bool bSuccess = false;

            // A false result with an empty message means the manager returned a count of zero or
            // less without throwing, so this overload returns false in that case instead of
            // throwing.
            bSuccess = HandleDCTamper(iWebUserID, sEventDescription, out sErrMsg);

            if (!bSuccess && !string.IsNullOrEmpty(sErrMsg)) { throw new Exception(sErrMsg); }
            else return bSuccess;
        }

        public bool HandleDCTamper(int iWebUserID, string sEventDescription, out string sErrMsg)
        {
            bool bSuccess = false;
            // The manager is built before the try block, so a failure while creating it is not
            // caught or logged here.
            cDCReportMgr oDCReportMgr = new cDCReportMgr(this.ConfigInfo(), this.GetConnectionStringJur());
            sErrMsg = "";
            try
            {
                int iSuccess  = -1;
                iSuccess = oDCReportMgr.HandleDCTamper(JurisdictionID, EventLogDetailID, iWebUserID, sEventDescription);  
                // Success needs a positive return from the manager; for example, 0 or -1 leaves
                // bSuccess false and sErrMsg empty.
                if (iSuccess > 0) bSuccess = true;
            }
            catch (Exception ex)
            {                
                cErrorLog oErrorLog = new cErrorLog(this.JurInfo(), this.ConfigInfo());
                string sInnerException = "";
                int iErrorLogId = -1;                
                if (ex.InnerException != null)
                {
                    sInnerException = ex.InnerException.ToString();                    
                }                
                iErrorLogId = oErrorLog.WriteErrorLog("HandleDCTamper failed: " + ex.Message.ToString(), sInnerException, LocationID.NA, (WebUserID)iWebUserID, ErrorLogSourceID.PlusBusi, "cClientReportRuleDC.cs", 0);
                // The message carries the ID returned by WriteErrorLog, so a caller can find the
                // full logged exception from the text alone.
                sErrMsg = "Failed to generate event log detail tamper report. ErrorLogID: " + iErrorLogId.ToString();
            }
            return bSuccess;
        }
        #endregion
        #region abstract methods

        /// <summary>
        /// DC units go through HandleDCTamper instead, so all four report overloads reject the call
        /// with NotSupportedException.
        /// </summary>
        public override bool GenerateELRealTimeTamperReport(int iWebUserID, out string sErrMsg)
        {
            throw new NotSupportedException();
        }

        public override bool GenerateELDetailTamperReport(int iWebUserID)
        {
            throw new NotSupportedException();
        }

        public override bool GenerateELRealTimeTamperReport(int iWebUserID)
        {
            throw new NotSupportedException();
        }

        public override bool GenerateELDetailTamperReport(int iWebUserID, out string sErrMsg)
        {
            throw new NotSupportedException();
        }
        #endregion
    }
}
