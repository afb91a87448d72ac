/*
 * Reads countries from the base database in two ways. The alliance overload of GetCountries calls
 * a stored procedure through the connection from GetConnectionBase and maps each column by hand.
 * The other three methods query PlusCountries through a PlusBaseDB context built from
 * GetConnectionStringAs(true). Every method copies values into new cCountryDR objects, so callers
 * get plain data objects with no link to a context. The single-country lookups return an empty
 * cCountryDR instead of null. Nothing is shared between calls except the settings the constructor
 * passes to cDataMgrBase.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Npgsql;
using System.Linq;
using PlusCommon;
using PlusDataTransfer;
using PlusDataMgr.PlusBaseContext;
using PlusDataMgr.PlusJurContext;

namespace PlusDataMgr
{
    /// <summary>
    /// Country lookups; the stored procedure goes through the base connection, and the LINQ queries
    /// use the base database string.
    /// </summary>
    public class cCountryMgr : cDataMgrBase
    {
        #region "Constructors"
        /// <summary>
        /// The jurisdiction connection string is passed to the base class, but every query in this
        /// class runs against the base database.
        /// </summary>
        public cCountryMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur) { }
        #endregion

        #region "Public functions"
        /// <summary>
        /// Uses a stored procedure filtered by alliance; Convert calls throw on a null column other
        /// than RegionID, which maps null to -1.
        /// </summary>
        public List<cCountryDR> GetCountries(string sAllianceDescription)
        {
            // When the procedure returns no rows, this empty list is what the caller gets.
            List<cCountryDR> alCountries = new List<cCountryDR>();

            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.Connection = oConn;
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;
                    cmd.CommandText = "usp_Countries_GetFromAlliance";
                    cmd.Parameters.AddWithValue("@AllianceDescription", sAllianceDescription);

                    // Opens the connection only if GetConnectionBase returned it closed, because
                    // it may already hand it back open.
                    if (oConn.State == ConnectionState.Closed)
                        cmd.Connection.Open();

                    // The reader is not in a using block. If a Convert call throws partway
                    // through, the Close calls below are skipped, and the using block that
                    // disposes oConn is what releases the reader and the connection.
                    NpgsqlDataReader reader = cmd.ExecuteReader();
                    while (reader.Read())
                    {
                        cCountryDR oCountryDR = new cCountryDR();
                        oCountryDR.CountryID = Convert.ToInt32(reader["CountryID"]);
                        // ToString on a DBNull value returns an empty string, so a null
                        // Description or Code becomes "" instead of throwing like the Convert
                        // calls.
                        oCountryDR.Description = reader["Description"].ToString();
                        oCountryDR.Code = reader["Code"].ToString();
                        oCountryDR.UsesState = Convert.ToBoolean(reader["UsesState"]);
                        oCountryDR.AddBy = Convert.ToInt32(reader["AddBy"]);
                        oCountryDR.AddDT = Convert.ToDateTime(reader["AddDT"]);
                        oCountryDR.ModBy = Convert.ToInt32(reader["ModBy"]);
                        oCountryDR.ModDT = Convert.ToDateTime(reader["ModDT"]);
                        // RegionID goes through cNull with a default, so a NULL column gives -1
                        // and a value such as 3 stays 3.
                        oCountryDR.RegionID = cNull.ToSysInt32(reader.GetValue(reader.GetOrdinal("RegionID")), -1);
                        oCountryDR.GoogleCode = reader["GoogleCode"].ToString();
                        alCountries.Add(oCountryDR);
                    }
                    // The reader is closed before the connection it reads from.
                    reader.Close();
                    cmd.Connection.Close();
                }
            }

            return alCountries;
        }

        /// <summary>
        /// A zero or negative ID, or one that matches no row, returns an empty country instead of
        /// null.
        /// </summary>
        public cCountryDR GetCountryByCountryID(int iCountryID)
        {
            cCountryDR oCountry = new cCountryDR();
            // The guard avoids a query for IDs that cannot match. For example, 0 skips the context
            // and returns a cCountryDR with default fields.
            if (iCountryID > 0)
            {
                using (PlusBaseDB oContext = new PlusBaseDB(GetConnectionStringAs(true)))
                {
                    PlusCountry oCountryQuery = new PlusCountry();
                    // FirstOrDefault yields null when no row has this CountryID, and the if below
                    // then leaves oCountry untouched.
                    oCountryQuery = oContext.PlusCountries.Where(c => c.CountryID.Equals(iCountryID)).FirstOrDefault();
                    if (oCountryQuery != null)
                    {
                        oCountry.CountryID = oCountryQuery.CountryID;
                        oCountry.Description = oCountryQuery.Description;
                        oCountry.Code = oCountryQuery.Code;
                        oCountry.UsesState = oCountryQuery.UsesState;
                        oCountry.AddBy = oCountryQuery.AddBy;
                        oCountry.AddDT = oCountryQuery.AddDT;
                        oCountry.ModBy = oCountryQuery.ModBy;
                        oCountry.ModDT = oCountryQuery.ModDT;
                        // RegionID is copied as the entity holds it, without the -1 substitution
                        // that the stored-procedure overload applies.
                        oCountry.RegionID = oCountryQuery.RegionID;
                        oCountry.GoogleCode = oCountryQuery.GoogleCode;
                    }
                }
            }
            return oCountry;
        }

        /// <summary>
        /// Sorted by Description. GoogleCode is not filled here, unlike the single-country lookups,
        /// so callers needing it must fetch by ID or code.
        /// </summary>
        public List<cCountryDR> GetCountries()
        {
            List<cCountryDR> alCountries = new List<cCountryDR>();
            using (PlusBaseDB oContext = new PlusBaseDB(GetConnectionStringAs(true)))
            {
                List<PlusCountry> lsCountries = new List<PlusCountry>();
                // ToList runs the query while the context is still open, so the foreach below
                // works on rows already in memory.
                lsCountries = oContext.PlusCountries.OrderBy(c => c.Description).ToList();
                foreach (PlusCountry oCountryQuery in lsCountries)
                {
                    cCountryDR oCountry = new cCountryDR();
                    oCountry.CountryID = oCountryQuery.CountryID;
                    oCountry.Description = oCountryQuery.Description;
                    oCountry.Code = oCountryQuery.Code;
                    oCountry.UsesState = oCountryQuery.UsesState;
                    oCountry.AddBy = oCountryQuery.AddBy;                    
                    oCountry.AddDT = oCountryQuery.AddDT;
                    oCountry.ModBy = oCountryQuery.ModBy;
                    oCountry.ModDT = oCountryQuery.ModDT;
                    oCountry.RegionID = oCountryQuery.RegionID;
                    alCountries.Add(oCountry);
                }
            }
            return alCountries;
        }

        /// <summary>
        /// A null or empty code skips the query. Matching follows the database collation, because
        /// the comparison is translated to SQL.
        /// </summary>
        public cCountryDR GetCountryByCountryCode(string sCountryCode)
        {
            cCountryDR oCountry = new cCountryDR();
            // A null or empty code returns the empty cCountryDR at once, without opening a
            // context.
            if (!string.IsNullOrEmpty(sCountryCode))
            {
                using (PlusBaseDB oContext = new PlusBaseDB(GetConnectionStringAs(true)))
                {
                    PlusCountry oCountryQuery = new PlusCountry();
                    // Only the first row with a matching code is used. Any further matches are
                    // ignored.
                    oCountryQuery = oContext.PlusCountries.Where(c => c.Code.Equals(sCountryCode)).FirstOrDefault();
                    if (oCountryQuery != null)
                    {
                        oCountry.CountryID = oCountryQuery.CountryID;
                        oCountry.Description = oCountryQuery.Description;
                        oCountry.Code = oCountryQuery.Code;
                        oCountry.UsesState = oCountryQuery.UsesState;
                        oCountry.AddBy = oCountryQuery.AddBy;
                        oCountry.AddDT = oCountryQuery.AddDT;
                        oCountry.ModBy = oCountryQuery.ModBy;
                        oCountry.ModDT = oCountryQuery.ModDT;
                        oCountry.RegionID = oCountryQuery.RegionID;
                        oCountry.GoogleCode = oCountryQuery.GoogleCode;
                    }
                }
            }
            return oCountry;
        }

        #endregion

    }
}
