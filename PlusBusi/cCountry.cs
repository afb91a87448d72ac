/*
 * Looks countries up through the jurisdiction connection string. Each call builds a fresh
 * cCountryMgr from the config and that connection, and returns the manager's rows unchanged.
 */
using System.Collections.Generic;
using PlusBusiCommon;
using PlusCommon;
using PlusDataMgr;
using PlusDataTransfer;

namespace PlusBusi
{
    /// <summary>Countries from the base database.</summary>
    public class cCountry : cPlusBusiBase
    {
        public cCountry() { }

        public cCountry(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public cCountryDR GetCountryByCountryCode(string sCountryCode)
        {
            // No manager is kept between calls, so the code lookup and the alliance lookup each
            // construct their own.
            return new cCountryMgr(ConfigInfo(), GetConnectionStringJur()).GetCountryByCountryCode(sCountryCode);
        }

        /// <summary>The countries of an alliance (e.g. "European Union").</summary>
        public List<cCountryDR> GetCountries(string sAllianceDescription)
        {
            return new cCountryMgr(ConfigInfo(), GetConnectionStringJur()).GetCountries(sAllianceDescription);
        }
    }
}
