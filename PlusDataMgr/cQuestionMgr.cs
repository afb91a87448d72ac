/*
 * Loads a question and its answer options in one language, reads one client's stored answer to a
 * question, and saves such an answer, all through stored procedures on the base connection. The
 * read methods build data-transfer objects column by column with PlusCommon.cNull conversions,
 * passing -1 as the fallback for integer columns. GetClientQuestionResponse looks a question up by
 * its code, while SaveClientQuestionResponse needs the numeric QuestionID, which a caller can take
 * from the object GetActiveQuestionWithOptions returns. Each method opens and disposes its own
 * connection.
 */
using System;
using System.Collections.Generic;
using Npgsql;
using PlusDataTransfer;
using System.Data;
using PlusCommon;


namespace PlusDataMgr
{
    public class cQuestionMgr : cDataMgrBase
    {
        public cQuestionMgr(cConfigInfo oConfigInfo, String sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur){}

        /// <summary>
        /// The procedure returns one row per option, and each row repeats the question's own
        /// columns. The question fields are copied from the first row only. Every row, the first
        /// included, adds one option, in the order the rows arrive.
        /// </summary>
        public cQuestionDR GetActiveQuestionWithOptions(String sQuestionCode, int iLanguageID)
        {
            cQuestionDR oQuestionDR = new cQuestionDR();
            // Created up front so callers get an empty list rather than null when the code and
            // language match no rows. In that case the question fields keep whatever values the
            // cQuestionDR constructor gave them.
            oQuestionDR.oQuestionOptions = new List<cQuestionOptionDR>();

            // Limits the question-level copy to the first row and turns false right after that
            // copy.
            bool bFirstTime = true;

            using (NpgsqlConnection con = GetConnectionBase())
            {
                using (NpgsqlCommand cmd = con.CreateCommand())
                {
                    cmd.CommandText = "usp_QuestionWithOptionsActive_Get";
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.Clear();

                    cmd.Parameters.AddWithValue("@QuestionCode", sQuestionCode);
                    cmd.Parameters.AddWithValue("@LanguageID", iLanguageID);

                    using (NpgsqlDataReader oDataReader = cmd.ExecuteReader())
                    {
                        while (oDataReader.Read())
                        {
                            if (bFirstTime)
                            {
                                oQuestionDR.QuestionID = cNull.ToSysInt32(oDataReader.GetValue(oDataReader.GetOrdinal("QuestionID")), -1);
                                oQuestionDR.QuestionCode = cNull.ToSysString(oDataReader.GetValue(oDataReader.GetOrdinal("QuestionCode")));
                                oQuestionDR.DisplayText = cNull.ToSysString(oDataReader.GetValue(oDataReader.GetOrdinal("QuestionDisplayText")));
                                oQuestionDR.QuestionTypeID = cNull.ToSysInt32(oDataReader.GetValue(oDataReader.GetOrdinal("QuestionTypeID")), -1);
                                oQuestionDR.Required = cNull.ToSysBoolean(oDataReader.GetValue(oDataReader.GetOrdinal("Required")));
                                oQuestionDR.LanguageID = cNull.ToSysInt32(oDataReader.GetValue(oDataReader.GetOrdinal("LanguageID")), -1);
                                bFirstTime = false;
                            }

                            // Options keep the reader's row order. DisplayOrderPosition holds the
                            // OptionOrder column, but the list is not sorted by it here.
                            cQuestionOptionDR oQuestionOptionDR = new cQuestionOptionDR();
                            oQuestionOptionDR.QuestionOptionID = cNull.ToSysInt32(oDataReader.GetValue(oDataReader.GetOrdinal("QuestionOptionID")), -1);
                            oQuestionOptionDR.DisplayText = cNull.ToSysString(oDataReader.GetValue(oDataReader.GetOrdinal("OptionDisplayText")));
                            oQuestionOptionDR.Value = cNull.ToSysString(oDataReader.GetValue(oDataReader.GetOrdinal("OptionValue")));
                            oQuestionOptionDR.DisplayOrderPosition = cNull.ToSysInt32(oDataReader.GetValue(oDataReader.GetOrdinal("OptionOrder")), -1);
                            oQuestionOptionDR.IsDefault = cNull.ToSysBoolean(oDataReader.GetValue(oDataReader.GetOrdinal("OptionIsDefault")));
                            oQuestionDR.oQuestionOptions.Add(oQuestionOptionDR);
                        }

                        oDataReader.Close();
                    }
                }

                // Closes the connection only if it is still open, before it is disposed.
                if (con.State == ConnectionState.Open) con.Close();
                con.Dispose();
            }

            return oQuestionDR;
        }

        /// <summary>
        /// Reads at most one row. If the procedure returns several, only the first is used. If it
        /// returns none, the new object comes back with its constructor values, which the caller
        /// must tell apart from a real answer.
        /// </summary>
        public cClientQuestionResponseDR GetClientQuestionResponse(String sQuestionCode, long iClientID)
        {
            cClientQuestionResponseDR oClientQuestionResponseDR = new cClientQuestionResponseDR();

            using (NpgsqlConnection con = GetConnectionBase())
            {
                using (NpgsqlCommand cmd = con.CreateCommand())
                {
                    cmd.CommandText = "usp_ClientQuestionResponse_Get";
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.Clear();

                    cmd.Parameters.AddWithValue("@QuestionCode", sQuestionCode);
                    cmd.Parameters.AddWithValue("@ClientID", iClientID);

                    using (NpgsqlDataReader oDataReader = cmd.ExecuteReader())
                    {
                        if (oDataReader.Read())
                        {
                            oClientQuestionResponseDR.QuestionID = cNull.ToSysInt32(oDataReader.GetValue(oDataReader.GetOrdinal("QuestionID")), -1);
                            // ClientID is read as Int64 to match the long parameter, while
                            // QuestionID is read as Int32 with a -1 fallback.
                            oClientQuestionResponseDR.ClientID = cNull.ToSysInt64(oDataReader.GetValue(oDataReader.GetOrdinal("ClientID"))); 
                            oClientQuestionResponseDR.Response = cNull.ToSysString(oDataReader.GetValue(oDataReader.GetOrdinal("Response")));
                            oClientQuestionResponseDR.AddDT = cNull.ToSysDateTime(oDataReader.GetValue(oDataReader.GetOrdinal("AddDT")));
                        }

                        oDataReader.Close();
                    }
                }

                if (con.State == ConnectionState.Open) con.Close();
                con.Dispose();
            }

            return oClientQuestionResponseDR;
        }

        /// <summary>
        /// Sends one answer for a client and question, stamped with the acting web user. Nothing is
        /// read back, so a failed save shows only as an exception from ExecuteNonQuery.
        /// </summary>
        public void SaveClientQuestionResponse(long iClientID, int iQuestionID, string sResponse, int iWebUserID)
        {
            using (NpgsqlConnection sqlCon = GetConnectionBase())
            {
                using (NpgsqlCommand cmd = new NpgsqlCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_ClientQuestionResponse_Save";
                    cmd.Connection = sqlCon;

                    cmd.Parameters.AddWithValue("@ClientID", iClientID);
                    cmd.Parameters.AddWithValue("@QuestionID", iQuestionID);
                    cmd.Parameters.AddWithValue("@Response", sResponse);
                    cmd.Parameters.AddWithValue("@WebUserID", iWebUserID);
                    cmd.ExecuteNonQuery();

                }
                sqlCon.Close();
            }
        }
        
    }
}
