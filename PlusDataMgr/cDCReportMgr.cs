/*
 * Records a tamper report for an event log detail by running one stored procedure on the
 * jurisdiction connection, and returns the id the procedure hands back.
 */
using System.Data;
using Npgsql;
using NpgsqlTypes;
using PlusCommon;

namespace PlusDataMgr
{
    public class cDCReportMgr : cDataMgrBase
    {
        #region "Constructors"
        public cDCReportMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur) { }
        #endregion

        public int HandleDCTamper(long iJurisdictionID, long iEventLogDetailID, int iWebUserID, string sDCViolationDescription)
        {
            int iTaskRunDetailID = -1;

            using (NpgsqlConnection oConn = GetConnectionJur())
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_DCReportTamper";
                    cmd.Connection = oConn;
                    cmd.Parameters.AddWithValue("@JurisdictionID", iJurisdictionID);
                    cmd.Parameters.AddWithValue("@EventLogDetailID", iEventLogDetailID);
                    cmd.Parameters.AddWithValue("@WebUserID", iWebUserID);
                    cmd.Parameters.AddWithValue("@DCViolationDescription", sDCViolationDescription);
                    // The method returns whatever the procedure leaves in this InputOutput
                    // parameter, which is seeded with -1 on the next lines. If the procedure
                    // leaves null in it, the int cast after ExecuteNonQuery throws
                    // InvalidCastException instead of returning.
                    cmd.Parameters.Add("@TaskRunDetailID", NpgsqlDbType.Integer);
                    cmd.Parameters["@TaskRunDetailID"].Direction = ParameterDirection.InputOutput;
                    cmd.Parameters["@TaskRunDetailID"].Value = iTaskRunDetailID;
                    cmd.ExecuteNonQuery();
                    iTaskRunDetailID = (int)cmd.Parameters["@TaskRunDetailID"].Value;
                }
                oConn.Close();
            }

            return iTaskRunDetailID;
        }
    }
}
