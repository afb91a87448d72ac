/*
 * Looks up the active solution for a location and PCID pair with one stored procedure call and
 * returns its id, with -1 as the not-found value.
 */
using PlusResources;
using PlusDataTransfer;
using PlusCommon;
using Npgsql;
using System.Data;

namespace PlusDataMgr
{
    public class cSolutionMgr : cDataMgrBase
    {
        public cSolutionMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) 
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Returns the SolutionID of the first row only, or -1 when no row matches or the column is
        /// null.
        /// </summary>
        public int GetActiveSolutionByLocationID_PCID(int iLocationID, int iPCID)
        {
            int iSolutionID = -1;
            using (NpgsqlConnection cn = GetConnectionBase())
            {
                using (NpgsqlCommand cm = cn.CreateCommand())
                {
                    cm.CommandText = "usp_GetActiveSolutionByLocationID_PCID";
                    cm.CommandType = CommandType.StoredProcedure;
                    // The command is new, so Clear has nothing to remove.
                    cm.Parameters.Clear();
                    cm.Parameters.AddWithValue("@LocationID", iLocationID);
                    cm.Parameters.AddWithValue("@PCID", iPCID);

                    // With the default CommandBehavior, closing the reader does not close the
                    // connection, so the connection is closed explicitly after the reader.
                    using (NpgsqlDataReader dr = cm.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            iSolutionID = cNull.ToSysInt32(dr.GetValue(dr.GetOrdinal("SolutionID")), -1);
                        }
                        dr.Close();
                    }
                }

                // The state check skips Close when the connection is not open; the using block
                // disposes the connection again afterwards in either case.
                if (cn.State == ConnectionState.Open)
                    cn.Close();

                cn.Dispose();
            }
            return iSolutionID;
        }
    }
}
