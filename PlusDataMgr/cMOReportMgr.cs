/*
 * Asks the database to build a lockout report for one vehicle by running usp_MOReport_Lockout on
 * the GetConnectionJur connection. Nothing is read back, so a caller learns of a failure only
 * through an exception.
 */
using System;
using System.Data;
using System.Data.Linq;
using PlusCommon;
using PlusDataTransfer;
using Npgsql;
using PlusDataMgr.PAMJur;
using PlusDomain;

namespace PlusDataMgr
{
    public class cMOReportMgr : cDataMgrBase
    {
        public cMOReportMgr(PlusCommon.cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }
        public virtual void BuildLockoutReport(Int64 iVehicleID, PlusDomain.WebUserID AuditID)
        {
            using(NpgsqlConnection cn = GetConnectionJur())
            {
                using(NpgsqlCommand cm = new NpgsqlCommand())
                {
                    cm.CommandType = System.Data.CommandType.StoredProcedure;
                    cm.CommandText = "usp_MOReport_Lockout";
                    cm.Connection= cn;
                    cm.Parameters.AddWithValue("@VehicleID", iVehicleID);
                    // Input is already the default direction for a parameter, so this line only
                    // restates the default.
                    cm.Parameters["@VehicleID"].Direction = ParameterDirection.Input;
                    cm.ExecuteNonQuery();
                    
                }
                cn.Close();
            }
            
        }

    }
}
