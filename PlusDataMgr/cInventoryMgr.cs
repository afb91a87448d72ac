/*
 * Creates and cancels inventory requests, asks which unit types an install appointment needs, and
 * bulk-copies request detail rows into InventoryRequestDetail, whose rows reference a request
 * through InventoryRequestId. Each method uses its own connection from GetConnectionBase and
 * shares no state with the others. The three procedure-based methods catch any failure, close the
 * connection and throw a new Exception whose message is a fixed text joined to the original
 * message. The bulk copy lets its exceptions pass unchanged.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Npgsql;
using System.Data;
using PlusCommon;

namespace PlusDataMgr
{
    public class cInventoryMgr : cDataMgrBase
    {
        public cInventoryMgr(cConfigInfo oConfigInfo,
                              string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        #region InventoryRequest

        /// <summary>
        /// Returns the new request's ID as the scalar the procedure yields; any failure surfaces as
        /// a wrapped Exception rather than as a 0 result.
        /// </summary>
        public int CreateInventoryRequest(int iLocationID, int invRequestStatusID, string spInstuction, int iWebUserID, 
                                        bool isPurchase, long? lClientID)
        {
            int invRequestID = 0;

            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand sqlComm = oConn.CreateCommand())
                {
                    try
                    {
                        sqlComm.CommandType = CommandType.StoredProcedure;
                        sqlComm.CommandText = "usp_InventoryRequest_Create";

                        List<NpgsqlParameter> parameters = new List<NpgsqlParameter>();

                        parameters.Add(new NpgsqlParameter("@LocationID", iLocationID));
                        parameters.Add(new NpgsqlParameter("@InvRequestStatus", invRequestStatusID));
                        parameters.Add(new NpgsqlParameter("@SpecialInstruction", spInstuction));
                        parameters.Add(new NpgsqlParameter("@WebUserID", iWebUserID));
                        // The flag goes out as the integer 1 or 0, not as a boolean, so the
                        // procedure's parameter must accept an integer.
                        parameters.Add(new NpgsqlParameter("@IsPurchase", isPurchase ? 1 : 0)); 
                        // When lClientID is null the parameter is sent as DBNull.Value, so the
                        // procedure gets NULL, its default for @ClientID.
                        parameters.Add(new NpgsqlParameter("@ClientID", (object)lClientID ?? DBNull.Value));

                        if (parameters != null)
                        {
                            sqlComm.Parameters.AddRange(parameters.ToArray());
                        }

                        // ExecuteScalar returns the first column of the first row. The cast needs
                        // a non-null int, so a missing row or another numeric type throws and ends
                        // in the catch below.
                        invRequestID = (int)sqlComm.ExecuteScalar();
                    }
                    catch (Exception ex)
                    {
                        // The connection is closed before the wrapped exception is thrown; the
                        // original is not kept as InnerException, only its message.
                        if (sqlComm != null)
                            sqlComm.Connection.Close();
                        // No separator comes before the original message, so a failure with
                        // message X yields "Error creating inventory request record.X".
                        throw new Exception("Error creating inventory request record." + ex.Message);
                    }
                }
            }

            return invRequestID;
        }

        /// <summary>
        /// lVehicleID defaults to 0, which is sent to the procedure as is. The method returns true
        /// once the procedure runs and throws on any failure, so it never returns false.
        /// </summary>
        public bool CancelInventoryRequestByClientID(long lClientID, int iJurID, long lVehicleID = 0)
        {
            bool result = false;
            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand sqlComm = oConn.CreateCommand())
                {
                    try
                    {
                        sqlComm.CommandType = CommandType.StoredProcedure;
                        sqlComm.CommandText = "usp_InventoryRequest_Cancel_ByClientID";
                        sqlComm.Parameters.AddWithValue("@ClientID", lClientID);
                        sqlComm.Parameters.AddWithValue("@JurID", iJurID);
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
        /// Returns one unit type ID per result row, read by the column name UnitTypeID with -1
        /// passed as the fallback; duplicates and row order are kept as the procedure returns them.
        /// </summary>
        public List<int> GetUnitTypesToOrderForInstall(DateTime aptStartDate, long lClientID, int iLocationID, int iServiceID)
        {
            List<int> iUnitTypes = new List<int>();

            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand sqlComm = oConn.CreateCommand())
                {
                    try
                    {
                        sqlComm.CommandType = CommandType.StoredProcedure;
                        sqlComm.CommandText = "usp_InventoryRequest_GetUnitTypesForInstall";

                        List<NpgsqlParameter> parameters = new List<NpgsqlParameter>();

                        parameters.Add(new NpgsqlParameter("@AptDate", aptStartDate));
                        parameters.Add(new NpgsqlParameter("@ClientID", lClientID));
                        parameters.Add(new NpgsqlParameter("@LocationID", iLocationID));
                        parameters.Add(new NpgsqlParameter("@ServiceID", iServiceID));

                        if (parameters != null)
                        {
                            sqlComm.Parameters.AddRange(parameters.ToArray());
                        }

                        // CloseConnection closes the connection as soon as the reader is disposed
                        // at the end of this block.
                        using (NpgsqlDataReader oDataReader = sqlComm.ExecuteReader(CommandBehavior.CloseConnection))
                        {
                            if (oDataReader != null)
                            {
                                while (oDataReader.Read())
                                {
                                    int iUnitTypeID = cNull.ToSysInt32(oDataReader.GetValue(oDataReader.GetOrdinal("UnitTypeID")), -1);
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
        /// The table must have columns with exactly these six names, as they are read by name;
        /// other columns are not copied.
        /// </summary>
        public void BulkInsertToInventoryRequestDetail(DataTable dt)
        {
            // Uses PostgreSQL binary COPY: each row's six values are written in the column order
            // of the statement and sent without text conversion, so their .NET types must map to
            // the table's column types.
            using (NpgsqlConnection sqlConn = GetConnectionBase())
            {
                // The table and column names are unquoted, so PostgreSQL folds them to lower case;
                // InventoryRequestDetail resolves to inventoryrequestdetail.
                using (NpgsqlBinaryImporter oBulk = sqlConn.BeginBinaryImport("COPY InventoryRequestDetail (InventoryRequestId, UnitTypeId, NBUnitTypeId, Description, QuantityRequested, OverOrdered) FROM STDIN (FORMAT BINARY)"))
                {
                    // An empty table writes no rows, and Complete then ends a COPY that inserts
                    // nothing.
                    foreach (DataRow oRow in dt.Rows)
                        oBulk.WriteRow(oRow["InventoryRequestId"], oRow["UnitTypeId"], oRow["NBUnitTypeId"],
                            oRow["Description"], oRow["QuantityRequested"], oRow["OverOrdered"]);

                    // COPY is one statement: a failure leaves none of the rows in the table.
                    oBulk.Complete();
                }
                sqlConn.Close();
            }
        }

        #endregion
    }
}
