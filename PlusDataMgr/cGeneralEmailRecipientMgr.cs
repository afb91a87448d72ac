/*
 * Loads a group's email recipients through a stored procedure and answers whether an address is an
 * active member of a group. EmailBelongsToGroup calls GetEmailRecipients, which maps each result
 * row through MapToDataTransfer, and then filters the whole list in memory. Every membership check
 * therefore runs the procedure and reads every recipient of the group.
 */
using PlusCommon;
using PlusDataTransfer;
using System.Collections.Generic;
using Npgsql;
using System.Linq;
using System.Text;

namespace PlusDataMgr
{
    public class cGeneralEmailRecipientMgr : cDataMgrBase
    {
        public cGeneralEmailRecipientMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Rows keep the procedure's order; a group code with no rows gives an empty list.
        /// </summary>
        public List<cGeneralEmailRecipientDR> GetEmailRecipients(string sGroupCode)
        {
            List<cGeneralEmailRecipientDR> cGERs = new List<cGeneralEmailRecipientDR>();
            using (var sqlConn = GetConnectionBase())
            {
                using (var sqlComm = sqlConn.CreateCommand())
                {
                    sqlComm.CommandText = "usp_GeneralEmailRecipient_GetByGroupCode";
                    sqlComm.CommandType = System.Data.CommandType.StoredProcedure;
                    sqlComm.Parameters.Clear();
                    sqlComm.Parameters.AddWithValue("@GroupCode", sGroupCode);

                    using (var SQLReader = sqlComm.ExecuteReader())
                    {
                        while (SQLReader.Read())
                        {
                            var cGER = MapToDataTransfer(SQLReader);
                            cGERs.Add(cGER);
                        }
                        SQLReader.Close();
                    }
                }

                if (sqlConn.State == System.Data.ConnectionState.Open)
                    sqlConn.Close();
                sqlConn.Dispose();
            }

            return cGERs;
        }

        public bool EmailBelongsToGroup(string sEmail, string sGroupCode)
        {
            bool bBelongs = false;

            List<cGeneralEmailRecipientDR> cGERs = GetEmailRecipients(sGroupCode);
            cGeneralEmailRecipientDR oGER = new cGeneralEmailRecipientDR();
            // The comparison is an exact, case-sensitive string match, so an address differing
            // only in letter case counts as not belonging; inactive rows are skipped and the first
            // remaining match is used.
            oGER = cGERs.Where(e => e.Email == sEmail && e.Active == true).FirstOrDefault();
            // A match whose GeneralEmailRecipientID is not above 0 still gives false, including
            // one whose ID column was NULL and so was never set.
            if (oGER != null && oGER.GeneralEmailRecipientID > 0)
                bBelongs = true;

            return bBelongs;
        }

        /// <summary>
        /// Columns are looked up by name, so a result missing any of the eight names makes
        /// GetOrdinal throw. A NULL column leaves its property at the default instead of reaching
        /// the typed getter, which would throw on NULL.
        /// </summary>
        private cGeneralEmailRecipientDR MapToDataTransfer(NpgsqlDataReader oDataReader)
        {
            var oGER = new cGeneralEmailRecipientDR();

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("GeneralEmailRecipientID")))
                oGER.GeneralEmailRecipientID = oDataReader.GetInt32(oDataReader.GetOrdinal("GeneralEmailRecipientID"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("GroupCode")))
                oGER.GroupCode = oDataReader.GetString(oDataReader.GetOrdinal("GroupCode"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("Email")))
                oGER.Email = oDataReader.GetString(oDataReader.GetOrdinal("Email"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("Active")))
                oGER.Active = oDataReader.GetBoolean(oDataReader.GetOrdinal("Active"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("AddBy")))
                oGER.AddBy = oDataReader.GetInt32(oDataReader.GetOrdinal("AddBy"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("AddDT")))
                oGER.AddDT = oDataReader.GetDateTime(oDataReader.GetOrdinal("AddDT"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("ModBy")))
                oGER.ModBy = oDataReader.GetInt32(oDataReader.GetOrdinal("ModBy"));
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("ModDT")))
                oGER.ModDT = oDataReader.GetDateTime(oDataReader.GetOrdinal("ModDT"));
            return oGER;
        }

    }
}
