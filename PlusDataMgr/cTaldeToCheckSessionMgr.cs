/*
 * Stores cTaldeToCheckSession records through stored procedures. Save picks Update or Insert from
 * the record's ID. Insert sends every field of the record as a named parameter over its own
 * connection and returns the scalar the procedure yields.
 */
using System;
using Npgsql;
using System.Data;
using PlusResources;
using PlusDataTransfer;
using PlusCommon;


namespace PlusDataMgr
{
    public partial class cTaldeToCheckSessionMgr : cDataMgrBase
    {
        public cTaldeToCheckSessionMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Save TaldeToCheckSessionID
        /// </summary>
        public int Save(cTaldeToCheckSession oTaldeToCheckSession)
        {
            // A TaldeToCheckSessionID above zero is treated as an existing row and updated, while
            // zero or a negative ID goes to Insert. A record meant to be new must therefore not
            // carry a positive ID. The result is whatever the chosen method returns.
            int outInt = -1;

            if (oTaldeToCheckSession.TaldeToCheckSessionID > 0)
            {
                outInt = Update(oTaldeToCheckSession);
            }
            else
            {
                outInt = Insert(oTaldeToCheckSession);
            }
            return outInt;
        }

        /// <summary>
        /// Exceptions from opening the connection or running the procedure are not caught here and
        /// reach the caller of Save.
        /// </summary>
        private int Insert(cTaldeToCheckSession oTaldeToCheckSession)
        {
            int outInt = -1;

            using (NpgsqlConnection cn = this.GetConnectionBase())
            {
                using (NpgsqlCommand cm = cn.CreateCommand())
                {
                    cm.CommandType = CommandType.StoredProcedure;

                    cm.CommandText = "usp_TaldeToCheckSession_Insert";

                    // The 26 parameter names must match the procedure's parameter names.
                    // AddWithValue infers each database type from the .NET value, so changing a
                    // property's type changes the type sent.
                    cm.Parameters.Clear();
                    cm.Parameters.AddWithValue("@sessionid", oTaldeToCheckSession.sessionid);
                    cm.Parameters.AddWithValue("@approved", oTaldeToCheckSession.approved);
                    cm.Parameters.AddWithValue("@transtype", oTaldeToCheckSession.transtype);
                    cm.Parameters.AddWithValue("@gateid", oTaldeToCheckSession.gateid);
                    cm.Parameters.AddWithValue("@authcode", oTaldeToCheckSession.authcode);
                    cm.Parameters.AddWithValue("@avsreply", oTaldeToCheckSession.avsreply);
                    cm.Parameters.AddWithValue("@cvv2reply", oTaldeToCheckSession.cvv2reply);
                    cm.Parameters.AddWithValue("@approvedamt", oTaldeToCheckSession.approvedamt);
                    cm.Parameters.AddWithValue("@invoiceno", oTaldeToCheckSession.invoiceno);
                    cm.Parameters.AddWithValue("@bal", oTaldeToCheckSession.bal);
                    cm.Parameters.AddWithValue("@first6", oTaldeToCheckSession.first6);
                    cm.Parameters.AddWithValue("@last4", oTaldeToCheckSession.last4);
                    cm.Parameters.AddWithValue("@cardtype", oTaldeToCheckSession.cardtype);
                    cm.Parameters.AddWithValue("@cardname", oTaldeToCheckSession.cardname);
                    cm.Parameters.AddWithValue("@expmonth", oTaldeToCheckSession.expmonth);
                    cm.Parameters.AddWithValue("@expyear", oTaldeToCheckSession.expyear);
                    cm.Parameters.AddWithValue("@description", oTaldeToCheckSession.description);
                    cm.Parameters.AddWithValue("@declinecount", oTaldeToCheckSession.declinecount);
                    cm.Parameters.AddWithValue("@completed", oTaldeToCheckSession.completed);
                    cm.Parameters.AddWithValue("@JurisdictionID", oTaldeToCheckSession.JurisdictionID);
                    cm.Parameters.AddWithValue("@LocationID", oTaldeToCheckSession.LocationID);
                    cm.Parameters.AddWithValue("@ClientID", oTaldeToCheckSession.ClientID);
                    cm.Parameters.AddWithValue("@InvoiceID", oTaldeToCheckSession.InvoiceID);
                    cm.Parameters.AddWithValue("@WebsiteRedirect", oTaldeToCheckSession.WebsiteRedirect);
                    cm.Parameters.AddWithValue("@CallingPage", oTaldeToCheckSession.CallingPage);
                    cm.Parameters.AddWithValue("@NextPage", oTaldeToCheckSession.NextPage);

                    // ExecuteScalar gives the first column of the first row. Convert.ToInt32 turns
                    // a null result into 0 and throws InvalidCastException on DBNull, so the
                    // starting value of -1 is never what this method returns.
                    outInt = Convert.ToInt32(cm.ExecuteScalar());

                    cm.Dispose();
                }

                // Close is only called while the connection is open. Dispose and the enclosing
                // using block release it afterwards either way.
                if (cn.State == ConnectionState.Open)
                    cn.Close();

                cn.Dispose();
            }
            return outInt;        
        }
    }
}
