/*
 * Stores and reads the cards a client keeps on file for recurring billing, plus a few related
 * lookups on the base connection. Save sends a card to Insert or Update depending on its ID.
 * GetClientCards and GetRecurringPaymentCard turn each result row into a card object through the
 * shared MapToDataTransfer. GetClientActiveOnFileCards builds on GetClientCards and narrows the
 * result to two status values with a short display label. The class also queues a client fee with
 * InsertIntoUnInvoiced and reads per-location default monitoring days, falling back to 30 when no
 * row comes back.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Npgsql;
using NpgsqlTypes;
using PlusCommon;
using PlusDataTransfer;
using System.Linq;
using System.Text;

namespace PlusDataMgr
{
    /// <summary>
    /// Summary description for cRecurringPaymentCardMgr
    /// </summary>
    public class cRecurringPaymentCardMgr : cDataMgrBase
    {
        public cRecurringPaymentCardMgr(PlusCommon.cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur){}

        /// <summary>
        /// An ID of exactly 0 means the card has no row yet, so it is inserted and the new ID is
        /// returned. Any other ID, negative ones included, is treated as an existing row, updated,
        /// and returned unchanged. The new ID is only returned, never written onto the object, so
        /// saving the same object again without setting RecurringPaymentCardID inserts a second
        /// card. Example: a card with ID 0 goes to Insert, which returns, say, 17; after the caller
        /// sets the ID to 17, the next Save goes to Update and returns 17.
        /// </summary>
        public Int32 Save(cRecurringPaymentCardObj oRecurringPaymentCard)
        {
            Int32 retVal = 0;

            if (oRecurringPaymentCard.RecurringPaymentCardID == 0)
            {
                //Add Transaction
                retVal = Insert(oRecurringPaymentCard);
            }
            else
            {
                //Update Transaction
                retVal  = Update(oRecurringPaymentCard);
            }

            return retVal;

        }

        /// <summary>
        /// Inserts a new card row and returns the procedure's first result value as the new ID.
        /// Convert.ToInt32 turns a null scalar into 0, while a DBNull result throws
        /// InvalidCastException.
        /// </summary>
        private Int32 Insert(cRecurringPaymentCardObj oRecurringPaymentCard)
        {
            Int32 retVal = 0;

            using (NpgsqlConnection sqlCon = GetConnectionBase())
            {
                
                using (NpgsqlCommand sqlCmd = sqlCon.CreateCommand())
                {
                    sqlCmd.CommandType = CommandType.StoredProcedure;
                        
                    sqlCmd.CommandText = "usp_RecurringPaymentCard_Insert";
                    sqlCmd.Parameters.Clear();
                    // These parameter names have no '@' prefix. Npgsql passes stored procedure
                    // parameters by name, so each name must still match the procedure's parameter.
                    sqlCmd.Parameters.AddWithValue("ClientID", oRecurringPaymentCard.ClientID);
                    sqlCmd.Parameters.AddWithValue("LocationID", oRecurringPaymentCard.LocationID);
                    sqlCmd.Parameters.AddWithValue("GateID", oRecurringPaymentCard.GateID);
                    sqlCmd.Parameters.AddWithValue("CardType", oRecurringPaymentCard.CardType);
                    sqlCmd.Parameters.AddWithValue("CCLastFour", oRecurringPaymentCard.CCLastFour);
                    sqlCmd.Parameters.AddWithValue("SwipeTime", oRecurringPaymentCard.SwipeTime);
                    sqlCmd.Parameters.AddWithValue("GARNORENApplicationID", oRecurringPaymentCard.GARNORENApplicationID);
                    sqlCmd.Parameters.AddWithValue("BillingDays", oRecurringPaymentCard.BillingDays);
                    sqlCmd.Parameters.AddWithValue("BillingBufferDays", oRecurringPaymentCard.BillingBufferDays);
                    // Insert sends AddBy and Update sends ModBy, so the caller must fill the field
                    // that matches the path Save will take.
                    sqlCmd.Parameters.AddWithValue("AddBy", oRecurringPaymentCard.AddBy);
                    // A card never charged sends its null date as DBNull; string properties are
                    // passed through AddWithValue without conversion.
                    sqlCmd.Parameters.AddWithValue("LastChargedDate", cNull.ToDB(oRecurringPaymentCard.LastChargedDate));
                    sqlCmd.Parameters.AddWithValue("CreditCardStatusId", oRecurringPaymentCard.CreditCardStatusId);


                    retVal = Convert.ToInt32(sqlCmd.ExecuteScalar());

                    sqlCmd.Dispose();
                }
                if (sqlCon.State == ConnectionState.Open)
                {
                    sqlCon.Close();
                }
                sqlCon.Dispose();

            }
            return retVal;
        }

        /// <summary>
        /// Sends every field of the card to the update procedure, keyed by RecurringPaymentCardID,
        /// not just the fields that changed. The starting -1 is replaced on every normal return.
        /// </summary>
        private Int32 Update(cRecurringPaymentCardObj oRecurringPaymentCard)
        {
            Int32 retVal = -1;

            using (NpgsqlConnection sqlCon = GetConnectionBase())
            {
                using (NpgsqlCommand sqlCmd = sqlCon.CreateCommand())
                {
                    sqlCmd.CommandType = CommandType.StoredProcedure;
                    sqlCmd.CommandText = "usp_RecurringPaymentCard_Update";
                    sqlCmd.Parameters.Clear();

                    sqlCmd.Parameters.AddWithValue("@RecurringPaymentCardID", oRecurringPaymentCard.RecurringPaymentCardID);
                    sqlCmd.Parameters.AddWithValue("@ClientID", oRecurringPaymentCard.ClientID);
                    sqlCmd.Parameters.AddWithValue("@LocationID", oRecurringPaymentCard.LocationID);
                    sqlCmd.Parameters.AddWithValue("@GateID", oRecurringPaymentCard.GateID);
                    sqlCmd.Parameters.AddWithValue("@CardType", oRecurringPaymentCard.CardType);
                    sqlCmd.Parameters.AddWithValue("@CCLastFour", oRecurringPaymentCard.CCLastFour);
                    sqlCmd.Parameters.AddWithValue("@SwipeTime", oRecurringPaymentCard.SwipeTime);
                    sqlCmd.Parameters.AddWithValue("@GARNORENApplicationID", oRecurringPaymentCard.GARNORENApplicationID);
                    sqlCmd.Parameters.AddWithValue("@BillingDays", oRecurringPaymentCard.BillingDays);
                    sqlCmd.Parameters.AddWithValue("@BillingBufferDays", oRecurringPaymentCard.BillingBufferDays);
                    sqlCmd.Parameters.AddWithValue("@ModBy", oRecurringPaymentCard.ModBy);
                    sqlCmd.Parameters.AddWithValue("@LastChargedDate", cNull.ToDB(oRecurringPaymentCard.LastChargedDate));
                    sqlCmd.Parameters.AddWithValue("@CreditCardStatusId", oRecurringPaymentCard.CreditCardStatusId);

                    sqlCmd.ExecuteNonQuery();
                    // The returned ID comes from the object, not from the database, and the
                    // affected-row count is not read. An ID that matches no row is therefore still
                    // returned as if it had been saved.
                    retVal = oRecurringPaymentCard.RecurringPaymentCardID;

                    sqlCmd.Dispose();
                }

                if (sqlCon.State == ConnectionState.Open)
                {
                    sqlCon.Close();
                }
                sqlCon.Dispose();
            }


            return retVal;
        }

        /// <summary>
        /// Returns every card row for the client, in the order the procedure gives them, each
        /// mapped by MapToDataTransfer. A client with no cards gets an empty list.
        /// </summary>
        public List<cRecurringPaymentCardObj> GetClientCards(Int64 lClientID)
        {
            List<cRecurringPaymentCardObj> oReturn = new List<cRecurringPaymentCardObj>();

            using (NpgsqlConnection sqlCon = GetConnectionBase())
            {
                using (NpgsqlCommand sqlCmd = sqlCon.CreateCommand())
                {
                    sqlCmd.CommandText = "usp_RecurringPaymentCard_GetByClientID";
                    sqlCmd.CommandType = CommandType.StoredProcedure;
                    sqlCmd.Parameters.Clear();
                    sqlCmd.Parameters.AddWithValue("@ClientID", lClientID);

                    using (NpgsqlDataReader oDataReader = sqlCmd.ExecuteReader())
                    {
                        while (oDataReader.Read())
                        {
                            cRecurringPaymentCardObj oCard = MapToDataTransfer(oDataReader);
                            oReturn.Add(oCard);
                        }
                        oDataReader.Close();
                    }
                }


                if (sqlCon.State == ConnectionState.Open)
                {
                    sqlCon.Close();
                }
                sqlCon.Dispose();
            }
            return oReturn;
        }

        /// <summary>
        /// Works in memory on the result of GetClientCards, so all of the client's cards are loaded
        /// before the status filter runs.
        /// </summary>
        public List<cRecurringPaymentCardObj> GetClientActiveOnFileCards(Int64 lClientID)
        {
            // After the status filter, each card is rebuilt with only RecurringPaymentCardID and
            // Description set, and every other field left at its default. These objects suit a
            // picker list, but passing one to Save or UpdateStatus would send those defaults to
            // the update procedure. Example: CardType "Visa" and CCLastFour "4242" give the
            // Description "Visa ending in 4242".
            List<cRecurringPaymentCardObj> oReturn = GetClientCards(lClientID);

            // filter statuses 
            // -- 1  active, auto_bill
            // -- 5  active, manual_bill

             oReturn = oReturn.Where(c => c.CreditCardStatusId == 1 || c.CreditCardStatusId == 5)
                            .Select(c => new cRecurringPaymentCardObj()
                {
                    RecurringPaymentCardID = c.RecurringPaymentCardID,
                    Description =  c.CardType + " ending in " + c.CCLastFour
                }).ToList();

            return oReturn;
        }

        /// <summary>
        /// Copies one reader row into a new card object, looking each column up by name. A NULL
        /// column leaves its property at the default, and a column missing from the result set
        /// makes GetOrdinal throw IndexOutOfRangeException. Each typed getter must match the
        /// column's database type. For example, if the procedure returned RecurringPaymentCardID as
        /// bigint, GetInt32 would throw InvalidCastException.
        /// </summary>
        private cRecurringPaymentCardObj MapToDataTransfer(NpgsqlDataReader oDataReader)
        {
            cRecurringPaymentCardObj oReturn = new cRecurringPaymentCardObj();

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("RecurringPaymentCardID"))) oReturn.RecurringPaymentCardID = oDataReader.GetInt32(oDataReader.GetOrdinal("RecurringPaymentCardID"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("ClientID"))) oReturn.ClientID = oDataReader.GetInt64(oDataReader.GetOrdinal("ClientID"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("LocationID"))) oReturn.LocationID = oDataReader.GetInt32(oDataReader.GetOrdinal("LocationID"));
            // GateID is read as text, unlike the numeric LocationID beside it.
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("GateID"))) oReturn.GateID = oDataReader.GetString(oDataReader.GetOrdinal("GateID"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("CardType"))) oReturn.CardType = oDataReader.GetString(oDataReader.GetOrdinal("CardType"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("CCLastFour"))) oReturn.CCLastFour = oDataReader.GetString(oDataReader.GetOrdinal("CCLastFour"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("SwipeTime"))) oReturn.SwipeTime = oDataReader.GetDateTime(oDataReader.GetOrdinal("SwipeTime"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("GARNORENApplicationID"))) oReturn.GARNORENApplicationID = oDataReader.GetInt32(oDataReader.GetOrdinal("GARNORENApplicationID"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("BillingDays"))) oReturn.BillingDays = oDataReader.GetInt32(oDataReader.GetOrdinal("BillingDays"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("BillingBufferDays"))) oReturn.BillingBufferDays = oDataReader.GetInt32(oDataReader.GetOrdinal("BillingBufferDays"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("AddDT"))) oReturn.AddDT = oDataReader.GetDateTime(oDataReader.GetOrdinal("AddDT"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("AddBy"))) oReturn.AddBy = oDataReader.GetInt32(oDataReader.GetOrdinal("AddBy"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("ModDT"))) oReturn.ModDT = oDataReader.GetDateTime(oDataReader.GetOrdinal("ModDT"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("ModBy"))) oReturn.ModBy = oDataReader.GetInt32(oDataReader.GetOrdinal("ModBy"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("LastChargedDate"))) oReturn.LastChargedDate = oDataReader.GetDateTime(oDataReader.GetOrdinal("LastChargedDate"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("CreditCardStatusId"))) oReturn.CreditCardStatusId = oDataReader.GetInt32(oDataReader.GetOrdinal("CreditCardStatusId"));

            return oReturn;
        }

        /// <summary>
        /// Looks up one card by ID. If several rows come back, the loop keeps the last one. With no
        /// row, the freshly constructed object is returned as is, so the caller can spot a miss
        /// only by checking its fields.
        /// </summary>
        public cRecurringPaymentCardObj GetRecurringPaymentCard(Int32 iRecurringPaymentCardID)
        {
            cRecurringPaymentCardObj oReturn = new cRecurringPaymentCardObj();

            using (NpgsqlConnection sqlCon = GetConnectionBase())
            {
                using (NpgsqlCommand sqlCmd = sqlCon.CreateCommand())
                {
                    sqlCmd.CommandText = "usp_RecurringPaymentCard_Get";
                    sqlCmd.CommandType = CommandType.StoredProcedure;
                    sqlCmd.Parameters.Clear();
                    sqlCmd.Parameters.AddWithValue("@RecurringPaymentCardID", iRecurringPaymentCardID);

                    using (NpgsqlDataReader oDataReader = sqlCmd.ExecuteReader())
                    {
                        while (oDataReader.Read())
                        {
                            oReturn = MapToDataTransfer(oDataReader);
                        }
                        oDataReader.Close();
                    }
                }

                if (sqlCon.State == ConnectionState.Open)
                {
                    sqlCon.Close();
                }
                sqlCon.Dispose();
            }
            return oReturn;
        }

        public void InsertIntoUnInvoiced(Int64 lClientID, Int64 lVehicleID, Int32 iFeeID, Boolean bBillSeparately, Int32 iWebUserID)
        {
            using (NpgsqlConnection sqlCon = GetConnectionBase())
            {
                using (NpgsqlCommand sqlCmd = sqlCon.CreateCommand())
                {
                    sqlCmd.CommandText = "usp_UnInvoicedInsert_Client";
                    sqlCmd.CommandType = CommandType.StoredProcedure;

                    sqlCmd.Parameters.Clear();

                    // Each parameter is declared with an explicit Npgsql type (Bigint, Integer,
                    // Boolean) instead of letting AddWithValue infer it. The values therefore
                    // reach the procedure with exactly these database types.
                    sqlCmd.Parameters.Add("@ClientID", NpgsqlDbType.Bigint);
                    sqlCmd.Parameters["@ClientID"].Direction = ParameterDirection.Input;
                    sqlCmd.Parameters["@ClientID"].Value = cNull.ToDB(lClientID);

                    sqlCmd.Parameters.Add("@VehicleID", NpgsqlDbType.Bigint);
                    sqlCmd.Parameters["@VehicleID"].Direction = ParameterDirection.Input;
                    sqlCmd.Parameters["@VehicleID"].Value = cNull.ToDB(lVehicleID);

                    sqlCmd.Parameters.Add("@FeeID", NpgsqlDbType.Integer);
                    sqlCmd.Parameters["@FeeID"].Direction = ParameterDirection.Input;
                    sqlCmd.Parameters["@FeeID"].Value = cNull.ToDB(iFeeID);

                    sqlCmd.Parameters.Add("@BillSeparately", NpgsqlDbType.Boolean);
                    sqlCmd.Parameters["@BillSeparately"].Direction = ParameterDirection.Input;
                    sqlCmd.Parameters["@BillSeparately"].Value = cNull.ToDB(bBillSeparately);

                    sqlCmd.Parameters.Add("@AddBy", NpgsqlDbType.Integer);
                    sqlCmd.Parameters["@AddBy"].Direction = ParameterDirection.Input;
                    sqlCmd.Parameters["@AddBy"].Value = cNull.ToDB(iWebUserID);

                    sqlCmd.ExecuteNonQuery();
                }

                if (sqlCon.State == ConnectionState.Open)
                {
                    sqlCon.Close();
                }
                sqlCon.Dispose();
            }
        }

        /// <summary>
        /// Returns 30 when the procedure gives no row. When rows come back, the last one read wins.
        /// A NULL DefaultMonitorDays is passed to cNull.ToSysInt32 with -1 as the fallback, not 30.
        /// Example: no row gives 30, and a row holding 45 gives 45.
        /// </summary>
        public int GetLocationDefaultMonitoringDays(int iLocationID)
        {
            //Default value
            int iReturn = 30;
            using (NpgsqlConnection con = GetConnectionBase())
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_LocationDefaultMonitorDays_Get";
                    cmd.Connection = con;
                    cmd.Parameters.Add("@LocationID", NpgsqlDbType.Integer);
                    cmd.Parameters["@LocationID"].Direction = ParameterDirection.Input;
                    cmd.Parameters["@LocationID"].Value = PlusCommon.cNull.ToSysInt32(iLocationID, -1);
                    // CommandBehavior.CloseConnection makes disposing the reader close the
                    // connection as well. The later con.Close therefore runs on a connection that
                    // is already closed.
                    using (NpgsqlDataReader rdr = cmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (rdr != null)
                        {
                            while (rdr.Read())
                            {

                                iReturn = PlusCommon.cNull.ToSysInt32(rdr.GetValue(rdr.GetOrdinal("DefaultMonitorDays")), -1);
                            }

                        }
                        rdr.Close();
                    }
                }
                con.Close();

            }

            return iReturn;
        }

        /// <summary>
        /// Same lookup as GetLocationDefaultMonitoringDays, but with its own procedure and the
        /// PAMDefaultMonitorDays column. It returns 30 when no row comes back, otherwise the last
        /// row's converted value, with -1 as the fallback for NULL.
        /// </summary>
        public int PAM_GetLocationDefaultMonitoringDays(int iLocationID)
        {
            int iReturn = 30;
            using (NpgsqlConnection con = GetConnectionBase())
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_LocationPAMDefaultMonitorDays_Get";
                    cmd.Connection = con;
                    cmd.Parameters.Add("@LocationID", NpgsqlDbType.Integer);
                    cmd.Parameters["@LocationID"].Direction = ParameterDirection.Input;
                    cmd.Parameters["@LocationID"].Value = PlusCommon.cNull.ToSysInt32(iLocationID, -1);
                    using (NpgsqlDataReader rdr = cmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (rdr != null)
                        {
                            while (rdr.Read())
                            {

                                iReturn = PlusCommon.cNull.ToSysInt32((rdr.GetValue(rdr.GetOrdinal("PAMDefaultMonitorDays"))), -1);
                            }

                        }
                        rdr.Close();
                    }
                }
                con.Close();

            }

            return iReturn;
        }


        /// <summary>
        /// Changes a card's status by running the full Update, so every field of oRecurringCard is
        /// sent, not just CreditCardStatusId. A caller should load the card with
        /// GetRecurringPaymentCard and then change it, because any field left at its default is
        /// sent too. The ID that Update returns is discarded.
        /// </summary>
        public void UpdateStatus(cRecurringPaymentCardObj oRecurringCard)
        {
            this.Update(oRecurringCard);
        }
    }
}
