/*
 * Records the install of a unit on a vehicle through a stored procedure that returns the new
 * install ID in an output parameter. It also asks another procedure whether a client has any
 * earlier install. The two methods are independent, each using and releasing its own connection
 * from GetConnectionBase.
 */
using System;
using Npgsql;
using NpgsqlTypes;
using System.Data;
using PlusCommon;

namespace PlusDataMgr
{
    public class cInstallMgr : cDataMgrBase
    {
        public cInstallMgr(cConfigInfo oConfigInfo,
                             string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }
        
        #region Install 
        /// <summary>
        /// Each parameter is declared with an explicit type rather than an inferred one: both dates
        /// as Timestamp, the vehicle ID as Bigint, and iAddBy and the unit ID as Integer.
        /// </summary>
        public int InsertInstallChange(int iAddBy,
                                             DateTime dtNextSvc,
                                             DateTime dtInstall,
                                             long lVehicleID,
                                             int iUnitID)
        {
            int iInstallID = 0;
            using (NpgsqlConnection sqlConn = GetConnectionBase())
            {
                using (NpgsqlCommand sqlComm = new NpgsqlCommand())
                {
                    sqlComm.CommandType = System.Data.CommandType.StoredProcedure;
                    sqlComm.CommandText = "usp_Install_insert";
                    sqlComm.Connection = sqlConn;
                    // @installID is declared Output and given no value; the procedure fills it,
                    // and it can be read only after ExecuteNonQuery returns.
                    sqlComm.Parameters.Add("@installID", NpgsqlDbType.Integer);
                    sqlComm.Parameters["@installID"].Direction = System.Data.ParameterDirection.Output;
                    sqlComm.Parameters.Add("@addby", NpgsqlDbType.Integer);
                    sqlComm.Parameters["@addby"].Direction = System.Data.ParameterDirection.Input;
                    sqlComm.Parameters["@addby"].Value = iAddBy;
                    sqlComm.Parameters.Add("@NextSvcDT", NpgsqlDbType.Timestamp);
                    sqlComm.Parameters["@NextSvcDT"].Direction = System.Data.ParameterDirection.Input;
                    sqlComm.Parameters["@NextSvcDT"].Value = dtNextSvc;
                    sqlComm.Parameters.Add("@InstDT", NpgsqlDbType.Timestamp);
                    sqlComm.Parameters["@InstDT"].Direction = System.Data.ParameterDirection.Input;
                    sqlComm.Parameters["@InstDT"].Value = dtInstall;
                    sqlComm.Parameters.Add("@VehicleID", NpgsqlDbType.Bigint);
                    sqlComm.Parameters["@VehicleID"].Direction = System.Data.ParameterDirection.Input;
                    sqlComm.Parameters["@VehicleID"].Value = lVehicleID;
                    sqlComm.Parameters.Add("@UnitID", NpgsqlDbType.Integer);
                    sqlComm.Parameters["@UnitID"].Direction = System.Data.ParameterDirection.Input;
                    sqlComm.Parameters["@UnitID"].Value = iUnitID;
                    sqlComm.ExecuteNonQuery();
                    // The cast needs the output to come back as a non-null integer; a DBNull value
                    // would throw InvalidCastException here.
                    iInstallID = (int)sqlComm.Parameters["@installID"].Value;
                }
                sqlConn.Close();
            }
            return iInstallID;
        }

        /// <summary>
        /// Returns false when the procedure yields no row; otherwise the result is the first row's
        /// HasBeenInstalled column, converted by cNull.ToSysBoolean, and any further rows are
        /// ignored.
        /// </summary>
        public bool CheckForPreviousInstalls(long iClientID)
        {
            var HasBeenInstalled = false;
            using (var sqlConn = GetConnectionBase())
            {
                using (var sqlComm = sqlConn.CreateCommand())
                {
                    // create parameters
                    sqlComm.CommandText = "usp_CheckForPreviousInstalls_Get";
                    sqlComm.CommandType = System.Data.CommandType.StoredProcedure;
                    sqlComm.Parameters.Clear();
                    sqlComm.Parameters.AddWithValue("@ClientID", iClientID);

                    using (var SQLReader = sqlComm.ExecuteReader())
                    {
                        if (SQLReader.Read())
                        {
                            // The column is read by name, so the procedure must return one called
                            // HasBeenInstalled or GetOrdinal throws.
                            HasBeenInstalled = cNull.ToSysBoolean(SQLReader.GetValue(SQLReader.GetOrdinal("HasBeenInstalled")));
                        }
                        SQLReader.Close();
                    }
                }

                if (sqlConn.State == System.Data.ConnectionState.Open)
                    sqlConn.Close();
                sqlConn.Dispose();
            }

            return HasBeenInstalled;
        }
        #endregion
    }
}
