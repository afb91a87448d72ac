/*
 * Reads lists of report records from PostgreSQL stored procedures and starts report-generation
 * procedures that hand back a task run detail ID. The five list methods follow one pattern: take a
 * jurisdiction connection from the base class, bind paging, date and name filters, run the
 * procedure, look up the nine column ordinals once, then map each row through
 * PopulateAZReport_GetList into a cAZReportGridData. They differ only in the procedure name, and
 * the to-approve list binds one parameter fewer. The three generate methods run a procedure for
 * its side effects and read an integer back from an in-out parameter seeded with -1. No state is
 * kept between calls.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Npgsql;
using NpgsqlTypes;
using PlusCommon;
using PlusDataTransfer;

namespace PlusDataMgr
{
    /// <summary>
    /// Each public method is self-contained: it takes a fresh connection from GetConnectionJur and
    /// disposes it before returning, and no method writes to a field of this class.
    /// </summary>
    public class cAZReportMgr : cDataMgrBase
    {
        #region AZReport GetList
        /// <summary>
        /// Column positions for the nine-column result shape shared by all five list procedures.
        /// Looking each name up once per result set means the per-row work is only positional
        /// GetValue calls. The struct is passed by value to PopulateAZReport_GetList, so each call
        /// gets its own copy of the nine ints.
        /// </summary>
        private struct AZReport_GetListOrdinals
        {
            public int
                ordAZReportID,
                ordEventLogID,
                ordClientID,
                ordLastName,
                ordFirstName,
                ordReportType,
                ordSendDt,
                ordServiceDt,
                ordAddDt;
        }

        /// <summary>
        /// Forwards the configuration and the jurisdiction connection string to cDataMgrBase, which
        /// supplies GetConnectionJur; nothing else is set up here.
        /// </summary>
        public cAZReportMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Builds one grid row from the reader's current row, so the caller must already have
        /// called Read and got true. The ordinals must come from the same result set. Every value
        /// is fetched as object through GetValue and handed to a cNull converter, so the reader's
        /// typed getters, which throw on DBNull, are never used.
        /// </summary>
        private cAZReportGridData PopulateAZReport_GetList(NpgsqlDataReader oDR, AZReport_GetListOrdinals oOrd)
        {
            cAZReportGridData o_AZReport = new cAZReportGridData();
            // The two 32-bit IDs pass -1 as the second argument to cNull.ToSysInt32.
            o_AZReport.AZReportID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordAZReportID), -1);
            o_AZReport.EventLogID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordEventLogID), -1);
            // ClientID is converted as a 64-bit value, unlike the two IDs above, and through the
            // one-argument overload with no -1 passed.
            o_AZReport.ClientID = cNull.ToSysInt64(oDR.GetValue(oOrd.ordClientID));
            o_AZReport.LastName = cNull.ToSysString(oDR.GetValue(oOrd.ordLastName));
            o_AZReport.FirstName = cNull.ToSysString(oDR.GetValue(oOrd.ordFirstName));
            o_AZReport.ReportType = cNull.ToSysString(oDR.GetValue(oOrd.ordReportType));
            o_AZReport.SendDt = cNull.ToSysDateTime(oDR.GetValue(oOrd.ordSendDt));
            o_AZReport.ServiceDt = cNull.ToSysDateTime(oDR.GetValue(oOrd.ordServiceDt));
            o_AZReport.AddDt = cNull.ToSysDateTime(oDR.GetValue(oOrd.ordAddDt));

            return o_AZReport;
        }

        /// <summary>
        /// Returns one page of failed reports from usp_AZReport_FailedList. Paging is not done
        /// here: iCurrentPage and iPageSize are passed through as they are, and the list holds
        /// whatever rows the procedure returns, empty if none match. How each filter (date range,
        /// client ID, names, service and send dates) narrows the result is up to the procedure.
        /// </summary>
        public virtual List<cAZReportGridData> GetAZReportFailedList(Int32 iCurrentPage, Int32 iPageSize, DateTime dBeginDT, DateTime dEndDT, String sClientID, String sFirstName, String sLastName, DateTime dServiceDt, DateTime dSendDt)
        {
            List<cAZReportGridData> lstData = new List<cAZReportGridData>();

            // ExecuteReader below needs an open connection, so the connection returned by
            // GetConnectionJur must already be open.
            using (NpgsqlConnection oDBConnection = GetConnectionJur())
            {
                using (NpgsqlCommand oDBCommand = new NpgsqlCommand())
                {
                    // With CommandType.StoredProcedure, CommandText holds only the procedure name,
                    // and Npgsql builds the call from the bound parameters.
                    oDBCommand.CommandType = CommandType.StoredProcedure;
                    oDBCommand.CommandText = "usp_AZReport_FailedList";
                    oDBCommand.Connection = oDBConnection;

                    oDBCommand.Parameters.AddWithValue("@CurrentPage", iCurrentPage);
                    oDBCommand.Parameters.AddWithValue("@PageSize", iPageSize);
                    // DateTime filters go through cNull.ToDB before binding, while the string
                    // filters below are bound unchanged.
                    oDBCommand.Parameters.AddWithValue("@BeginDT", cNull.ToDB(dBeginDT));
                    oDBCommand.Parameters.AddWithValue("@EndDT", cNull.ToDB(dEndDT));
                    oDBCommand.Parameters.AddWithValue("@ClientID", sClientID);
                    oDBCommand.Parameters.AddWithValue("@FirstName", sFirstName);
                    oDBCommand.Parameters.AddWithValue("@LastName", sLastName);
                    oDBCommand.Parameters.AddWithValue("@ServiceDt", cNull.ToDB(dServiceDt));
                    oDBCommand.Parameters.AddWithValue("@SendDt", cNull.ToDB(dSendDt));

                    // CloseConnection ties the connection to the reader: closing or disposing the
                    // reader also closes the connection, so the later oDBConnection.Close runs on
                    // a connection that is already closed, which ADO.NET permits.
                    using (NpgsqlDataReader oDR = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            AZReport_GetListOrdinals oOrd = new AZReport_GetListOrdinals();
                            // GetOrdinal throws if a column is missing, so the procedure must
                            // return all nine names. A renamed column therefore fails here, before
                            // any row is read, rather than partway through the loop.
                            oOrd.ordAZReportID = oDR.GetOrdinal("AZReportID");
                            oOrd.ordEventLogID = oDR.GetOrdinal("EventLogID");
                            oOrd.ordClientID = oDR.GetOrdinal("ClientID");
                            oOrd.ordLastName = oDR.GetOrdinal("LastName");
                            oOrd.ordFirstName = oDR.GetOrdinal("FirstName");
                            oOrd.ordReportType = oDR.GetOrdinal("ReportType");
                            oOrd.ordSendDt = oDR.GetOrdinal("SendDt");
                            oOrd.ordServiceDt = oDR.GetOrdinal("ServiceDt");
                            oOrd.ordAddDt = oDR.GetOrdinal("AddDt");
                            

                            // Each Read moves to the next row. The loop ends when the result set
                            // is exhausted, which leaves lstData empty when there are zero rows.
                            while (oDR.Read())
                            {
                                lstData.Add(PopulateAZReport_GetList(oDR, oOrd));
                            }
                        }
                        oDR.Close();
                    }

                }

                oDBConnection.Close();
            }

            return lstData;
        }

        /// <summary>
        /// Same flow as GetAZReportFailedList but against usp_AZReport_NotSentList. The parameters
        /// and result columns must stay in step with that method, because both feed the same
        /// PopulateAZReport_GetList.
        /// </summary>
        public virtual List<cAZReportGridData> GetAZReportNotSentList(Int32 iCurrentPage, Int32 iPageSize, DateTime dBeginDT, DateTime dEndDT, String sClientID, String sFirstName, String sLastName, DateTime dServiceDt, DateTime dSendDt)
        {
            List<cAZReportGridData> lstData = new List<cAZReportGridData>();

            using (NpgsqlConnection oDBConnection = GetConnectionJur())
            {
                using (NpgsqlCommand oDBCommand = new NpgsqlCommand())
                {
                    oDBCommand.CommandType = CommandType.StoredProcedure;
                    oDBCommand.CommandText = "usp_AZReport_NotSentList";
                    oDBCommand.Connection = oDBConnection;

                    oDBCommand.Parameters.AddWithValue("@CurrentPage", iCurrentPage);
                    oDBCommand.Parameters.AddWithValue("@PageSize", iPageSize);
                    oDBCommand.Parameters.AddWithValue("@BeginDT", cNull.ToDB(dBeginDT));
                    oDBCommand.Parameters.AddWithValue("@EndDT", cNull.ToDB(dEndDT));
                    oDBCommand.Parameters.AddWithValue("@ClientID", sClientID);
                    oDBCommand.Parameters.AddWithValue("@FirstName", sFirstName);
                    oDBCommand.Parameters.AddWithValue("@LastName", sLastName);
                    oDBCommand.Parameters.AddWithValue("@ServiceDt", cNull.ToDB(dServiceDt));
                    oDBCommand.Parameters.AddWithValue("@SendDt", cNull.ToDB(dSendDt));

                    using (NpgsqlDataReader oDR = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            // This ordinal block is repeated in each list method. A field added to
                            // AZReport_GetListOrdinals must be looked up here and in the four
                            // other copies, or it keeps its default 0 and silently reads column 0.
                            AZReport_GetListOrdinals oOrd = new AZReport_GetListOrdinals();
                            oOrd.ordAZReportID = oDR.GetOrdinal("AZReportID");
                            oOrd.ordEventLogID = oDR.GetOrdinal("EventLogID");
                            oOrd.ordClientID = oDR.GetOrdinal("ClientID");
                            oOrd.ordLastName = oDR.GetOrdinal("LastName");
                            oOrd.ordFirstName = oDR.GetOrdinal("FirstName");
                            oOrd.ordReportType = oDR.GetOrdinal("ReportType");
                            oOrd.ordSendDt = oDR.GetOrdinal("SendDt");
                            oOrd.ordServiceDt = oDR.GetOrdinal("ServiceDt");
                            oOrd.ordAddDt = oDR.GetOrdinal("AddDt");


                            while (oDR.Read())
                            {
                                lstData.Add(PopulateAZReport_GetList(oDR, oOrd));
                            }
                        }
                        oDR.Close();
                    }
                }

                oDBConnection.Close();
            }

            return lstData;
        }

        /// <summary>
        /// Sent reports from usp_AZReport_SentList, with the same parameters, columns and row
        /// mapping as the failed and not-sent lists.
        /// </summary>
        public virtual List<cAZReportGridData> GetAZReportSentList(Int32 iCurrentPage, Int32 iPageSize, DateTime dBeginDT, DateTime dEndDT, String sClientID, String sFirstName, String sLastName, DateTime dServiceDt, DateTime dSendDt)
        {
            List<cAZReportGridData> lstData = new List<cAZReportGridData>();

            using (NpgsqlConnection oDBConnection = GetConnectionJur())
            {
                using (NpgsqlCommand oDBCommand = new NpgsqlCommand())
                {
                    oDBCommand.CommandType = CommandType.StoredProcedure;
                    oDBCommand.CommandText = "usp_AZReport_SentList";
                    oDBCommand.Connection = oDBConnection;

                    oDBCommand.Parameters.AddWithValue("@CurrentPage", iCurrentPage);
                    oDBCommand.Parameters.AddWithValue("@PageSize", iPageSize);
                    oDBCommand.Parameters.AddWithValue("@BeginDT", cNull.ToDB(dBeginDT));
                    oDBCommand.Parameters.AddWithValue("@EndDT", cNull.ToDB(dEndDT));
                    oDBCommand.Parameters.AddWithValue("@ClientID", sClientID);
                    oDBCommand.Parameters.AddWithValue("@FirstName", sFirstName);
                    oDBCommand.Parameters.AddWithValue("@LastName", sLastName);
                    oDBCommand.Parameters.AddWithValue("@ServiceDt", cNull.ToDB(dServiceDt));
                    oDBCommand.Parameters.AddWithValue("@SendDt", cNull.ToDB(dSendDt));

                    using (NpgsqlDataReader oDR = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            AZReport_GetListOrdinals oOrd = new AZReport_GetListOrdinals();
                            oOrd.ordAZReportID = oDR.GetOrdinal("AZReportID");
                            oOrd.ordEventLogID = oDR.GetOrdinal("EventLogID");
                            oOrd.ordClientID = oDR.GetOrdinal("ClientID");
                            oOrd.ordLastName = oDR.GetOrdinal("LastName");
                            oOrd.ordFirstName = oDR.GetOrdinal("FirstName");
                            oOrd.ordReportType = oDR.GetOrdinal("ReportType");
                            oOrd.ordSendDt = oDR.GetOrdinal("SendDt");
                            oOrd.ordServiceDt = oDR.GetOrdinal("ServiceDt");
                            oOrd.ordAddDt = oDR.GetOrdinal("AddDt");


                            while (oDR.Read())
                            {
                                lstData.Add(PopulateAZReport_GetList(oDR, oOrd));
                            }
                        }
                        oDR.Close();
                    }
                }
                oDBConnection.Close();
            }

            return lstData;
        }

        /// <summary>
        /// Held reports from usp_AZReport_HeldList, identical in shape to the other list methods.
        /// </summary>
        public virtual List<cAZReportGridData> GetAZReportHeldList(Int32 iCurrentPage, Int32 iPageSize, DateTime dBeginDT, DateTime dEndDT, String sClientID, String sFirstName, String sLastName, DateTime dServiceDt, DateTime dSendDt)
        {
            List<cAZReportGridData> lstData = new List<cAZReportGridData>();

            using (NpgsqlConnection oDBConnection = GetConnectionJur())
            {
                using (NpgsqlCommand oDBCommand = new NpgsqlCommand())
                {
                    oDBCommand.CommandType = CommandType.StoredProcedure;
                    oDBCommand.CommandText = "usp_AZReport_HeldList";
                    oDBCommand.Connection = oDBConnection;

                    oDBCommand.Parameters.AddWithValue("@CurrentPage", iCurrentPage);
                    oDBCommand.Parameters.AddWithValue("@PageSize", iPageSize);
                    oDBCommand.Parameters.AddWithValue("@BeginDT", cNull.ToDB(dBeginDT));
                    oDBCommand.Parameters.AddWithValue("@EndDT", cNull.ToDB(dEndDT));
                    oDBCommand.Parameters.AddWithValue("@ClientID", sClientID);
                    oDBCommand.Parameters.AddWithValue("@FirstName", sFirstName);
                    oDBCommand.Parameters.AddWithValue("@LastName", sLastName);
                    oDBCommand.Parameters.AddWithValue("@ServiceDt", cNull.ToDB(dServiceDt));
                    oDBCommand.Parameters.AddWithValue("@SendDt", cNull.ToDB(dSendDt));

                    using (NpgsqlDataReader oDR = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            AZReport_GetListOrdinals oOrd = new AZReport_GetListOrdinals();
                            oOrd.ordAZReportID = oDR.GetOrdinal("AZReportID");
                            oOrd.ordEventLogID = oDR.GetOrdinal("EventLogID");
                            oOrd.ordClientID = oDR.GetOrdinal("ClientID");
                            oOrd.ordLastName = oDR.GetOrdinal("LastName");
                            oOrd.ordFirstName = oDR.GetOrdinal("FirstName");
                            oOrd.ordReportType = oDR.GetOrdinal("ReportType");
                            oOrd.ordSendDt = oDR.GetOrdinal("SendDt");
                            oOrd.ordServiceDt = oDR.GetOrdinal("ServiceDt");
                            oOrd.ordAddDt = oDR.GetOrdinal("AddDt");


                            while (oDR.Read())
                            {
                                lstData.Add(PopulateAZReport_GetList(oDR, oOrd));
                            }
                        }
                        oDR.Close();
                    }
                }

                oDBConnection.Close();
            }

            return lstData;
        }

        public virtual List<cAZReportGridData> GetAZReportToApproveList(Int32 iCurrentPage, Int32 iPageSize, DateTime dBeginDT, DateTime dEndDT, String sClientID, String sFirstName, String sLastName, DateTime dServiceDt, DateTime dSendDt)
        {
            List<cAZReportGridData> lstData = new List<cAZReportGridData>();

            using (NpgsqlConnection oDBConnection = GetConnectionJur())
            {
                using (NpgsqlCommand oDBCommand = new NpgsqlCommand())
                {
                    oDBCommand.CommandType = CommandType.StoredProcedure;
                    oDBCommand.CommandText = "usp_AZReport_ToApproveList";
                    oDBCommand.Connection = oDBConnection;

                    oDBCommand.Parameters.AddWithValue("@CurrentPage", iCurrentPage);
                    oDBCommand.Parameters.AddWithValue("@PageSize", iPageSize);
                    oDBCommand.Parameters.AddWithValue("@BeginDT", cNull.ToDB(dBeginDT));
                    oDBCommand.Parameters.AddWithValue("@EndDT", cNull.ToDB(dEndDT));
                    oDBCommand.Parameters.AddWithValue("@ClientID", sClientID);
                    oDBCommand.Parameters.AddWithValue("@FirstName", sFirstName);
                    oDBCommand.Parameters.AddWithValue("@LastName", sLastName);
                    oDBCommand.Parameters.AddWithValue("@ServiceDt", cNull.ToDB(dServiceDt));

                    using (NpgsqlDataReader oDR = oDBCommand.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            AZReport_GetListOrdinals oOrd = new AZReport_GetListOrdinals();
                            oOrd.ordAZReportID = oDR.GetOrdinal("AZReportID");
                            oOrd.ordEventLogID = oDR.GetOrdinal("EventLogID");
                            oOrd.ordClientID = oDR.GetOrdinal("ClientID");
                            oOrd.ordLastName = oDR.GetOrdinal("LastName");
                            oOrd.ordFirstName = oDR.GetOrdinal("FirstName");
                            oOrd.ordReportType = oDR.GetOrdinal("ReportType");
                            oOrd.ordSendDt = oDR.GetOrdinal("SendDt");
                            oOrd.ordServiceDt = oDR.GetOrdinal("ServiceDt");
                            oOrd.ordAddDt = oDR.GetOrdinal("AddDt");


                            while (oDR.Read())
                            {
                                lstData.Add(PopulateAZReport_GetList(oDR, oOrd));
                            }
                        }
                        oDR.Close();
                    }
                }

                oDBConnection.Close();
            }

            return lstData;
        }
        #endregion

        #region Generate Reports
        public Int32 GenerateELDetailTamperReport(Int64 iJurisdictionID, Int64 iEventLogDetailID)
        {
            Int32 iTaskRunDetailID = -1;

            using (NpgsqlConnection oDBConnection = GetConnectionJur())
            {
                using (NpgsqlCommand oDBCommand = new NpgsqlCommand())
                {
                    oDBCommand.CommandType = CommandType.StoredProcedure;
                    oDBCommand.CommandText = "usp_AZReportTamper";
                    oDBCommand.Connection = oDBConnection;

                    oDBCommand.Parameters.AddWithValue("@JurisdictionID", iJurisdictionID);
                    oDBCommand.Parameters.AddWithValue("@EventLogDetailID", iEventLogDetailID);
                    // The parameter is declared as NpgsqlDbType.Integer explicitly, because it is read
                    // back as Int32. The procedure's parameter must be an int OUTPUT parameter.
                    oDBCommand.Parameters.Add("@TaskRunDetailID", NpgsqlDbType.Integer);
                    oDBCommand.Parameters["@TaskRunDetailID"].Direction = System.Data.ParameterDirection.InputOutput;
                    // Seeding with -1 gives the in-out parameter a defined input value; after
                    // execution it holds whatever the procedure returned.
                    oDBCommand.Parameters["@TaskRunDetailID"].Value = iTaskRunDetailID;

                    // ExecuteNonQuery is used because only the output parameter matters; any rows
                    // the procedure produces are discarded.
                    oDBCommand.ExecuteNonQuery();
                    // The value is unboxed straight to Int32, so a DBNull or a non-int output
                    // throws InvalidCastException instead of yielding -1.
                    iTaskRunDetailID = (Int32)oDBCommand.Parameters["@TaskRunDetailID"].Value;
                }

                oDBConnection.Close();
            }

            return iTaskRunDetailID;
        }

        public Int32 GenerateELDetailTamperReport(Int64 iJurisdictionID, Int64 iEventLogDetailID, Int32 iWebUserID)
        {
            Int32 iTaskRunDetailID = -1;

            using (NpgsqlConnection oDBConnection = GetConnectionJur())
            {
                using (NpgsqlCommand oDBCommand = new NpgsqlCommand())
                {
                    oDBCommand.CommandType = CommandType.StoredProcedure;
                    oDBCommand.CommandText = "usp_AZReportTamper";
                    oDBCommand.Connection = oDBConnection;

                    oDBCommand.Parameters.AddWithValue("@JurisdictionID", iJurisdictionID);
                    oDBCommand.Parameters.AddWithValue("@EventLogDetailID", iEventLogDetailID);
                    oDBCommand.Parameters.AddWithValue("@WebUserID", iWebUserID);
                    oDBCommand.Parameters.Add("@TaskRunDetailID", NpgsqlDbType.Integer);
                    oDBCommand.Parameters["@TaskRunDetailID"].Direction = System.Data.ParameterDirection.InputOutput;
                    oDBCommand.Parameters["@TaskRunDetailID"].Value = iTaskRunDetailID;

                    oDBCommand.ExecuteNonQuery();
                    iTaskRunDetailID = (Int32)oDBCommand.Parameters["@TaskRunDetailID"].Value;
                }

                oDBConnection.Close();
            }

            return iTaskRunDetailID;
        }

        public Int32 GenerateELRealTimeTamperReport(Int64 iJurisdictionID, Int64 iEventLogRealTimeID, Int32 iWebUserID, Int32 iEvntJurID = -1)
        {
            Int32 iTaskRunDetailID = -1;

            using (NpgsqlConnection oDBConnection = GetConnectionJur())
            {
                using (NpgsqlCommand oDBCommand = new NpgsqlCommand())
                {
                    oDBCommand.CommandType = CommandType.StoredProcedure;
                    oDBCommand.CommandText = "usp_AZReportTamper_RealTime";
                    oDBCommand.Connection = oDBConnection;

                    oDBCommand.Parameters.AddWithValue("@JurisdictionID", iJurisdictionID);
                    oDBCommand.Parameters.AddWithValue("@EventLogRealTimeID", iEventLogRealTimeID);
                    oDBCommand.Parameters.AddWithValue("@WebUserID", iWebUserID);
                    oDBCommand.Parameters.Add("@TaskRunDetailID", NpgsqlDbType.Integer);
                    oDBCommand.Parameters["@TaskRunDetailID"].Direction = System.Data.ParameterDirection.InputOutput;
                    oDBCommand.Parameters["@TaskRunDetailID"].Value = iTaskRunDetailID;
                    oDBCommand.Parameters.AddWithValue("@EventJurID", iEvntJurID);

                    oDBCommand.ExecuteNonQuery();
                    // Unboxed to Int32 as in GenerateELDetailTamperReport, so a null or non-int
                    // output throws in the same way.
                    iTaskRunDetailID = (Int32)oDBCommand.Parameters["@TaskRunDetailID"].Value;
                }

                oDBConnection.Close();
            }

            return iTaskRunDetailID;
        }
        #endregion
    }
}
