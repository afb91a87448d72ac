/*
 * Checks and maintains postal codes. ValidateZipCode resolves a country by code and tests the zip
 * against a pattern for the USA, Canada and Australia. Any other country is accepted only if it
 * belongs to the European Union country group. GetZipCodes trims the input and reads matching
 * codes, filtered by country when one is given. SaveZipCode inserts only new codes and uses cState
 * to check the state name, falling back to the country's default state.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Linq;
using PlusCommon;
using PlusDataMgr;
using PlusDataTransfer;
using PlusDomain;
using PlusBusiCommon;

namespace PlusBusi
{
    public class cZipCode : cPlusBusiBase
    {
        #region constructors

        public cZipCode(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo) { }
        #endregion

        #region public methods
        
        /// <summary>
        /// Returns the resolved country when the zip is accepted. An empty country code, an unknown
        /// country or a failed check all return a newly constructed cCountryDR, so callers test
        /// CountryID.
        /// </summary>
        public cCountryDR ValidateZipCode(string sZipCode, string sCountryCode)
        {
            cCountryDR oCountry = new cCountryDR();
            if (!string.IsNullOrEmpty(sCountryCode))
            {
                cCountry oCountryBusi = new cCountry();                
                oCountry = oCountryBusi.GetCountryByCountryCode(sCountryCode);
                if (oCountry.CountryID > 0)
                {
                    if (oCountry.Code == "USA")
                    {
                        // Five digits with an optional hyphen and four more digits; for example
                        // 12345 and 12345-6789 match, while 1234 does not.
                        if (Regex.IsMatch(sZipCode, "^\\d{5}(-\\d{4})?$")) 
                        return oCountry;
                    }
                    else if (oCountry.Code == "CAN")
                    {
                        // The first letter must come from the listed set, with optional spaces in
                        // the middle; for example K1A 0B1 and k1a0b1 match, but D1A0B1 fails on
                        // its first letter.
                        if (Regex.IsMatch(sZipCode, "^[ABCEGHJKLMNPRSTVXYabceghjklmnprstvxy]{1}\\d{1}[A-Za-z]{1} *\\d{1}[A-Za-z]{1}\\d{1}$"))
                        return oCountry;
                    }
                    else if (oCountry.Code == "AUS")
                    {
                        // Only four-digit codes in the listed ranges match; for example 2000 fits
                        // 2[0-8]xx and 2914 fits 291[0-4], while 2915 fits no branch and is
                        // rejected.
                        if (Regex.IsMatch(sZipCode, "^((0[289][0-9]{2})|([1345689][0-9]{3})|(2[0-8][0-9]{2})|(290[0-9])|(291[0-4])|(7[0-4][0-9]{2})|(7[8-9][0-9]{2}))$"))
                            return oCountry;
                    }
                    else //EuropeanUnion
                    {
                        List<cCountryDR> eunionCountries = new List<cCountryDR>();
                        eunionCountries = oCountryBusi.GetCountries("European Union");
                        bool match = eunionCountries.Any(c => c.Code == sCountryCode);
                        if(match)
                            return oCountry;
                    }
                }
            }
            return new cCountryDR();
        }

        public List<PlusDataTransfer.cZipCode> GetZipCodes(string sZipCode, string sCountryCode="")
        {
            List<PlusDataTransfer.cZipCode> oZipCodes = new List<PlusDataTransfer.cZipCode>();
            if (!string.IsNullOrEmpty(sZipCode)) sZipCode = sZipCode.Trim();
            cZipCodeMgr oZipCodeMgr = new cZipCodeMgr(this.ConfigInfo(), this.GetConnectionStringJur());
            // Any value other than the empty string, null included, takes the country-filtered
            // lookup.
            if (sCountryCode != "")
            {
                oZipCodes = oZipCodeMgr.GetZipCodes(sZipCode, sCountryCode);
            }
            else
            {
                oZipCodes = oZipCodeMgr.GetZipCodes(sZipCode);
            }
            return oZipCodes;        
        }
        /// <summary>
        /// Returns true only after a new code (ZipCodeID 0) with a non-empty State has been passed
        /// to the manager. Existing codes or an empty State return false and nothing is written.
        /// </summary>
        public bool SaveZipCode(PlusDataTransfer.cZipCode oZipCode)
        {
            bool bIsSaved = false;
            cZipCodeMgr oZipCodeMgr = new cZipCodeMgr(this.ConfigInfo(), this.GetConnectionStringJur());
            if(oZipCode.ZipCodeID == 0)
            {
                bool bState = false;
                cState oState = Create<cState>(this.JurInfo(), null);
                if (!string.IsNullOrEmpty(oZipCode.State))
                {
                    cStateDR oStateDR = oState.GetStateByShortName(oZipCode.State);
                    // A state name with no positive StateID is replaced by the short name of the
                    // country's default state, so the saved record always carries a state name
                    // from the state lookup.
                    if (oStateDR.StateID > 0)
                        bState = true;
                    if (!bState)
                    {
                        oStateDR = oState.GetDefaultStateForCountry(oZipCode.CountryID);
                        oZipCode.State = oStateDR.ShortName;
                    }
                    // The new ID from the manager is written back into the caller's object, and
                    // bIsSaved becomes true whatever value that ID has.
                    oZipCode.ZipCodeID = oZipCodeMgr.SaveZipCode(oZipCode);
                    bIsSaved = true;
                }
            }
            return bIsSaved;
        }
        #endregion
        
    }
}
