/*
 * Records a failure in the error log through the usp_ErrorLog_Save procedure on the base
 * connection and returns the ID it gets back. -1 is the fallback given to cNull.ToSysInt32. A null
 * message becomes an empty string, and a null detail string does too before it is cut to
 * ErrorLogDO.k_ErrorStringLenMax.
 */
using System;
using PlusBusiCommon;
using PlusCommon;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>Writes failures to the base database's error log.</summary>
    public class cErrorLog : cPlusBusiBase
    {
        public cErrorLog(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo) { }

        /// <summary>Stores the error (message cut to its column) and gives its ErrorLogID.</summary>
        public int WriteErrorLog(string sErrorMessage, string sErrorString, int iLocationID, int iWebUserID, ErrorLogSourceID iSourceID, string sFileName, int iPCID = 0)
        {
            ErrorLog oError = new ErrorLog
            {
                SourceID = (int)iSourceID,
                WebUserID = iWebUserID,
                LocationID = iLocationID,
                PCID = iPCID,
                ErrorDT = DateTime.Now,
                ErrorMessage = sErrorMessage ?? "",
                ErrorString = (sErrorString ?? "").Truncate(ErrorLogDO.k_ErrorStringLenMax),
            };
            // Must run before the call, because the procedure reads FileName and AddBy (sent as
            // AuditID) from the entity, and sFileName reaches the entity only here.
            oError.UpdateErrorLog(sFileName);
            return cNull.ToSysInt32(ALRIREX.cProcCall.Execute(SQLHelper.GetConnectionFrom(ConfigInfo().ConnectionStringBase), "usp_ErrorLog_Save",
                new { oError.SourceID, oError.WebUserID, oError.LocationID, oError.PCID, oError.ErrorDT, oError.ErrorMessage, oError.ErrorString, oError.FileName, AuditID = oError.AddBy }), -1);
        }

        public int WriteErrorLog(string sErrorMessage, string sErrorString, LocationID iLocationID, WebUserID iWebUserID, ErrorLogSourceID iSourceID, string sFileName, int iPCID = 0)
        {
            // Overload for typed IDs: it casts them to int and forwards every other argument
            // unchanged.
            return WriteErrorLog(sErrorMessage, sErrorString, (int)iLocationID, (int)iWebUserID, iSourceID, sFileName, iPCID);
        }
    }
}
