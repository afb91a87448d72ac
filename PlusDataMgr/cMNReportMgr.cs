/*
 * Creates tamper reports in the database over the jurisdiction connection, either from a stored
 * event-log detail or from a real-time event for a vehicle. Both methods follow the same steps:
 * open a connection from cDataMgrBase, run one stored procedure, then read the new ID back from
 * the InputOutput parameter @PhotoTamperLogID, which starts at -1. The two methods share no state,
 * and neither depends on being called before the other.
 */
using System;
using PlusCommon;
using PlusDataTransfer;
using Npgsql;
using NpgsqlTypes;
using System.Data;

namespace PlusDataMgr
{
    public class cMNReportMgr : cDataMgrBase
    {
        public cMNReportMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur){}

        struct MNReport_GetListOrdinals
        {
            public Int32 ordMNReportID;
            public Int32 ordEventLogID;
            public Int32 ordClientID;
            public Int32 ordLastName;
            public Int32 ordFirstName;
            public Int32 ordReportType;
            public Int32 ordSendDt;
            public Int32 ordServiceDt;
            public Int32 ordAddDt;
        }

        public Int32 GenerateELDetailTamperReport(Int64 iEventLogID, Int64 iEventLogDetailID, Int32 iWebUserID)
        {
            Int32 iResult = -1;
            using (NpgsqlConnection con = GetConnectionJur())
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_MNReportTamper";
                    cmd.Connection = con;
                    cmd.Parameters.AddWithValue("@EventLogID", iEventLogID);
                    cmd.Parameters.AddWithValue("@EventLogDetailID", iEventLogDetailID);
                    cmd.Parameters.AddWithValue("@WebUserID", iWebUserID);
                    // -1 goes in as the starting value. After ExecuteNonQuery, whatever the
                    // procedure leaves here is cast to Int32, so a DBNull result throws
                    // InvalidCastException instead of returning -1.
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

        public Int32 GenerateELRealTimeTamperReport(Int64 iVehicleID, Int64 iEventLogRealTimeID, Int32 iWebUserID,
            Int32 iEventJurID = 0)
        {
            Int32 iResult = -1;
            using (NpgsqlConnection con = GetConnectionJur())
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_MNReportTamper_RealTime";
                    cmd.Connection = con;
                    cmd.Parameters.AddWithValue("@VehicleID", iVehicleID);
                    cmd.Parameters.AddWithValue("@EventLogRealTimeID", iEventLogRealTimeID);
                    cmd.Parameters.AddWithValue("@WebUserID", iWebUserID);
                    cmd.Parameters.Add("@PhotoTamperLogID", NpgsqlDbType.Integer);
                    cmd.Parameters["@PhotoTamperLogID"].Direction = ParameterDirection.InputOutput;
                    cmd.Parameters["@PhotoTamperLogID"].Value = iResult;
                    // Added after the output parameter, so @EventJurID is the last entry in the
                    // collection. It is sent on every call, including when the caller relied on
                    // the default of 0.
                    cmd.Parameters.AddWithValue("@EventJurID", iEventJurID);
                    cmd.ExecuteNonQuery();

                    iResult = (Int32)cmd.Parameters["@PhotoTamperLogID"].Value;
                }
                con.Close();
            }
            return iResult;
        }
    }
}
