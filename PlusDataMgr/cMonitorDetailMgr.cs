/*
 * Inserts one monitor detail record by running usp_MonitorDetail_Insert on the base connection,
 * passing six fields of the cMonitorDetail as named parameters.
 */
using System.Data;
using Npgsql;
using PlusDataTransfer;

namespace PlusDataMgr
{
    public class cMonitorDetailMgr : cDataMgrBase
    {
        public cMonitorDetailMgr(PlusCommon.cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }
        /// <summary>
        /// Returns true once ExecuteNonQuery completes, without inspecting the row count. A
        /// database error surfaces as an exception instead, so false is never actually returned.
        /// </summary>
        public bool SaveMonitorDetail(cMonitorDetail oMonitordetail)
        {
            bool bRet = false;
            using (NpgsqlConnection cn = GetConnectionBase())
            {
                using (NpgsqlCommand cm = new NpgsqlCommand())
                {
                    cm.CommandType = System.Data.CommandType.StoredProcedure;
                    cm.CommandText = "usp_MonitorDetail_Insert";
                    cm.Connection = cn;

                    // A null oMonitordetail throws NullReferenceException here, before the command
                    // executes.
                    cm.Parameters.AddWithValue("@WebUserID", oMonitordetail.WebUserID);
                    cm.Parameters.AddWithValue("@MonitorTypeID", oMonitordetail.MonitorTypeID);
                    cm.Parameters.AddWithValue("@EntityName", oMonitordetail.EntityName);
                    cm.Parameters.AddWithValue("@AddBy", oMonitordetail.AddBy);
                    cm.Parameters.AddWithValue("@RealTimeEmail", oMonitordetail.RealTimeEmail);
                    cm.Parameters.AddWithValue("@RealTimeText", oMonitordetail.RealTimeText);

                    cm.ExecuteNonQuery();

                    bRet = true;
                }
            }
            return bRet;
        }

    }
}
