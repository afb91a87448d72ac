/*
 * Saves a transfer request through one stored procedure that handles both insert and update. The
 * id goes in as an input-output parameter, and the value the procedure leaves there is copied back
 * onto the caller's object. Each field passes through cNull.ToDB before binding, and the audit
 * user is converted to an int.
 */
using System;
using Npgsql;
using NpgsqlTypes;
using System.Data;

using PlusResources;
using PlusDataTransfer;
using PlusCommon;
using PlusDomain;

namespace PlusDataMgr
{
    public class cTransferRequestMgr : cDataMgrBase
    {
        public cTransferRequestMgr(PlusCommon.cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Inserts or updates a transfer request and writes the key back into oItem, so the
        /// caller's object holds the saved id afterwards.
        /// </summary>
        public virtual void SaveTransferRequest(TransferRequestDO oItem, WebUserID iAuditID)
        {
            using (NpgsqlConnection oConnection = this.GetConnectionBase())
            {
                using (NpgsqlCommand oCommand = new NpgsqlCommand())
                {
                    oCommand.CommandType = System.Data.CommandType.StoredProcedure;
                    oCommand.CommandText = "usp_TransferRequest_Save";
                    oCommand.Connection = oConnection;

                    // Parameters are added with explicit NpgsqlDbType values rather than inferred
                    // ones, so each must agree with the procedure's type; ClientID is bigint,
                    // while the location ids are integer.
                    oCommand.Parameters.Add("@TransferRequestID", NpgsqlDbType.Integer);
                    // InputOutput lets the procedure return the new key through the same parameter
                    // used to pass an existing one.
                    oCommand.Parameters["@TransferRequestID"].Direction = ParameterDirection.InputOutput;
                    oCommand.Parameters["@TransferRequestID"].Value = cNull.ToDB(oItem.TransferRequestID);

                    oCommand.Parameters.Add("@ClientID", NpgsqlDbType.Bigint);
                    oCommand.Parameters["@ClientID"].Direction = ParameterDirection.Input;
                    oCommand.Parameters["@ClientID"].Value = cNull.ToDB(oItem.ClientID);

                    oCommand.Parameters.Add("@LocationIDFrom", NpgsqlDbType.Integer);
                    oCommand.Parameters["@LocationIDFrom"].Direction = ParameterDirection.Input;
                    oCommand.Parameters["@LocationIDFrom"].Value = cNull.ToDB(oItem.LocationIDFrom);

                    oCommand.Parameters.Add("@LocationIDTo", NpgsqlDbType.Integer);
                    oCommand.Parameters["@LocationIDTo"].Direction = ParameterDirection.Input;
                    oCommand.Parameters["@LocationIDTo"].Value = cNull.ToDB(oItem.LocationIDTo);

                    oCommand.Parameters.Add("@Closed", NpgsqlDbType.Boolean);
                    oCommand.Parameters["@Closed"].Direction = ParameterDirection.Input;
                    oCommand.Parameters["@Closed"].Value = cNull.ToDB(oItem.Closed);

                    // Timestamp sends ClosedDt as a date and time without time zone.
                    oCommand.Parameters.Add("@ClosedDt", NpgsqlDbType.Timestamp);
                    oCommand.Parameters["@ClosedDt"].Direction = ParameterDirection.Input;
                    oCommand.Parameters["@ClosedDt"].Value = cNull.ToDB(oItem.ClosedDt);

                    // WebUserID must be convertible by Convert.ToInt32, or this throws before the
                    // procedure runs.
                    oCommand.Parameters.AddWithValue("@AuditID", Convert.ToInt32(iAuditID));
                    oCommand.Parameters["@AuditID"].Direction = ParameterDirection.Input;

                    // The return value is ignored. The only result is the id the procedure writes
                    // into @TransferRequestID, which the next step casts to int, so it must come
                    // back as a non-null integer.
                    oCommand.ExecuteNonQuery();

                    // Tricky, but this sets the original primary key!
                    oItem.TransferRequestID = (int)oCommand.Parameters["@TransferRequestID"].Value;
                }
                // If ExecuteNonQuery throws, oItem keeps its old id and only the using block
                // releases the connection.
                oConnection.Close();
            }
        }
    }
}
