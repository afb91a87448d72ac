/*
 * Sends every field of a cTaldeToCheckSession through Npgsql to the PostgreSQL stored procedure
 * usp_TaldeToCheckSession_Update on the base connection. It then reads back the single value the
 * procedure returns as the row id. The connection and command are created, used and disposed
 * within one call, so nothing is held between calls.
 */
using System;
using System.Data;
using Npgsql;
using PlusDataTransfer;
using PlusCommon;

namespace PlusDataMgr
{
    public partial class cTaldeToCheckSessionMgr
    {
        /// <summary>
        /// Writes the session over the stored row with its TaldeToCheckSessionID and returns that id; 0 when no
        /// row has it. Text fields left null are stored as NULL.
        /// </summary>
        private int Update(cTaldeToCheckSession oTaldeToCheckSession)
        {
            // This uses the base connection, not the jurisdiction one. Both using blocks dispose
            // the command and the connection even when the call throws.
            using (NpgsqlConnection cn = this.GetConnectionBase())
            {
                using (NpgsqlCommand cm = cn.CreateCommand())
                {
                    // With CommandType.StoredProcedure, Npgsql calls the named routine with these
                    // parameters instead of running CommandText as SQL text.
                    cm.CommandType = CommandType.StoredProcedure;
                    cm.CommandText = "usp_TaldeToCheckSession_Update";
                    cm.Parameters.AddWithValue("@TaldeToCheckSessionID", oTaldeToCheckSession.TaldeToCheckSessionID);
                    // The fields wrapped in cNull.ToDB are the optional ones. approvedamt, bal,
                    // declinecount, completed, JurisdictionID, ClientID and InvoiceID below are
                    // sent directly as they are.
                    cm.Parameters.AddWithValue("@sessionid", cNull.ToDB(oTaldeToCheckSession.sessionid));
                    cm.Parameters.AddWithValue("@approved", cNull.ToDB(oTaldeToCheckSession.approved));
                    cm.Parameters.AddWithValue("@transtype", cNull.ToDB(oTaldeToCheckSession.transtype));
                    cm.Parameters.AddWithValue("@gateid", cNull.ToDB(oTaldeToCheckSession.gateid));
                    cm.Parameters.AddWithValue("@authcode", cNull.ToDB(oTaldeToCheckSession.authcode));
                    cm.Parameters.AddWithValue("@avsreply", cNull.ToDB(oTaldeToCheckSession.avsreply));
                    cm.Parameters.AddWithValue("@cvv2reply", cNull.ToDB(oTaldeToCheckSession.cvv2reply));
                    cm.Parameters.AddWithValue("@approvedamt", oTaldeToCheckSession.approvedamt);
                    cm.Parameters.AddWithValue("@invoiceno", cNull.ToDB(oTaldeToCheckSession.invoiceno));
                    cm.Parameters.AddWithValue("@bal", oTaldeToCheckSession.bal);
                    cm.Parameters.AddWithValue("@first6", cNull.ToDB(oTaldeToCheckSession.first6));
                    cm.Parameters.AddWithValue("@last4", cNull.ToDB(oTaldeToCheckSession.last4));
                    cm.Parameters.AddWithValue("@cardtype", cNull.ToDB(oTaldeToCheckSession.cardtype));
                    cm.Parameters.AddWithValue("@cardname", cNull.ToDB(oTaldeToCheckSession.cardname));
                    cm.Parameters.AddWithValue("@expmonth", cNull.ToDB(oTaldeToCheckSession.expmonth));
                    cm.Parameters.AddWithValue("@expyear", cNull.ToDB(oTaldeToCheckSession.expyear));
                    cm.Parameters.AddWithValue("@description", cNull.ToDB(oTaldeToCheckSession.description));
                    cm.Parameters.AddWithValue("@declinecount", oTaldeToCheckSession.declinecount);
                    cm.Parameters.AddWithValue("@completed", oTaldeToCheckSession.completed);
                    cm.Parameters.AddWithValue("@JurisdictionID", oTaldeToCheckSession.JurisdictionID);
                    // LocationID is the only id that goes through cNull.ToDB, in the same way as
                    // the optional text fields.
                    cm.Parameters.AddWithValue("@LocationID", cNull.ToDB(oTaldeToCheckSession.LocationID));
                    cm.Parameters.AddWithValue("@ClientID", oTaldeToCheckSession.ClientID);
                    cm.Parameters.AddWithValue("@InvoiceID", oTaldeToCheckSession.InvoiceID);
                    cm.Parameters.AddWithValue("@WebsiteRedirect", cNull.ToDB(oTaldeToCheckSession.WebsiteRedirect));
                    cm.Parameters.AddWithValue("@CallingPage", cNull.ToDB(oTaldeToCheckSession.CallingPage));
                    cm.Parameters.AddWithValue("@NextPage", cNull.ToDB(oTaldeToCheckSession.NextPage));

                    // ExecuteScalar gives the first column of the first row, or null when there is
                    // no row, and Convert.ToInt32 turns null into 0. A DBNull result would throw
                    // instead.
                    return Convert.ToInt32(cm.ExecuteScalar());
                }
            }
        }
    }
}
