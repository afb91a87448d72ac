/*
 * Reads and writes client comments in the jurisdiction database. The two list methods each run a
 * stored procedure through a reader opened with CommandBehavior.CloseConnection and map each row
 * into a cClientComment_ListClientDR, turning database nulls into defaults through cNull. The
 * first list method resolves its column ordinals once into a private struct before the row loop,
 * while the second looks them up on every row. SaveClientComment sends one comment to a save
 * procedure and returns the id it yields, while GetClientComment loads a single row through the
 * PlusJurDB LINQ context and copies its fields into a cClientComment.
 */
using System;
using System.Data;
using Npgsql;
using System.Collections.Generic;
using PlusDataTransfer;
using System.Linq;
using PlusCommon;
using System.Data.Linq;
using PlusDataMgr.PlusJurContext;

namespace PlusDataMgr
{
    /// <summary>
    /// Holds no fields of its own; every method gets its connection or connection string from the
    /// cDataMgrBase helpers.
    /// </summary>
    public class cClientCommentMgr : cDataMgrBase
    {
        /// <summary>
        /// Hands both values to the base class unchanged.
        /// </summary>
        public cClientCommentMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur)
        {

        }

        /// <summary>
        /// Populates cClientComment_ListClientDR.
        /// </summary>
        public virtual List<cClientComment_ListClientDR> GetClientCommentListClient(Int64 iClientID, bool GetAllJurisdictions = true)
        {
            // Starts empty and is returned as it stands when the procedure yields no rows, so
            // callers get an empty list rather than null.
            List<cClientComment_ListClientDR> oClientComment_ListClientDRs = new List<cClientComment_ListClientDR>();

            // ExecuteReader is called later without an Open here, so the connection from
            // GetConnectionJur must already be open for the command to run.
            using (NpgsqlConnection oConnJur = GetConnectionJur())
            {
                using (NpgsqlCommand oCommand = new NpgsqlCommand())
                {
                    oCommand.CommandType = System.Data.CommandType.StoredProcedure;
                    oCommand.CommandText = "usp_ClientComment_ListClient";
                    oCommand.Connection = oConnJur;

                    oCommand.Parameters.AddWithValue("@ClientID", iClientID);
                    // With the default of true, callers that omit the argument send true as
                    // @GetOtherJurs.
                    oCommand.Parameters.AddWithValue("@GetOtherJurs", GetAllJurisdictions);

                    // CloseConnection closes the connection as soon as the reader is closed, so
                    // the later oConnJur.Close() and the using disposal act on an already closed
                    // connection.
                    using (NpgsqlDataReader oDR = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            // Ordinals are resolved once per result set so the loop below reads by
                            // position; GetOrdinal throws if the procedure returns no column of
                            // that name, so all nine names must be present even when no rows
                            // follow.
                            ClientComment_ListClientOrdinals oOrd = new ClientComment_ListClientOrdinals();

                            oOrd.ordClientCommentID = oDR.GetOrdinal("ClientCommentID");
                            oOrd.ordComments = oDR.GetOrdinal("Comments");
                            oOrd.ordCommentDT = oDR.GetOrdinal("CommentDT");
                            oOrd.ordSource = oDR.GetOrdinal("Source");
                            oOrd.ordTrans = oDR.GetOrdinal("Trans");
                            oOrd.ordAddBy = oDR.GetOrdinal("AddBy");
                            oOrd.ordFirstName = oDR.GetOrdinal("FirstName");
                            oOrd.ordLastName = oDR.GetOrdinal("LastName");
                            oOrd.ordJurisdictionID = oDR.GetOrdinal("JurisdictionID");

                            while (oDR.Read())
                            {
                                // Every row is mapped by the helper below with the same ordinal
                                // set.
                                oClientComment_ListClientDRs.Add(PopulateClientComment_ListClient(oDR, oOrd));
                            }
                        }

                        oDR.Close();
                    }
                }

                oConnJur.Close();
            }
            return oClientComment_ListClientDRs;
        }
        
        /// <summary>
        /// Populates cClientComment_ListClientDR.
        /// </summary>
        private cClientComment_ListClientDR PopulateClientComment_ListClient(NpgsqlDataReader oDR, ClientComment_ListClientOrdinals oOrd)
        {
            // Integer fields fall back to -1 when the column is null, so a row with a null AddBy
            // yields AddBy = -1; strings and dates take whatever default cNull gives.
            cClientComment_ListClientDR oClientComment_ListClientDR = new cClientComment_ListClientDR();

            oClientComment_ListClientDR.ClientCommentID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordClientCommentID), -1);
            oClientComment_ListClientDR.Comments = cNull.ToSysString(oDR.GetValue(oOrd.ordComments));
            oClientComment_ListClientDR.CommentDT = cNull.ToSysDateTime(oDR.GetValue(oOrd.ordCommentDT));
            oClientComment_ListClientDR.Source = cNull.ToSysString(oDR.GetValue(oOrd.ordSource));
            oClientComment_ListClientDR.Trans = cNull.ToSysString(oDR.GetValue(oOrd.ordTrans));
            oClientComment_ListClientDR.AddBy = cNull.ToSysInt32(oDR.GetValue(oOrd.ordAddBy), -1);
            oClientComment_ListClientDR.FirstName = cNull.ToSysString(oDR.GetValue(oOrd.ordFirstName));
            oClientComment_ListClientDR.LastName = cNull.ToSysString(oDR.GetValue(oOrd.ordLastName));
            oClientComment_ListClientDR.JurisdictionID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordJurisdictionID), -1);

            return oClientComment_ListClientDR;
        }

        /// <summary>
        /// Returns a list of notes on missed installations.
        /// </summary>
        public virtual List<cClientComment_ListClientDR> GetClientMissedInstallNotes(Int64 lClientID)
        {
            // Fills only ClientCommentID, Comments, CommentDT and the two name fields; Source,
            // Trans, AddBy and JurisdictionID keep the defaults of a new
            // cClientComment_ListClientDR.
            List<cClientComment_ListClientDR> oClientNotes = new List<cClientComment_ListClientDR>();

            using (NpgsqlConnection oConnJur = GetConnectionJur())
            {
                using (NpgsqlCommand oCommand = new NpgsqlCommand())
                {
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.CommandText = "usp_ClientMissedInstallNotes";
                    oCommand.Connection = oConnJur;

                    oCommand.Parameters.AddWithValue("@ClientID", lClientID);

                    using (NpgsqlDataReader oDR = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            while (oDR.Read())
                            {
                                cClientComment_ListClientDR THEComment = new cClientComment_ListClientDR();

                                // Each column name is looked up again on every row, unlike the
                                // cached ordinals of GetClientCommentListClient.
                                THEComment.ClientCommentID = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("ClientCommentID")), -1);
                                THEComment.Comments = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("Comments")));
                                THEComment.CommentDT = cNull.ToSysDateTime(oDR.GetValue(oDR.GetOrdinal("CommentDT")));
                                // The name fields are read from AddByFirstName and AddByLastName
                                // here, not from the FirstName and LastName columns used by the
                                // list procedure.
                                THEComment.FirstName = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("AddByFirstName")));
                                THEComment.LastName = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("AddByLastName")));
                                oClientNotes.Add(THEComment);
                            }
                        }

                        oDR.Close();
                    }
                }
                oConnJur.Close();
            }
            return oClientNotes;
        }

        public int SaveClientComment(cClientComment oClientCommentDR)
        {
            // Stays -1 only when ExecuteScalar returns null.
            int iClientCommentID = -1;

            using (NpgsqlConnection oConnJur = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCommand = new NpgsqlCommand())
                {
                    oCommand.CommandType = System.Data.CommandType.StoredProcedure;
                    oCommand.CommandText = "usp_ClientComment_Save";
                    oCommand.Connection = oConnJur;

                    oCommand.Parameters.AddWithValue("@ClientCommentID", oClientCommentDR.ClientCommentID);
                    oCommand.Parameters.AddWithValue("@ClientID", oClientCommentDR.ClientID);
                    oCommand.Parameters.AddWithValue("@Comments", oClientCommentDR.Comments);
                    // ModBy is sent as @AuditID and ModDT as @LocalTime; AddBy and AddDT are not
                    // sent.
                    oCommand.Parameters.AddWithValue("@AuditID", oClientCommentDR.ModBy);
                    oCommand.Parameters.AddWithValue("@LocalTime", oClientCommentDR.ModDT);
                    // ClientCommentTypeID goes through cNull.ToDB (no type is sent as NULL) before
                    // binding, while the other values are bound as they stand.
                    oCommand.Parameters.AddWithValue("@ClientCommentTypeID", cNull.ToDB(oClientCommentDR.ClientCommentTypeID));
                    oCommand.Parameters.AddWithValue("@PublicComment", oClientCommentDR.PublicComment);
                    oCommand.Parameters.AddWithValue("@IsSticky", oClientCommentDR.IsSticky);

                    // ExecuteScalar yields the first column of the first row the procedure
                    // returns.
                    object oTmp = oCommand.ExecuteScalar();

                    // The scalar is parsed through its text, so a value of 42 becomes "42" and
                    // then 42; a DBNull gives an empty string, and the failed TryParse then sets
                    // the result to 0, not -1.
                    if (oTmp != null) int.TryParse(oTmp.ToString(), out iClientCommentID);
                }

                oConnJur.Close();
            }

            return iClientCommentID;
        }

        /// <summary>
        /// Never returns null: when no comment has the given id, a new cClientComment with its
        /// default values comes back.
        /// </summary>
        public cClientComment GetClientComment(int iClientCommentID)
        {
            cClientComment oClientCommentDR = new cClientComment();
            PlusClientComment oPlusClientCommentDR;

            using (PlusJurDB DB = new PlusJurDB(this.GetConnectionStringAs(false)))
            {
                oPlusClientCommentDR = new PlusClientComment();
                // FirstOrDefault yields null when no row matches, which the check below relies on
                // to leave the result at its defaults.
                oPlusClientCommentDR = DB.LSClientComments.Where(cc => cc.ClientCommentID == iClientCommentID).FirstOrDefault();

                if (oPlusClientCommentDR != null)
                {
                    // Copies each of the ten fields one by one from the context entity into the
                    // transfer object, so the entity itself does not leave the using block.
                    oClientCommentDR.ClientCommentID = oPlusClientCommentDR.ClientCommentID;
                    oClientCommentDR.ClientID = oPlusClientCommentDR.ClientID;
                    oClientCommentDR.Comments = oPlusClientCommentDR.Comments;
                    oClientCommentDR.AddBy = oPlusClientCommentDR.AddBy;
                    oClientCommentDR.AddDT = oPlusClientCommentDR.AddDT;
                    oClientCommentDR.ModBy = oPlusClientCommentDR.ModBy;
                    oClientCommentDR.ModDT = oPlusClientCommentDR.ModDT;
                    oClientCommentDR.ClientCommentTypeID = oPlusClientCommentDR.ClientCommentTypeID;
                    oClientCommentDR.PublicComment = oPlusClientCommentDR.PublicComment;
                    oClientCommentDR.IsSticky = oPlusClientCommentDR.IsSticky;
                }
            }
            return oClientCommentDR;
        }

        /// <summary>
        /// Holds the column positions found by GetOrdinal so each row is read by index; only
        /// GetClientCommentListClient and its helper use it.
        /// </summary>
        private struct ClientComment_ListClientOrdinals
        {
            public int ordClientCommentID;
            public int ordComments;
            public int ordCommentDT;
            public int ordSource;
            public int ordTrans;
            public int ordAddBy;
            public int ordFirstName;
            public int ordLastName;
            public int ordJurisdictionID;
        }
    }
}
