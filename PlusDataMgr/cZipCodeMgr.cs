/*
 * Reads and inserts zip code rows in the PlusBaseDB LINQ to SQL context, mapping each PlusZipCode
 * entity to a cZipCode transfer object field by field. Lookups match the zip text exactly and
 * return the first hit, every hit, or every hit within the countries whose code matches a given
 * string, the last via cCountryMgr. Both save methods only insert, behind the same check on ID,
 * zip and city, and never update. Each call opens its own context with
 * GetConnectionStringAs(true).
 */
using PlusCommon;
using System;
using System.Collections.Generic;
using System.Data.Linq;
using System.Linq;

using PlusDataTransfer;
using PlusDataMgr.PlusBaseContext;

namespace PlusDataMgr
{
    public class cZipCodeMgr : cDataMgrBase
    {
        public cZipCodeMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Returns an empty cZipCode rather than null when nothing matches or the found row's
        /// ZipCodeID is not positive. With several rows for the same zip, FirstOrDefault takes
        /// whichever row the database returns first, since no ordering is applied.
        /// </summary>
        public cZipCode GetZipCode(string sZipCode)
        {
            cZipCode oZipCode = new cZipCode(); ;

            using (PlusBaseDB oPlusBaseDBDC = new PlusBaseDB(GetConnectionStringAs(true)))
            {
                PlusZipCode oPlusZipCode = new PlusZipCode();

                oPlusZipCode = oPlusBaseDBDC.PlusZipCodes.Where(zc => zc.ZipCode == sZipCode).FirstOrDefault();

                if (oPlusZipCode != null && oPlusZipCode.ZipCodeID > 0)
                {
                    oZipCode.ZipCodeID = oPlusZipCode.ZipCodeID;
                    oZipCode.ZipCode = oPlusZipCode.ZipCode;
                    oZipCode.City = oPlusZipCode.City;
                    oZipCode.City = oPlusZipCode.City;
                    oZipCode.State = oPlusZipCode.State;
                    oZipCode.State = oPlusZipCode.State;
                    oZipCode.ZipPlus4 = oPlusZipCode.ZipPlus4;
                    oZipCode.Count = oPlusZipCode.Count;
                    oZipCode.CountryID = oPlusZipCode.CountryID;
                }
            }

            return oZipCode;
        }


        /// <summary>
        /// Insert-only, with no result: an object with a ZipCodeID above 0, or with a blank zip or
        /// city, is ignored silently. No lookup for an existing row is made, so each call with
        /// valid input adds a row. SaveZipCode does the same insert and returns the new ID.
        /// </summary>
        public void Save(cZipCode oZipCode)
        {
            // IsNullOrWhiteSpace already covers the null and empty cases, so for example a ZipCode
            // of "  " fails the check the same way null does.
            if (oZipCode.ZipCodeID <= 0 &&
                !String.IsNullOrEmpty(oZipCode.ZipCode) && !String.IsNullOrWhiteSpace(oZipCode.ZipCode) &&
                !String.IsNullOrWhiteSpace(oZipCode.City) && !String.IsNullOrEmpty(oZipCode.City))
            {
                using (PlusBaseDB oPlusBaseDBDC = new PlusBaseDB(GetConnectionStringAs(true)))
                {
                    PlusZipCode oPlusZipCode = new PlusZipCode();

                    oPlusZipCode.ZipCode = oZipCode.ZipCode;
                    oPlusZipCode.City = oZipCode.City;
                    oPlusZipCode.State = oZipCode.State;
                    oPlusZipCode.ZipPlus4 = oZipCode.ZipPlus4;
                    oPlusZipCode.Count = oZipCode.Count;
                    oPlusZipCode.CountryID = oZipCode.CountryID;

                    oPlusBaseDBDC.PlusZipCodes.InsertOnSubmit(oPlusZipCode);
                    oPlusBaseDBDC.SubmitChanges();
                }
            }
        }

        /// <summary>
        /// Filters by country through cCountryMgr: every country whose Code equals sCountryCode
        /// contributes its ID. An unknown or null code yields no IDs, and the result is then an
        /// empty list rather than the matches from all countries. A blank zip returns an empty list
        /// without any query.
        /// </summary>
        public List<cZipCode> GetZipCodes(string sZipCode, string sCountryCode)
        {
            List<cZipCode> oZipCodes = new List<cZipCode>();

            if (!String.IsNullOrEmpty(sZipCode) && !String.IsNullOrWhiteSpace(sZipCode))
            {
                cCountryMgr oCountryMgr = new cCountryMgr(this.ConfigInfo, GetConnectionStringAs(true));
                // The full country list is loaded on each call and then filtered in memory by
                // code.
                List<cCountryDR> oCountries = oCountryMgr.GetCountries();

                List<int> oCountryIDs = oCountries.Where(c => c.Code == sCountryCode).Select(c => c.CountryID).ToList();

                using (PlusBaseDB oPlusBaseDBDC = new PlusBaseDB(GetConnectionStringAs(true)))
                {
                    List<PlusZipCode> oPlusZips = new List<PlusZipCode>();

                    // The in-memory ID list is sent with the query, so only rows whose CountryID
                    // is in that list come back.
                    oPlusZips = oPlusBaseDBDC.PlusZipCodes.Where(z => z.ZipCode == sZipCode)
                        .Where(z => oCountryIDs.Contains(z.CountryID)).ToList();

                    // ToList never returns null, so this guard only skips the loop when the result
                    // is empty.
                    if (oPlusZips != null && oPlusZips.Count > 0)
                    {
                        foreach (PlusZipCode oPlusZip in oPlusZips)
                        {
                            cZipCode oZipCode = new cZipCode();

                            oZipCode.ZipCodeID = oPlusZip.ZipCodeID;
                            oZipCode.ZipCode = oPlusZip.ZipCode;
                            oZipCode.City = oPlusZip.City;
                            oZipCode.State = oPlusZip.State;
                            oZipCode.ZipPlus4 = oPlusZip.ZipPlus4;
                            oZipCode.Count = oPlusZip.Count;
                            oZipCode.CountryID = oPlusZip.CountryID;

                            oZipCodes.Add(oZipCode);
                        }
                    }

                }

            }

            return oZipCodes;
        }

        /// <summary>
        /// Uses the same mapping as the overload above but without a country filter, so a zip
        /// shared by several countries returns one entry per row. A null, empty or blank zip
        /// returns an empty list without querying.
        /// </summary>
        public List<cZipCode> GetZipCodes(string sZipCode)
        {
            List<cZipCode> oZipCodes = new List<cZipCode>();

            if (!String.IsNullOrEmpty(sZipCode) && !String.IsNullOrWhiteSpace(sZipCode))
            {
                string sConnectionString = GetConnectionStringAs(true);

                using (PlusBaseDB oPlusBaseDBDC = new PlusBaseDB(GetConnectionStringAs(true)))
                {
                    List<PlusZipCode> oPlusZips = new List<PlusZipCode>();

                    oPlusZips = oPlusBaseDBDC.PlusZipCodes.Where(z => z.ZipCode == sZipCode).ToList();

                    if (oPlusZips != null && oPlusZips.Count > 0)
                    {
                        foreach (PlusZipCode oPlusZip in oPlusZips)
                        {
                            cZipCode oZipCode = new cZipCode();

                            oZipCode.ZipCodeID = oPlusZip.ZipCodeID;
                            oZipCode.ZipCode = oPlusZip.ZipCode;
                            oZipCode.City = oPlusZip.City;
                            oZipCode.State = oPlusZip.State;
                            oZipCode.ZipPlus4 = oPlusZip.ZipPlus4;
                            oZipCode.Count = oPlusZip.Count;
                            oZipCode.CountryID = oPlusZip.CountryID;

                            oZipCodes.Add(oZipCode);
                        }
                    }

                }

            }

            return oZipCodes;
        }
        /// <summary>
        /// NOTE :: Inserts only, returns -1 if nothing was inserted.
        /// </summary>
        /// <param name="oZipCode"></param>
        /// <returns>ZipCodeID | -1</returns>
        public long SaveZipCode(cZipCode oZipCode)
        {
            // The guard below matches the one in Save; for example, a ZipCodeID of 12 or a blank
            // city leaves this value at -1.
            long iReturnVal = -1;

            if (oZipCode.ZipCodeID <= 0 &&
                !String.IsNullOrEmpty(oZipCode.ZipCode) && !String.IsNullOrWhiteSpace(oZipCode.ZipCode) &&
                !String.IsNullOrWhiteSpace(oZipCode.City) && !String.IsNullOrEmpty(oZipCode.City))
            {
                using (PlusBaseDB oPlusBaseDBDC = new PlusBaseDB(GetConnectionStringAs(true)))
                {
                    PlusZipCode oPlusZipCode = new PlusZipCode();

                    oPlusZipCode.ZipCode = oZipCode.ZipCode;
                    oPlusZipCode.City = oZipCode.City;
                    oPlusZipCode.State = oZipCode.State;
                    oPlusZipCode.ZipPlus4 = oZipCode.ZipPlus4;
                    oPlusZipCode.Count = oZipCode.Count;
                    oPlusZipCode.CountryID = oZipCode.CountryID;

                    oPlusBaseDBDC.PlusZipCodes.InsertOnSubmit(oPlusZipCode);
                    oPlusBaseDBDC.SubmitChanges();

                    // Read after SubmitChanges so that any ZipCodeID the context writes back on
                    // insert is the value returned.
                    iReturnVal = oPlusZipCode.ZipCodeID;
                }
            }

            return iReturnVal;
        }
    }

}
