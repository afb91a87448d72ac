/*
 * Manages cross-reference rows that link a web user to a client and a region. Rows are read
 * through the PlusBaseDB LINQ context and inserted and deleted through stored procedures, and a
 * data reader lists monitor contacts for a region, brand and jurisdiction. Each method opens and
 * disposes its own connection or context, so the methods share no state and need no call order.
 * Reads return an empty list when nothing matches, and writes report true as long as no exception
 * is thrown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using Npgsql;
using PlusDataTransfer;

namespace PlusDataMgr
{
    public class cMonitorXREFMgr : cDataMgrBase
    {
        public cMonitorXREFMgr(PlusCommon.cConfigInfo oConfigInfo, string sConnectionStringJur) 
            : base (oConfigInfo, sConnectionStringJur) 
        {
        }

        /// <summary>
        /// Returns only rows matching both the client ID and the web user ID, copying four fields
        /// of each into a cMonitorXREF.
        /// </summary>
        public List<cMonitorXREF> GetMonitorXREF(Int64? lClientID, Int32 iWebUserID)
        {
            List<cMonitorXREF> lXREF = new List<cMonitorXREF>();
            using (PlusDataMgr.PlusBaseContext.PlusBaseDB ctx = new PlusDataMgr.PlusBaseContext.PlusBaseDB(GetConnectionStringAs(true)))
            {
                List<PlusDataMgr.PlusBaseContext.PlusMonitorXREF> lPlusXREF = new List<PlusBaseContext.PlusMonitorXREF>();
                // ToList runs the query before the context is disposed at the end of the using
                // block.
                lPlusXREF = (from mx in ctx.PlusMonitorXREFs
                             where mx.ClientID == lClientID
                             && mx.WebUserID == iWebUserID
                             select mx).ToList();
                if (lPlusXREF != null)
                {
                    foreach (PlusDataMgr.PlusBaseContext.PlusMonitorXREF lp in lPlusXREF)
                    {
                        cMonitorXREF mXREF = new cMonitorXREF();
                        mXREF.ClientID = lp.ClientID;
                        mXREF.MonitorXREFID = lp.MonitorXREFID;
                        mXREF.RegionID = lp.RegionID;
                        mXREF.WebUserID = lp.WebUserID;
                        lXREF.Add(mXREF);
                    }
                }
            }
            return lXREF;
        }
        /// <summary>
        /// Inserts one link through usp_MonitorXREF_Insert. It returns true whenever
        /// ExecuteNonQuery finishes without throwing, whatever row count that call reports.
        /// </summary>
        public bool SaveMonitorXREF(cMonitorXREF oMonitorXREF)
        {
            bool bRet = false;

            using (NpgsqlConnection cn = GetConnectionBase())
            {
                using (NpgsqlCommand cm = new NpgsqlCommand())
                {
                    cm.CommandType = System.Data.CommandType.StoredProcedure;
                    cm.CommandText = "usp_MonitorXREF_Insert";
                    cm.Connection = cn;

                    cm.Parameters.AddWithValue("@WebUserID", oMonitorXREF.WebUserID);
                    cm.Parameters.AddWithValue("@ClientID", oMonitorXREF.ClientID);
                    cm.Parameters.AddWithValue("@RegionID", oMonitorXREF.RegionID);

                    int iRet = cm.ExecuteNonQuery();

                    bRet = true;
                }
            }
            return bRet;
        }
        /// <summary>
        /// Deletes by MonitorXREFID. The result is true whenever the procedure call returns, so an
        /// ID that matches no row still yields true.
        /// </summary>
        public bool Delete(Int32 iMonitorXREFID)
        {
            bool bRet = false;

            using (NpgsqlConnection cn = GetConnectionBase())
            {
                using (NpgsqlCommand cm = new NpgsqlCommand())
                {
                    cm.CommandType = System.Data.CommandType.StoredProcedure;
                    cm.CommandText = "usp_MonitorXREF_Delete";
                    cm.Connection = cn;

                    cm.Parameters.AddWithValue("@MonitorXREFID", iMonitorXREFID);

                    cm.ExecuteNonQuery();

                    bRet = true;
                }
            }

            return bRet;
        }


        /// <summary>
        /// Builds grid rows of user contact details and monitor type for the given region, brand
        /// and jurisdiction IDs, in the order the procedure returns them.
        /// </summary>
        public List<cMonitorGridData> GetMonitorListByRegionBrandJur(int iRegionID, int iBrandID, int iJurisdictionID)
        {
            List<cMonitorGridData> lGridData = new List<cMonitorGridData>();

            using (NpgsqlConnection cn = GetConnectionBase())
            {
                using (NpgsqlCommand cm = new NpgsqlCommand())
                {
                    cm.CommandType = System.Data.CommandType.StoredProcedure;
                    cm.CommandText = "usp_Monitor_List_ByRegionBrand";
                    cm.Connection = cn;
                    cm.Parameters.AddWithValue("@RegionID", iRegionID);
                    cm.Parameters.AddWithValue("@BrandID", iBrandID);
                    cm.Parameters.AddWithValue("@JurisdictionID", iJurisdictionID);

                    // CloseConnection ties the connection's lifetime to the reader, which is why
                    // the later close is guarded by a State check.
                    using (NpgsqlDataReader dr = cm.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (dr != null)
                        {
                            while (dr.Read())
                            {
                                cMonitorGridData MD = new cMonitorGridData();
                                // WebUserID is the only column converted with Convert.ToInt32,
                                // which throws on a database NULL. Every other column uses
                                // ToString, which turns NULL into an empty string.
                                MD.WebUserID = Convert.ToInt32(dr["WebUserID"]);
                                MD.UserName = dr["UserName"].ToString();
                                MD.FirstName = dr["FirstName"].ToString();
                                MD.LastName = dr["LastName"].ToString();
                                MD.Address1 = dr["Address1"].ToString();
                                MD.Address2 = dr["Address2"].ToString();
                                MD.City = dr["City"].ToString();
                                MD.State = dr["State"].ToString();
                                MD.EmailAddress = dr["EmailAddress"].ToString();
                                MD.Phone = dr["Phone"].ToString();
                                MD.Fax = dr["Fax"].ToString();
                                // MonitorType is filled from the column named
                                // MonitoryTypeDescription, so the indexer throws if the
                                // procedure's result set lacks that exact name.
                                MD.MonitorType = dr["MonitoryTypeDescription"].ToString();
                                MD.EntityName = dr["EntityName"].ToString();
                                lGridData.Add(MD);
                            }
                        }
                    }
                } 

                // The connection is normally already closed once the reader is disposed, so Close
                // runs only if it is still open.
                if (cn.State == ConnectionState.Open) cn.Close();
                    
            }

            return lGridData;
        }
    }
}
