/*
 * Asks the database, over the jurisdiction connection from cDataMgrBase, to record a tamper report
 * for one event-log detail. It returns the integer ID that the stored procedure writes back into
 * an InputOutput parameter. Each call opens and disposes its own connection, so calls share no
 * state.
 */
using System;
using PlusCommon;
using PlusDataTransfer;
using Npgsql;
using NpgsqlTypes;
using System.Data;

namespace PlusDataMgr
{
    public class cMIReportMgr : cDataMgrBase
    {
        public cMIReportMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur) { }
        
        public Int32 GenerateELDetailTamperReport(Int64 iEventLogID, Int64 iEventLogDetailID, Int32 iWebUserID)
        {
            Int32 iResult = -1;
            using (NpgsqlConnection con = GetConnectionJur())
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_MIReportTamper";
                    cmd.Connection = con;
                    cmd.Parameters.AddWithValue("@EventLogID", iEventLogID);
                    cmd.Parameters.AddWithValue("@EventLogDetailID", iEventLogDetailID);
                    cmd.Parameters.AddWithValue("@WebUserID", iWebUserID);
                    // Starts at -1 and is marked InputOutput so the procedure can overwrite it.
                    // The cast after ExecuteNonQuery expects an integer back, and a DBNull value
                    // there would throw InvalidCastException.
                    cmd.Parameters.Add("@PhotoTamperLogID", NpgsqlDbType.Integer);
                    cmd.Parameters["@PhotoTamperLogID"].Direction = ParameterDirection.InputOutput;
                    cmd.Parameters["@PhotoTamperLogID"].Value = iResult;
                    cmd.ExecuteNonQuery();

                    iResult = (Int32)cmd.Parameters["@PhotoTamperLogID"].Value;
                }
                con.Close();
            }
            return iResult;
        }

        public int GenerateELRealTimeTamperReport(Int64 iVehicleID, Int64 iEventLogRealTimeID, Int32 iWebUserID)
        {
            Int32 iResult = -1;
            return iResult;
        }
    }
}
