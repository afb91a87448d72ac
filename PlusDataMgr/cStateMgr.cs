/*
 * Reads state records through a PlusBaseDB context and copies each match into cStateDR transfer
 * objects. Each lookup opens its own context with GetConnectionStringAs(true), queries PlusStates
 * and copies the same ten fields. A field added to either type must therefore be added to all
 * three copy blocks. Misses yield empty objects or empty lists rather than null.
 */
using System.Collections.Generic;
using System.Linq;

using PlusResources;
using PlusDataTransfer;
using PlusCommon;
using PlusDataMgr.PlusBaseContext;

namespace PlusDataMgr
{
    public class cStateMgr : cDataMgrBase
    {
        public cStateMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Compares ShortName for equality in the query. When nothing matches, the returned
        /// cStateDR is freshly constructed with default values rather than null, so callers must
        /// test a field such as StateID.
        /// </summary>
        public cStateDR GetStateByShortName(string shortName)
        {
            cStateDR outvar = new cStateDR();
            
            using(PlusBaseDB context = new PlusBaseDB(GetConnectionStringAs(true))) 
            {
                PlusState returnVal = new PlusState();
                // FirstOrDefault runs without any ordering, so if several states share a short
                // name, the database decides which one is returned.
                returnVal = context.PlusStates.Where(s => s.ShortName == shortName).FirstOrDefault();

                if (returnVal != null)
                {
                    outvar.StateID = returnVal.StateID;
                    outvar.CountryID = returnVal.CountryID;
                    outvar.Name = returnVal.Name;
                    outvar.ShortName = returnVal.ShortName;
                    outvar.AddBy = returnVal.AddBy;
                    outvar.AddDT = returnVal.AddDT;
                    outvar.ModBy = returnVal.ModBy;
                    outvar.ModDT = returnVal.ModDT;
                    outvar.RegionID = returnVal.RegionID;
                    outvar.CountryDefault = returnVal.CountryDefault;
                }
            }

            return outvar;
        }

        /// <summary>
        /// Looks up the state flagged CountryDefault within iCountryID. A country with no flagged
        /// state gives an empty cStateDR, and a country with several flagged states gives whichever
        /// one the database returns first.
        /// </summary>
        public cStateDR GetDefaultStateForCountry(int iCountryID)
        {
            cStateDR outvar = new cStateDR();

            using (PlusBaseDB context = new PlusBaseDB(GetConnectionStringAs(true)))
            {
                PlusState returnVal = new PlusState();
                returnVal = context.PlusStates.Where(s => s.CountryDefault == true && s.CountryID == iCountryID).FirstOrDefault();

                if (returnVal != null)
                {
                    outvar.StateID = returnVal.StateID;
                    outvar.CountryID = returnVal.CountryID;
                    outvar.Name = returnVal.Name;
                    outvar.ShortName = returnVal.ShortName;
                    outvar.AddBy = returnVal.AddBy;
                    outvar.AddDT = returnVal.AddDT;
                    outvar.ModBy = returnVal.ModBy;
                    outvar.ModDT = returnVal.ModDT;
                    outvar.RegionID = returnVal.RegionID;
                    outvar.CountryDefault = returnVal.CountryDefault;
                }
            }

            return outvar;
        }

        /// <summary>
        /// Builds one cStateDR per state of the country, in the order the database returns them. An
        /// unknown country ID yields an empty list.
        /// </summary>
        public List<cStateDR> GetStateListByCountryID(int iCountryID)
        {
            List<cStateDR> outList = new List<cStateDR>();

            using (PlusBaseDB context = new PlusBaseDB(GetConnectionStringAs(true)))
            {
                List<PlusState> returnVals = new List<PlusState>();
                returnVals = context.PlusStates.Where(s => s.CountryID == iCountryID).ToList();

                if (returnVals != null)
                {
                    foreach (PlusState returnVal in returnVals)
                    {
                        // A new object per row is required, because reusing one instance would
                        // make every list entry hold the last state's values.
                        cStateDR outvar = new cStateDR();
                        outvar.StateID = returnVal.StateID;
                        outvar.CountryID = returnVal.CountryID;
                        outvar.Name = returnVal.Name;
                        outvar.ShortName = returnVal.ShortName;
                        outvar.AddBy = returnVal.AddBy;
                        outvar.AddDT = returnVal.AddDT;
                        outvar.ModBy = returnVal.ModBy;
                        outvar.ModDT = returnVal.ModDT;
                        outvar.RegionID = returnVal.RegionID;
                        outvar.CountryDefault = returnVal.CountryDefault;

                        outList.Add(outvar);
                    }
                }
            }

            return outList;
        }
    }
}
