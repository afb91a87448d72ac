/*
 * Reads and writes email report settings in the base database. A single LINQ lookup returns a
 * conviction level description through the PlusBaseDB context. The other methods call stored
 * procedures, each over its own NpgsqlConnection built from GetConnectionStringAs(true). Program
 * and conviction-level links come in save/get pairs: the save sends all IDs as one integer array,
 * and the get reads the linked rows back as a list. The state link is read into one object and
 * saved from one. Every method opens and closes its own connection, and no state is kept between
 * calls.
 */
using System.Collections.Generic;
using System.Data;
using Npgsql;
using NpgsqlTypes;
using System.Linq;
using PlusDataTransfer;
using PlusCommon;
using PlusDataMgr.PlusBaseContext;

namespace PlusDataMgr
{
    /// <summary>
    /// Email report settings: conviction levels, programs and states linked to a report, stored in
    /// the base database.
    /// </summary>
    public class cEmailReportMgr : cDataMgrBase
    {
        #region "Constructors"
        /// <summary>
        /// The jurisdiction connection string goes to the base class, but every method here uses
        /// the base database string.
        /// </summary>
        public cEmailReportMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur) { }
        #endregion


        /// <summary>
        /// Returns an empty string when no conviction level type has this ID.
        /// </summary>
        public string GetConvictionLevelTypeDescription(int iConvictionLevelTypeID)
        {
             // Starts as an empty string, so a missing type returns "" rather than null.
             string sDescription = "";

            using (var oContext = new PlusBaseDB(GetConnectionStringAs(true)))
            {
                var oHoldConvictionLevelType = new PlusConvictionLevelType();
                // FirstOrDefault yields null when no conviction level type has this ID, and the if
                // below then skips the assignment.
                oHoldConvictionLevelType = oContext.PlusConvictionLevelTypes.Where(clt => clt.ConvictionLevelTypeID == iConvictionLevelTypeID).FirstOrDefault();

                if (oHoldConvictionLevelType != null)
                {
                    // The entity's Description is returned as it is, so a NULL column would come
                    // back as null rather than the empty default.
                    sDescription = oHoldConvictionLevelType.Description;
                }
            }

            return sDescription;
        }

        /// <summary>
        /// Sends the whole list in a single call as an integer array; how the procedure
        /// treats rows not in the list is decided by the procedure.
        /// </summary>
        public void SaveEmailReportXREFs(int iEmailReportID, List<int> iProgramTypeIDs)
        {
            // The same base connection string as the LINQ lookup, used here for a direct procedure
            // call.
            using (var cnn = new NpgsqlConnection(GetConnectionStringAs(true)))
            {
                // CreateCommand binds the command to cnn, so no Connection assignment is needed.
                using (var cmd = cnn.CreateCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_EmailReportProgramXREF_SaveList";
                    cmd.Parameters.AddWithValue("@EmailReportID", iEmailReportID);
                    // An empty list still sends an empty array, and duplicate IDs go through
                    // unchanged.
                    var parameter = cmd.Parameters.AddWithValue("@ProgramTypeIDs", iProgramTypeIDs.ToArray());
                    // The procedure takes the IDs as an integer array.
                    parameter.NpgsqlDbType = NpgsqlDbType.Array | NpgsqlDbType.Integer;
                    // The connection opens only after all parameters are set, just before the
                    // single call.
                    cnn.Open();
                    cmd.ExecuteNonQuery();
                    cnn.Close();
                }
            }
        }

        public void SaveEmailReportConvictionLevelXREFs(int iEmailReportID, List<int> iConvictionLevelTypeIDs)
        {
            using (var cnn = new NpgsqlConnection(GetConnectionStringAs(true)))
            {
                using (var cmd = cnn.CreateCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_EmailReportConvictionLevelXREF_SaveList";
                    cmd.Parameters.AddWithValue("@EmailReportID", iEmailReportID);
                    // A null list throws at ToArray before the connection opens. An empty list
                    // sends an empty array.
                    var parameter = cmd.Parameters.AddWithValue("@ConvictionLevelIDs", iConvictionLevelTypeIDs.ToArray());
                    parameter.NpgsqlDbType = NpgsqlDbType.Array | NpgsqlDbType.Integer;
                    cnn.Open();
                    cmd.ExecuteNonQuery();
                    cnn.Close();
                }
            }
        }

        /// <summary>
        /// Reads the program links saved by SaveEmailReportXREFs. When the procedure returns no
        /// rows, the list comes back empty, not null.
        /// </summary>
        public List<cEmailReportProgramXREF> GetEmailReportProgramXREFList(int iEmailReportID)
        {
            var oEmailReportProgramXREFList = new List<cEmailReportProgramXREF>();

            using (NpgsqlConnection oConn = new NpgsqlConnection(GetConnectionStringAs(true)))
            {
                using (NpgsqlCommand cmd = oConn.CreateCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_EmailReportProgramXREFs_Get";
                    cmd.Parameters.AddWithValue("@EmailReportID", iEmailReportID);
                    oConn.Open();
                    // The reader is not in a using block; closing the connection below is what
                    // releases it.
                    NpgsqlDataReader reader = cmd.ExecuteReader();
                    // When the result has no rows, the loop body never runs and the empty list is
                    // returned.
                    if (reader != null)
                    {
                        while (reader.Read())
                        {
                            var oEmailReportProgramXREF = new cEmailReportProgramXREF();
                            // GetInt32 and GetString throw on NULL, so these columns must be
                            // non-null in the procedure's results.
                            oEmailReportProgramXREF.ProgramTypeID = reader.GetInt32(reader.GetOrdinal("ProgramTypeID"));
                            oEmailReportProgramXREF.Description = reader.GetString(reader.GetOrdinal("Description"));
                            oEmailReportProgramXREF.EmailReportID = reader.GetInt32(reader.GetOrdinal("EmailReportID"));
                            oEmailReportProgramXREFList.Add(oEmailReportProgramXREF);
                        }
                    }
                    // Closing the connection also ends the open reader, because the reader has no
                    // using block of its own.
                    oConn.Close();
                }
            }

            return oEmailReportProgramXREFList;
        }

        /// <summary>
        /// Mirrors GetEmailReportProgramXREFList for conviction levels, with the same rule that no
        /// column may be NULL.
        /// </summary>
        public List<cEmailReportConvictionLevelXREF> GetEmailReportConvictionLevelXREFList(int iEmailReportID)
        {
            var oEmailReportConvictionLevelXREFList = new List<cEmailReportConvictionLevelXREF>();

            using (NpgsqlConnection oConn = new NpgsqlConnection(GetConnectionStringAs(true)))
            {
                using (NpgsqlCommand cmd = oConn.CreateCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_EmailReportConvictionLevelXREFs_Get";
                    cmd.Parameters.AddWithValue("@EmailReportID", iEmailReportID);
                    oConn.Open();
                    NpgsqlDataReader reader = cmd.ExecuteReader();
                    if (reader != null)
                    {
                        while (reader.Read())
                        {
                            var oEmailReportConvictionLevelXREF = new cEmailReportConvictionLevelXREF();
                            // GetInt32 throws on a NULL ConvictionLevelTypeID, as the typed
                            // getters do in the program list.
                            oEmailReportConvictionLevelXREF.ConvictionLevelTypeID = reader.GetInt32(reader.GetOrdinal("ConvictionLevelTypeID"));
                            oEmailReportConvictionLevelXREF.Description = reader.GetString(reader.GetOrdinal("Description"));
                            oEmailReportConvictionLevelXREF.EmailReportID = reader.GetInt32(reader.GetOrdinal("EmailReportID"));
                            oEmailReportConvictionLevelXREFList.Add(oEmailReportConvictionLevelXREF);
                        }
                    }
                    oConn.Close();
                }
            }

            return oEmailReportConvictionLevelXREFList;
        }

        /// <summary>
        /// iWebuserID is accepted but never sent to the procedure. Each field is set only when its
        /// column is non-null, so a null keeps the default.
        /// </summary>
        public cEmailReport_StateXREF GetEmailReportStateXREF(int iEmailReportID, int? iWebuserID)
        {
            // Created before the query, so a report with no state row still returns an object with
            // default fields.
            cEmailReport_StateXREF cEmailReport_StateXREF = new cEmailReport_StateXREF();

            using (NpgsqlConnection oConn = new NpgsqlConnection(GetConnectionStringAs(true)))
            {
                using (NpgsqlCommand cmd = oConn.CreateCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_EmailReportStateXREFs_Get";
                    cmd.Parameters.AddWithValue("@EmailReportID", iEmailReportID);
                    oConn.Open();
                    NpgsqlDataReader reader = cmd.ExecuteReader();
                    if (reader != null)
                    {
                        // When more than one row comes back, later rows overwrite earlier ones
                        // field by field, so mixed values are possible.
                        while (reader.Read())
                        {
                            // For example, if the first row has ConvictionStateID 5 and the second
                            // has it NULL, the result keeps 5 while taking the second row's other
                            // non-null columns.
                            if (!reader.IsDBNull(reader.GetOrdinal("ConvictionStateID"))) cEmailReport_StateXREF.ConvictionStateID = reader.GetInt32(reader.GetOrdinal("ConvictionStateID"));
                            if (!reader.IsDBNull(reader.GetOrdinal("DLState"))) cEmailReport_StateXREF.DLState = reader.GetString(reader.GetOrdinal("DLState"));
                            if (!reader.IsDBNull(reader.GetOrdinal("EmailReportID"))) cEmailReport_StateXREF.EmailReportID = reader.GetInt32(reader.GetOrdinal("EmailReportID"));
                            if (!reader.IsDBNull(reader.GetOrdinal("DLStateRequired"))) cEmailReport_StateXREF.DLStateRequired = reader.GetBoolean(reader.GetOrdinal("DLStateRequired"));
                            if (!reader.IsDBNull(reader.GetOrdinal("ReportingAgencyID"))) cEmailReport_StateXREF.ReportingAgencyID = reader.GetInt32(reader.GetOrdinal("ReportingAgencyID"));
                        }
                    }
                    oConn.Close();
                }
            }

            return cEmailReport_StateXREF;
        }

        /// <summary>
        /// Only returns true; any failure throws before the flag is set, so callers never receive
        /// false. DLState and ReportingAgencyID are not sent.
        /// </summary>
        public bool SaveEmailReportStateXREF(cEmailReport_StateXREF oEmailReport_StateXREF)
        {
            // Starts false, but it is only ever returned after being set to true.
            bool bSucceed = false;

            using (NpgsqlConnection oConn = new NpgsqlConnection(GetConnectionStringAs(true)))
            {
                using (NpgsqlCommand cmd = oConn.CreateCommand())
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandText = "usp_EmailReportStateXREF_Save";
                    cmd.Parameters.AddWithValue("@EmailReportID", oEmailReport_StateXREF.EmailReportID);
                    // Only EmailReportID, ConvictionStateID and DLStateRequired reach the
                    // procedure, so changes to the object's other fields are not written.
                    cmd.Parameters.AddWithValue("@ConvictionStateID", oEmailReport_StateXREF.ConvictionStateID);
                    cmd.Parameters.AddWithValue("@DLStateRequired", oEmailReport_StateXREF.DLStateRequired);
                    oConn.Open();
                    cmd.ExecuteNonQuery();
                    // Reached only when ExecuteNonQuery returns without throwing.
                    bSucceed = true;
                    oConn.Close();
                }
            }

            return bSucceed;
        }
    }
}
