/*
 * Reads MMU data for one client in three separate ways and returns it as transfer objects. A
 * status string comes from a stored procedure output parameter, test-time audit rows come through
 * a LINQ context, and install history rows come through a data reader. Each method opens and
 * disposes its own connection or context, so calls share no state and can run in any order. The
 * status read uses GetConnectionJur, the audit read uses the connection string from
 * GetConnectionStringAs(false), and the install history uses GetConnectionBase.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using Npgsql;
using NpgsqlTypes;
using PlusDataTransfer;
using PlusCommon;
using PlusDataMgr.PlusJurContext;

namespace PlusDataMgr
{
    public class cMMUMgr : cDataMgrBase
    {
        /// <summary>
        /// The constructor only forwards configuration and the connection string to cDataMgrBase,
        /// which supplies every connection and connection string used below.
        /// </summary>
        public cMMUMgr(PlusCommon.cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }
        /// <summary>
        /// Returns the status as text from an output parameter declared with size 10. A database
        /// NULL comes back as an empty string because DBNull.ToString returns empty. The method is
        /// virtual, so a subclass can replace the lookup.
        /// </summary>
        public virtual string GetClientMMUStatus(long lClientID)
        {
            String sStatus = "";

            using (NpgsqlConnection cn = GetConnectionJur())
            {
                using (NpgsqlCommand cm = new NpgsqlCommand())
                {
                    cm.CommandType = CommandType.StoredProcedure;
                    cm.CommandText = "usp_ClientMMUStatus_Get";
                    cm.Connection = cn;

                    cm.Parameters.AddWithValue("@ClientID", lClientID);
                    // The output parameter must be added and marked Output before ExecuteNonQuery,
                    // so the procedure's value can be read back from the parameter collection
                    // afterwards.
                    cm.Parameters.Add("@MMUStatus", NpgsqlDbType.Varchar, 10);
                    cm.Parameters["@MMUStatus"].Direction = ParameterDirection.Output;
                    cm.ExecuteNonQuery();
                    sStatus = cm.Parameters["@MMUStatus"].Value.ToString();
                }

                // Close is followed by Dispose at the end of the using block, and calling both on
                // a connection is harmless.
                cn.Close();
            }
            return sStatus;
        }
        /// <summary>
        /// Loads every audit row for the client, then copies each entity field by field into a
        /// cMMUTestTimeAudit. A client with no rows yields an empty list, not null.
        /// </summary>
        public List<cMMUTestTimeAudit> GetMMUTestTimeAudits(long lClientID)
        {
            List<cMMUTestTimeAudit> lTimeAudits = new List<cMMUTestTimeAudit>();
         
                using (PlusJurDB ctx = new PlusJurDB(this.GetConnectionStringAs(false)))
                {
                    List<PlusMMUTestTimeAudit> llsTimeAudits = new List<PlusMMUTestTimeAudit>();
                    // ToList forces the query to run now, while the context is open. A deferred
                    // query enumerated after the using block would run against a disposed context.
                    llsTimeAudits = (from tta in ctx.LSMMUTestTimeAudits
                                    where tta.ClientID == lClientID
                                    select tta).ToList();
                    foreach (PlusMMUTestTimeAudit lsTimeAudit in llsTimeAudits)
                    {
                        // All 17 fields are copied one to one. A field added to the entity but not
                        // copied here is silently absent from the returned objects.
                        cMMUTestTimeAudit MMUAuditLog = new cMMUTestTimeAudit();
                        MMUAuditLog.MMUTestTimeAuditId = lsTimeAudit.MMUTestTimeAuditId;
                        MMUAuditLog.MMUTestTimeID = lsTimeAudit.MMUTestTimeID;
                        MMUAuditLog.ClientID = lsTimeAudit.ClientID;
                        MMUAuditLog.StartTime = lsTimeAudit.StartTime;
                        MMUAuditLog.EndTime = lsTimeAudit.EndTime;
                        MMUAuditLog.Window = lsTimeAudit.Window;
                        MMUAuditLog.Days = lsTimeAudit.Days;
                        MMUAuditLog.NoPrompt = lsTimeAudit.NoPrompt;
                        MMUAuditLog.Active = lsTimeAudit.Active;
                        MMUAuditLog.AddBy = lsTimeAudit.AddBy;
                        MMUAuditLog.AddDT = lsTimeAudit.AddDT;
                        MMUAuditLog.ModBy = lsTimeAudit.ModBy;
                        MMUAuditLog.ModDT = lsTimeAudit.ModDT;
                        MMUAuditLog.IsRandom = lsTimeAudit.IsRandom;
                        MMUAuditLog.SystemUser = lsTimeAudit.SystemUser;
                        MMUAuditLog.PCName = lsTimeAudit.PCName;
                        MMUAuditLog.AuditDT = lsTimeAudit.AuditDT;
                        lTimeAudits.Add(MMUAuditLog);
                    }
                }
            return lTimeAudits;
        }

        /// <summary>
        /// Reads the procedure's result set row by row into cMMUInstallDR objects, keeping the
        /// order the procedure returns them in.
        /// </summary>
        public List<cMMUInstallDR> GetMMUInstallHistoryByClientID(Int64 iClientID)
        {
            List<cMMUInstallDR> lMMUInstallHist = new List<cMMUInstallDR>();

            using (NpgsqlConnection cn = GetConnectionBase())
            {
                using (NpgsqlCommand cm = new NpgsqlCommand())
                {
                    cm.CommandType = CommandType.StoredProcedure;
                    cm.CommandText = "usp_MMUInstallHistoryByClientID_Get";
                    cm.Connection = cn;

                    cm.Parameters.AddWithValue("@ClientID", iClientID);
                    // CloseConnection makes disposing the reader also close the connection, so the
                    // later cn.Close has nothing left to do.
                    using (NpgsqlDataReader dr = cm.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (dr != null)
                        {
                            while (dr.Read())
                            {
                                cMMUInstallDR DR = new cMMUInstallDR();
                                // Each column is looked up by name with GetOrdinal, which throws
                                // if the procedure stops returning that column. Int columns pass
                                // -1 as the second argument to cNull.ToSysInt32, while the date,
                                // long, string and boolean conversions are called without one.
                                DR.MMUInstallID = cNull.ToSysInt32(dr.GetValue(dr.GetOrdinal("MMUInstallID")), -1);
                                DR.AddBy = cNull.ToSysInt32(dr.GetValue(dr.GetOrdinal("AddBy")), -1);
                                DR.AddDT = cNull.ToSysDateTime(dr.GetValue(dr.GetOrdinal("AddDT")));
                                DR.Clientid = cNull.ToSysInt64(dr.GetValue(dr.GetOrdinal("Clientid")));
                                DR.InstDate = cNull.ToSysDateTime(dr.GetValue(dr.GetOrdinal("InstDate")));
                                DR.ModBy = cNull.ToSysInt32(dr.GetValue(dr.GetOrdinal("ModBy")), -1);
                                DR.ModDt = cNull.ToSysDateTime(dr.GetValue(dr.GetOrdinal("ModDt")));
                                DR.NextSvcDT = cNull.ToSysDateTime(dr.GetValue(dr.GetOrdinal("NextSvcDT")));
                                DR.RemDate = cNull.ToSysDateTime(dr.GetValue(dr.GetOrdinal("RemDate")));
                                DR.UnitID = cNull.ToSysInt32(dr.GetValue(dr.GetOrdinal("UnitID")), -1);
                                DR.UnitTypeID = cNull.ToSysInt32(dr.GetValue(dr.GetOrdinal("UnitTypeID")), -1);
                                DR.UnitTypeDescription = cNull.ToSysString(dr.GetValue(dr.GetOrdinal("UnitTypeDescription")));
                                DR.Serial = cNull.ToSysString(dr.GetValue(dr.GetOrdinal("Serial")));
                                DR.IsSampleHead = cNull.ToSysBoolean(dr.GetValue(dr.GetOrdinal("IsSampleHead")));
                                DR.RevIDInfo = cNull.ToSysString(dr.GetValue(dr.GetOrdinal("RevIDInfo")));

                                lMMUInstallHist.Add(DR);
                            }
                        }
                        dr.Close();
                    }
                }
                cn.Close();
            }
            return lMMUInstallHist;
        }
    }
}
