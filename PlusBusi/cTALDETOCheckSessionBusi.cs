using System;
using System.Data.SqlClient;
using PlusBusiCommon;
using PlusCommon;

namespace PlusBusi
{
    public class cTaldeToCheckSessionBusi : cPlusBusiBase
    {
        public cTaldeToCheckSessionBusi()
        {

        }

        public cTaldeToCheckSessionBusi(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        {

        }

        /// <summary>
        /// Saves a TALDETO check session into the database. The TALDETO check session is a parent entity containing all 
        /// children rows within the same context.
        /// </summary>
        /// <param name="oTaldeToCheckSession">The TALDETO check session to save.</param>
        /// <returns>Saves a TALDETO check session into the database. Returns the new TALDETO check session ID, or -1 on failure.</returns>
        public int Save(PlusDataTransfer.cTaldeToCheckSession oTaldeToCheckSession)
        {

            // Stays -1 unless the data manager's Save returns normally, so any exception below
            // leaves -1 as the failure result for callers.
            int nCheckSessionID = -1;

            var oBusi = new cBusiObjBase();
            // The error log is built before the try block so both catch handlers can use it.
            var oErrorLog = new cErrorLog(oBusi.JurInfo(), ConfigInfo());

            // LocationID used when logging errors
            int nLocIdOut = 0;
            // A null LocationID is logged as location 0 instead of failing the cast.
            if (oTaldeToCheckSession.LocationID != null)
            {
                nLocIdOut = (int)oTaldeToCheckSession.LocationID;
            }

            // SqlException is caught first to log database errors separately; every other
            // exception falls to the general handler.
            try
            {
                // TALDETO check session
                var oTaldeToCheckSessionMgr = new PlusDataMgr.cTaldeToCheckSessionMgr(ConfigInfo(), GetConnectionStringJur());
                // Failures here are logged and swallowed rather than rethrown, so callers must
                // check for -1.
                nCheckSessionID = oTaldeToCheckSessionMgr.Save(oTaldeToCheckSession);

            }
            catch (System.Data.SqlClient.SqlException oSQLException)
            {

                // Log it
                oErrorLog.WriteErrorLog("Error Saving TaldeToCheckSession", oSQLException.ToString(), nLocIdOut,
                    1, PlusDomain.ErrorLogSourceID.BUSINESS_PLUS, "cTaldeToSessionBusi.cs");
            }
            catch (System.Exception oException)
            {
                // Log it
                oErrorLog.WriteErrorLog("Error saving TaldeToCheckSession", oException.ToString(), nLocIdOut,
                    1, PlusDomain.ErrorLogSourceID.BUSINESS_PLUS, "cTaldeToSessionBusi.cs");
            }

            return nCheckSessionID;
        }
    }
}
