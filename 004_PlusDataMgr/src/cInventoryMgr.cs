using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.SqlClient;
using System.Data;
using PlusCommon;

namespace PlusDataMgr
{
    /// <summary>
    /// Creates, fills and cancels inventory order requests, and works out which unit types an
    /// install needs.
    /// </summary>
    public class cInventoryMgr : cDataMgrBase
    {
        public cInventoryMgr(cConfigInfo oConfigInfo,
                              string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        #region InventoryRequest

        /// <summary>
        /// Returns the new request ID, which must be the first column of the first row the
        /// procedure returns.
        /// </summary>
        public int CreateInventoryRequest(int iLocationID, int invRequestStatusID, string spInstuction, int iWebUserID, 
                                        bool isPurchase, long? lClientID)
        {
            int invRequestID = 0;

            using (SqlConnection oConn = GetConnectionBase())
            {
                using (SqlCommand sqlComm = oConn.CreateCommand())
                {
                    try
                    {
                        sqlComm.CommandType = CommandType.StoredProcedure;
                        sqlComm.CommandText = "usp_InventoryRequest_Create";

                        List<SqlParameter> parameters = new List<SqlParameter>();

                        parameters.Add(new SqlParameter("@LocationID", iLocationID));
                        parameters.Add(new SqlParameter("@InvRequestStatus", invRequestStatusID));
                        parameters.Add(new SqlParameter("@SpecialInstruction", spInstuction));
                        parameters.Add(new SqlParameter("@WebUserID", iWebUserID));
                        // The flag is sent as the integers 1 or 0 rather than as a boolean.
                        parameters.Add(new SqlParameter("@IsPurchase", isPurchase ? 1 : 0)); 
                        // When lClientID is null the parameter value is null rather than
                        // DBNull.Value, and SqlClient then treats it as not supplied, so the
                        // procedure's default for @ClientID applies.
                        parameters.Add(new SqlParameter("@ClientID", lClientID));

                        if (parameters != null)
                        {
                            sqlComm.Parameters.AddRange(parameters.ToArray());
                        }

                        // The cast throws if the procedure returns no row or a null.
                        invRequestID = (int)sqlComm.ExecuteScalar();
                    }
                    catch (Exception ex)
                    {
                        if (sqlComm != null)
                            sqlComm.Connection.Close();
                        // Errors are rethrown as a plain Exception carrying only the message text,
                        // so the inner exception and its stack are lost.
                        throw new Exception("Error creating inventory request record." + ex.Message);
                    }
                }
            }

            return invRequestID;
        }

        /// <summary>
        /// Returns true only after the procedure ran without error; failures throw instead of
        /// returning false.
        /// </summary>
        public bool CancelInventoryRequestByClientID(long lClientID, int iJurID, long lVehicleID = 0)
        {
            bool result = false;
            using (SqlConnection oConn = GetConnectionBase())
            {
                using (SqlCommand sqlComm = oConn.CreateCommand())
                {
                    try
                    {
                        sqlComm.CommandType = CommandType.StoredProcedure;
                        sqlComm.CommandText = "usp_InventoryRequest_Cancel_ByClientID";
                        sqlComm.Parameters.AddWithValue("@ClientID", lClientID);
                        sqlComm.Parameters.AddWithValue("@JurID", iJurID);
                        // A vehicle ID of 0 is sent as given; what 0 means is decided by the
                        // procedure.
                        sqlComm.Parameters.AddWithValue("@VehicleID", lVehicleID);
                        sqlComm.ExecuteNonQuery();
                        result = true;

                    }
                    catch (Exception ex)
                    {
                        if (sqlComm != null)
                            sqlComm.Connection.Close();
                        throw new Exception("Error getting cancelling client's order for clientID " + lClientID.ToString() + ". " + ex.Message);
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Returns one unit type ID per row, duplicates kept; a null ID becomes -1.
        /// </summary>
        public List<int> GetUnitTypesToOrderForInstall(DateTime aptStartDate, long lClientID, int iLocationID, int iServiceID)
        {
            List<int> iUnitTypes = new List<int>();

            using (SqlConnection oConn = GetConnectionBase())
            {
                using (SqlCommand sqlComm = oConn.CreateCommand())
                {
                    try
                    {
                        sqlComm.CommandType = CommandType.StoredProcedure;
                        sqlComm.CommandText = "usp_InventoryRequest_GetUnitTypesForInstall";

                        List<SqlParameter> parameters = new List<SqlParameter>();

                        parameters.Add(new SqlParameter("@AptDate", aptStartDate));
                        parameters.Add(new SqlParameter("@ClientID", lClientID));
                        parameters.Add(new SqlParameter("@LocationID", iLocationID));
                        parameters.Add(new SqlParameter("@ServiceID", iServiceID));

                        if (parameters != null)
                        {
                            sqlComm.Parameters.AddRange(parameters.ToArray());
                        }

                        using (SqlDataReader oDataReader = sqlComm.ExecuteReader(CommandBehavior.CloseConnection))
                        {
                            if (oDataReader != null)
                            {
                                while (oDataReader.Read())
                                {
                                    int iUnitTypeID = cNull.ToSysInt32(oDataReader.GetSqlValue(oDataReader.GetOrdinal("UnitTypeID")), -1);
                                    iUnitTypes.Add(iUnitTypeID);
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        if (sqlComm != null)
                            sqlComm.Connection.Close();
                        throw new Exception("Error getting unit types to order for installation." + ex.Message);
                    }
                }
            }
            return iUnitTypes;
        }

        /// <summary>
        /// The table must have columns with exactly these six names, as the mappings match by name;
        /// columns not mapped are not copied.
        /// </summary>
        public void BulkInsertToInventoryRequestDetail(DataTable dt)
        {
            using (SqlConnection sqlConn = GetConnectionBase())
            {
                using (SqlBulkCopy oBulk = new SqlBulkCopy(sqlConn))
                {
                    oBulk.DestinationTableName = "InventoryRequestDetail";
                    oBulk.ColumnMappings.Add("InventoryRequestId", "InventoryRequestId");
                    oBulk.ColumnMappings.Add("UnitTypeId", "UnitTypeId");
                    oBulk.ColumnMappings.Add("NBUnitTypeId", "NBUnitTypeId");
                    oBulk.ColumnMappings.Add("Description", "Description");
                    oBulk.ColumnMappings.Add("QuantityRequested", "QuantityRequested");
                    oBulk.ColumnMappings.Add("OverOrdered", "OverOrdered");

                    // WriteToServer sends all rows without an explicit transaction, so rows
                    // already sent before a failure may remain in the table.
                    oBulk.WriteToServer(dt);
                }
                sqlConn.Close();
            }
        }

        #endregion
    }
}
