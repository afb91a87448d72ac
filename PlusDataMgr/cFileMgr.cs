/*
 * Reads and updates the file reupload queue through two stored procedures on connections from
 * GetConnectionBase. GetReuploadListData returns each queued entry as a tuple of queue ID, file
 * area and file name. updateReuploadListItemAsReuploaded records, for one queue ID, the terminal
 * and time of its reupload. The methods share no state; each builds its own command with a
 * 60-second timeout and closes its connection before returning.
 */
using System;
using System.Collections.Generic;
using PlusCommon;
using PlusDataTransfer;
using Npgsql;


namespace PlusDataMgr
{
    /// <summary>
    /// cFileMgr does the database processing for the file reupload queue
    /// </summary>
    public class cFileMgr : cDataMgrBase
    {
        public cFileMgr(cConfigInfo oConfigInfo,
                        string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        #region ReuploadQueue
        /// <summary>
        /// Runs the update as a non-query and discards the affected-row count, so nothing here
        /// reports whether a row with that queue ID existed.
        /// </summary>
        public void updateReuploadListItemAsReuploaded(int iReuploadQueueID, int TerminalID, DateTimeOffset ReuploadDate)
        {
            using (NpgsqlConnection sqlConn = GetConnectionBase())
            {
                using (NpgsqlCommand sqlComm = new NpgsqlCommand())
                {
                    sqlComm.CommandType = System.Data.CommandType.StoredProcedure;
                    sqlComm.CommandText = "usp_ReuploadList_Update_Reuploaded";
                    sqlComm.Connection = sqlConn;
                    sqlComm.CommandTimeout = 60;
                    sqlComm.Parameters.AddWithValue("@ReuploadQueueID", iReuploadQueueID);
                    sqlComm.Parameters.AddWithValue("@TerminalID", TerminalID);
                    sqlComm.Parameters.AddWithValue("@ReuploadDate", ReuploadDate);
                    sqlComm.ExecuteNonQuery();
                }
                sqlConn.Close();
            }
        }

        public List<Tuple<int, int, string>> GetReuploadListData()
        {
            List<Tuple<int, int, string>> reuploadListData = new List<Tuple<int, int, string>>();

            using (NpgsqlConnection sqlConn = GetConnectionBase())
            {
                using (NpgsqlCommand sqlComm = new NpgsqlCommand())
                {
                    sqlComm.CommandType = System.Data.CommandType.StoredProcedure;
                    sqlComm.CommandText = "usp_ReuploadList_Get";
                    sqlComm.Connection = sqlConn;
                    sqlComm.CommandTimeout = 60;
                    // CloseConnection closes the connection when the reader is closed, so the
                    // Close after this block finds it already closed.
                    using (NpgsqlDataReader oDataReader = sqlComm.ExecuteReader(System.Data.CommandBehavior.CloseConnection))
                    {
                        if (oDataReader != null)
                        {
                            while (oDataReader.Read())
                            {
                                int iReuploadQueueID = 0;
                                int iFileArea = 0;
                                string sFileName = "0";

                                // Columns are read by name, so the procedure must return
                                // ReuploadQueueID, FileArea and FileName; -1 is passed as the
                                // fallback for both integer fields.
                                iReuploadQueueID = cNull.ToSysInt32(oDataReader.GetValue(oDataReader.GetOrdinal("ReuploadQueueID")), -1);
                                iFileArea = cNull.ToSysInt32(oDataReader.GetValue(oDataReader.GetOrdinal("FileArea")), -1);
                                sFileName = cNull.ToSysString(oDataReader.GetValue(oDataReader.GetOrdinal("FileName")));

                                // Item1 is the queue ID, Item2 the file area and Item3 the file
                                // name.
                                reuploadListData.Add(new Tuple<int, int, string>(iReuploadQueueID, iFileArea, sFileName));
                            }
                        }
                        oDataReader.Close();
                    }
                }
                sqlConn.Close();
            }

            return reuploadListData;
        }
        #endregion
    }
}
