/*
 * Keeps the set of report program filters attached to a web user. Reads go through the PlusBaseDB
 * LINQ context, and each row is copied into a cMonitorProgramFilterXREF transfer object. Delete
 * calls a stored procedure with only the user ID, while Save calls an insert procedure with one
 * filter and user pair. Both write methods run over the base connection. None of the methods keeps
 * state between calls, and each opens and disposes its own context or connection.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PlusCommon;
using PlusDataTransfer;
using Npgsql;
using System.Data;

namespace PlusDataMgr
{
    /// <summary>
    /// Summary description for cMonitorProgramFilterXREFMgr
    /// </summary>
    public class cMonitorProgramFilterXREFMgr : cDataMgrBase
    {
        public cMonitorProgramFilterXREFMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur) { }

        
        public List<cMonitorProgramFilterXREF> GetProgramFiltersForMonitor(int iWebUserID)
        {
            List<cMonitorProgramFilterXREF> oMonitorProgramFilterXREFList = new List<cMonitorProgramFilterXREF>();

           

            // This reads through the LINQ to SQL context instead of a NpgsqlCommand. The context is
            // built from GetConnectionStringAs(true), and the writes in this class go through
            // GetConnectionBase.
            using (PlusBaseContext.PlusBaseDB bDB = new PlusBaseContext.PlusBaseDB(GetConnectionStringAs(true)))
            {
                List<PlusBaseContext.PlusMonitorProgramFilterXREF> oProgramFilters = new List<PlusBaseContext.PlusMonitorProgramFilterXREF>();
                // ToList returns an empty list, never null, when the user has no rows, so the
                // method then returns an empty list.
                oProgramFilters = bDB.PlusMonitorProgramFilterXREFs.Where(mx => mx.WebUserID == iWebUserID).ToList();

                if (oProgramFilters != null)
                {
                    foreach (PlusBaseContext.PlusMonitorProgramFilterXREF oProgramFilter in oProgramFilters)
                    {
                        // Only the filter ID and the user ID are set on each transfer object, one
                        // object per row, in the order the query returns them.
                        cMonitorProgramFilterXREF oMonitorProgramFilterXREF = new cMonitorProgramFilterXREF();
                        oMonitorProgramFilterXREF.ReportProgramFilterID      = oProgramFilter.ReportProgramFilterID;
                        oMonitorProgramFilterXREF.WebUserID           = oProgramFilter.WebUserID;

                        oMonitorProgramFilterXREFList.Add(oMonitorProgramFilterXREF);
                    }
                }
            }

            return oMonitorProgramFilterXREFList;
        }

        public bool Delete(int iWebUserID)
        {
            bool bReturn = false;

            using (NpgsqlConnection con = GetConnectionBase())
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_MonitorProgramFilterXREF_DeleteForUser";
                    cmd.Connection = con;

                    cmd.Parameters.AddWithValue("@WebUserID", iWebUserID);

                    // Returns true as soon as the procedure runs without throwing, whatever number
                    // of rows it removed, zero included. Database errors surface as exceptions,
                    // not as false.
                    Int32 iRecordsAffected = cmd.ExecuteNonQuery();
                    bReturn = true;
                }
            }

            return bReturn;
        }

        public bool Save(cMonitorProgramFilterXREF oMonitorProgramFilterXREF)
        {
            bool bReturn = false;

            using (NpgsqlConnection con = GetConnectionBase())
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_MonitorProgramFilterXREF_Insert";
                    cmd.Connection = con;

                    cmd.Parameters.AddWithValue("@ReportProgramFilterID", oMonitorProgramFilterXREF.ReportProgramFilterID);
                    cmd.Parameters.AddWithValue("@WebUserID", oMonitorProgramFilterXREF.WebUserID);

                    // Same contract as Delete: true after any call that does not throw, with
                    // errors propagating as exceptions. Nothing here checks whether the pair
                    // already exists before inserting.
                    cmd.ExecuteNonQuery();
                    bReturn = true;
                }
            }

            return bReturn;
        }
    }
}
