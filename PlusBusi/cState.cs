/*
 * Looks up state records for the jurisdiction database through cStateMgr, by short name or as a
 * country's default. A name lookup that is empty or fails returns a newly constructed cStateDR. A
 * failed default lookup lets its exception reach the caller.
 */
using PlusCommon;
using PlusDomain;
using PlusDataTransfer;
using PlusDataMgr;
using PlusBusiCommon;
using System;

namespace PlusBusi
{
    public class cState : cPlusBusiBase
    {
        #region constructors


        public cState(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo) { }

        #endregion 
        #region public methods

        /// <summary>
        /// A null or empty name skips the database call. Both that case and any exception return
        /// the newly constructed cStateDR from the first line. Errors log the full exception text
        /// as the detail field.
        /// </summary>
        public cStateDR GetStateByShortName(string shortName)
        {
            cStateDR oState = new cStateDR();
            try
            {
                cStateMgr oStateM = new cStateMgr(ConfigInfo(), GetConnectionStringJur());
                if (!string.IsNullOrEmpty(shortName))
                    oState = oStateM.GetStateByShortName(shortName);                
            }
            catch (Exception ex)
            {
                cErrorLog oErrorLog = new cErrorLog(this.JurInfo(), this.ConfigInfo());                
                oErrorLog.WriteErrorLog("GetStateByShortName failed: " + ex.Message.ToString(), ex.ToString(), LocationID.NA, WebUserID.System, ErrorLogSourceID.PlusBusi, "cState.cs");
            }
            return oState;
        }

        /// <summary>
        /// There is no try block here, so manager exceptions propagate to the caller, for example
        /// to SaveZipCode.
        /// </summary>
        public cStateDR GetDefaultStateForCountry(int iCountryID)
        {
            cStateDR oState = new cStateDR();
            cStateMgr oStateM = new cStateMgr(ConfigInfo(), GetConnectionStringJur());
            oState = oStateM.GetDefaultStateForCountry(iCountryID);
            return oState;
        }
        #endregion
    }
}
