/*
 * Records a new payment session by passing the session's identifiers, amount, jurisdiction,
 * location, client, invoice, navigation pages and card flags to one insert procedure, and reports
 * success from the affected-row count.
 */
using Npgsql;
using System.Data;
using PlusResources;
using PlusDataTransfer;
using PlusCommon;

namespace PlusDataMgr
{
    public class cTaldeToSessionMgr : cDataMgrBase
    {
        public cTaldeToSessionMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Returns true only when exactly one row is reported affected. If the procedure uses SET
        /// NOCOUNT ON, ExecuteNonQuery returns -1 and this reports false even on success.
        /// </summary>
        public bool Insert(cTaldeToSession oTaldeToSession)
        {
            // Starts false, so any row count other than 1 reports failure.
            bool outbool = false;

            using (NpgsqlConnection cn = this.GetConnectionBase())
            {
                // CreateCommand ties the command to this connection, so no separate Connection
                // assignment is needed.
                using (NpgsqlCommand cm = cn.CreateCommand())
                {
                    cm.CommandType = CommandType.StoredProcedure;

                    cm.CommandText = "usp_TaldeToSession_Insert";

                    cm.Parameters.Clear();
                    // Each parameter is bound by name, and its database type is inferred from the
                    // C# type of the property.
                    cm.Parameters.AddWithValue("@SessionID", oTaldeToSession.SessionID);
                    cm.Parameters.AddWithValue("@TransType", oTaldeToSession.TransType);
                    cm.Parameters.AddWithValue("@Amount", oTaldeToSession.Amount);
                    cm.Parameters.AddWithValue("@JurisdictionID", oTaldeToSession.JurisdictionID);
                    cm.Parameters.AddWithValue("@LocationID", oTaldeToSession.LocationID);
                    cm.Parameters.AddWithValue("@ClientID", oTaldeToSession.ClientID);
                    cm.Parameters.AddWithValue("@InvoiceID", oTaldeToSession.InvoiceID);
                    cm.Parameters.AddWithValue("@WebsiteRedirect", oTaldeToSession.WebsiteRedirect);
                    cm.Parameters.AddWithValue("@CallingPage", oTaldeToSession.CallingPage);
                    cm.Parameters.AddWithValue("@NextPage", oTaldeToSession.NextPage);
                    cm.Parameters.AddWithValue("@AddBy", oTaldeToSession.AddBy);
                    cm.Parameters.AddWithValue("@RecPayCard", oTaldeToSession.RecPayCard);
                    cm.Parameters.AddWithValue("@CardOnFile", oTaldeToSession.CardOnFile);

                    // For example, a count of 1 gives true, while 0 or 2 both give false.
                    int iRowCount = cm.ExecuteNonQuery();

                    if (iRowCount == 1)
                        outbool = true;

                    // The using blocks dispose the command and connection again; these explicit
                    // calls only run if ExecuteNonQuery did not throw.
                    cm.Dispose();
                }

                if (cn.State == ConnectionState.Open)
                    cn.Close();

                cn.Dispose();
            }
            return outbool;
        }
    }



}
