/*
 * Reads and updates client portal users, invitation logs and review data by calling named
 * PostgreSQL stored procedures through Npgsql, with one short-lived connection and command per
 * call. Connection strings come from the static fields of the base class, except for the
 * notification call, which builds its connection through SQLHelper from the HyperionDb
 * configuration entry. The reading methods open the connection, stream rows through a reader
 * created with CommandBehavior.CloseConnection and map each row field by field with cNull
 * converters. The other three methods only execute their procedure and return nothing. Calls share
 * no instance state, so they can be made in any order.
 */
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using Npgsql;
using PlusDataTransfer;
using PlusCommon;

namespace PlusDataMgr
{
    public class cClientPortalMgr : cContextDataMgrBase
    {
        public cClientPortalMgr()
        {
        }

        /// <summary>
        /// Returns every portal user row the procedure yields for the client and jurisdiction, and
        /// an empty list, not null, when there are none. ClientID and JurisdictionID are copied
        /// from the arguments rather than read from the row, so a user returned for client 42 and
        /// jurisdiction 3 carries exactly 42 and 3.
        /// </summary>
        public List<cCPUser> GetCPClientsByClientID(long iClientID, int iJurID)
        {
            var arr = new List<cCPUser>();
            using (NpgsqlConnection conn = new NpgsqlConnection(HyperionConnstring))
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_CP_GetUserByClientID";
                    cmd.Connection = conn;
                    cmd.Parameters.AddWithValue("@ClientID", iClientID);
                    cmd.Parameters.AddWithValue("@JurID", iJurID);
                    conn.Open();
                    // CloseConnection makes closing or disposing the reader also close the
                    // connection, so the explicit Close further down has nothing left to close.
                    // The using blocks still dispose everything if a read throws.
                    using (NpgsqlDataReader reader = cmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (reader != null)
                        {
                            while (reader.Read())
                            {
                                cCPUser user = new cCPUser();
                                user.ClientID = iClientID;
                                user.JurisdictionID = iJurID;
                                // Columns are found by name, so the procedure's column order does
                                // not matter, but a renamed or missing column makes GetOrdinal
                                // throw. Integer columns hand -1 to the converter as its fallback
                                // value.
                                user.UserID = cNull.ToSysInt32(reader.GetValue(reader.GetOrdinal("UserID")), -1);
                                user.Email = cNull.ToSysString(reader.GetValue(reader.GetOrdinal("Email")));
                                user.LocationID = cNull.ToSysInt32(reader.GetValue(reader.GetOrdinal("LocationID")), -1); ;
                                user.FirstName = cNull.ToSysString(reader.GetValue(reader.GetOrdinal("FirstName")));
                                user.LastName = cNull.ToSysString(reader.GetValue(reader.GetOrdinal("LastName")));
                                user.BrandId = cNull.ToSysInt32(reader.GetValue(reader.GetOrdinal("BrandID")), -1);
                                // Only this query reads LastLoginDate; users returned by
                                // GetCPClientsUsingSameEmail leave it at its default.
                                user.LastLoginDate = cNull.ToNDateTime(reader.GetValue(reader.GetOrdinal("LastLoginDate")));
                                arr.Add(user);
                            }
                        }
                        reader.Close();
                    }
                }
                conn.Close();
            }
            return arr;
        }

        /// <summary>
        /// Finds users sharing an email within one brand. Unlike GetCPClientsByClientID, ClientID
        /// and JurisdictionID are read from each row, so the list can span several clients and
        /// jurisdictions.
        /// </summary>
        public List<cCPUser> GetCPClientsUsingSameEmail(string sEmail, int iBrandID)
        {
            var arr = new List<cCPUser>();
            using (NpgsqlConnection conn = new NpgsqlConnection(HyperionConnstring))
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_CP_GetClientsUsingSameEmail";
                    cmd.Connection = conn;
                    cmd.Parameters.AddWithValue("@Email", sEmail);
                    cmd.Parameters.AddWithValue("@BrandId", iBrandID);
                    conn.Open();
                    using (NpgsqlDataReader reader = cmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (reader != null)
                        {
                            while (reader.Read())
                            {
                                cCPUser user = new cCPUser();
                                user.ClientID = cNull.ToSysInt64(reader.GetValue(reader.GetOrdinal("ClientID")));
                                user.UserID = cNull.ToSysInt32(reader.GetValue(reader.GetOrdinal("UserID")), -1);
                                user.Email = cNull.ToSysString(reader.GetValue(reader.GetOrdinal("Email")));
                                user.JurisdictionID = cNull.ToSysInt32(reader.GetValue(reader.GetOrdinal("JurisdictionID")), -1);
                                user.LocationID = cNull.ToSysInt32(reader.GetValue(reader.GetOrdinal("LocationID")), -1); 
                                user.FirstName = cNull.ToSysString(reader.GetValue(reader.GetOrdinal("FirstName")));
                                user.LastName = cNull.ToSysString(reader.GetValue(reader.GetOrdinal("LastName")));
                                user.BrandId = cNull.ToSysInt32(reader.GetValue(reader.GetOrdinal("BrandID")), -1);
                                arr.Add(user);
                            }
                        }
                        reader.Close();
                    }
                }
                conn.Close();
            }
            return arr;
        }

        /// <summary>
        /// Unlike the other methods, it gets its connection from SQLHelper.GetConnectionFrom. The
        /// HyperionDb configuration entry is read again on each call instead of being taken from
        /// the cached static field.
        /// </summary>
        public virtual void CreateCPUserHUBSpotNotify(long iClientID, string sEmail)
        {
            using (NpgsqlConnection conn = SQLHelper.GetConnectionFrom(ConfigurationManager.ConnectionStrings["HyperionDb"].ConnectionString))
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_HubSpot_CreateUserAndNotification";
                    cmd.Connection = conn;
                    cmd.Parameters.AddWithValue("@ClientID", iClientID);
                    cmd.Parameters.AddWithValue("@EmailAddress", sEmail);
                    cmd.ExecuteNonQuery();
                }
                conn.Close();
            }
        }

        /// <summary>
        /// Runs the sync procedure for one client in one jurisdiction against the Hyperion
        /// database. Nothing is returned, so a failure reaches the caller only as an exception from
        /// ExecuteNonQuery.
        /// </summary>
        public virtual void SyncCPUserFromPlus(long iClientID, int iJurID)
        {
            using (NpgsqlConnection conn = new NpgsqlConnection(HyperionConnstring))
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_CP_SyncUserFromPlus";
                    cmd.Connection = conn;
                    cmd.Parameters.AddWithValue("@ClientID", iClientID);
                    cmd.Parameters.AddWithValue("@JurID", iJurID);
                    conn.Open();
                    cmd.ExecuteNonQuery();
                }
                conn.Close();
            }
        }

        public virtual void LogInvitation(long iClientID, string sInviteType, int iWebUserID)
        {
            using (NpgsqlConnection conn = new NpgsqlConnection(PlusBaseConnstring))
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_InvitationLog_Save";
                    cmd.Connection = conn;
                    cmd.Parameters.AddWithValue("@ClientID", iClientID);
                    cmd.Parameters.AddWithValue("@InvitiationType", sInviteType);
                    cmd.Parameters.AddWithValue("@WebUserID", iWebUserID);
                    conn.Open();
                    cmd.ExecuteNonQuery();
                }
                conn.Close();
            }
        }


        /// <summary>
        /// The returned object is never null. With no rows its fields keep their defaults, and with
        /// several rows each row overwrites the one before, so the last row read wins: for three
        /// rows with 5, 4 and 2 stars, Stars ends as 2.
        /// </summary>
        public cTrustPilotReview GetTrustPilotReview(string sEmail)
        {
            cTrustPilotReview trustPilotReview = new cTrustPilotReview();
            using (NpgsqlConnection conn = new NpgsqlConnection(PlusBaseConnstring))
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_TrustPilotReviews_Get";
                    cmd.Connection = conn;
                    cmd.Parameters.AddWithValue("@Email", sEmail);
                    conn.Open();
                    using (NpgsqlDataReader reader = cmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (reader != null)
                        {
                            while (reader.Read())
                            {
                                trustPilotReview.Email = cNull.ToSysString(reader.GetValue(reader.GetOrdinal("Email")));
                                trustPilotReview.Stars = cNull.ToSysInt32(reader.GetValue(reader.GetOrdinal("Stars")), -1); ;
                                trustPilotReview.Brand = cNull.ToSysString(reader.GetValue(reader.GetOrdinal("Brand")));
                                trustPilotReview.Product = cNull.ToSysString(reader.GetValue(reader.GetOrdinal("Product")));
                                trustPilotReview.createdAt = cNull.ToSysDateTime((reader.GetValue(reader.GetOrdinal("createdAt"))));
                                trustPilotReview.updatedAt = cNull.ToSysDateTime((reader.GetValue(reader.GetOrdinal("updatedAt"))));
                            }
                        }
                    }
                }
                conn.Close();
            }
            return trustPilotReview;
        }
    }
}
