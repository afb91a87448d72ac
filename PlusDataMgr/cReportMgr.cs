/*
 * Runs PostgreSQL stored procedures through Npgsql and turns each result row into a report or
 * document transfer object. Each method follows the same path: get a fresh connection from a
 * cDataMgrBase helper, build a stored-procedure command with named parameters, read the rows, and
 * close the reader and connection before returning. The methods share no state beyond what the
 * constructor passes to cDataMgrBase, so they can be called in any order. An empty result has a
 * different outcome per method: the five list methods return an empty list, GetCompletableReport
 * returns null, and GetClientCompletedReport returns an object left at its defaults. Those five
 * list methods are virtual, so a subclass can replace any of them.
 */
using System.Collections.Generic;
using PlusCommon;
using PlusDataMgr.PlusAdminContext;
using PlusDataTransfer;
using PlusDataMgr.PlusBaseContext;
using Npgsql;
using System.Data;

namespace PlusDataMgr
{
	/// <summary>
	/// Report and document lookups. Each method reads from either the jurisdiction or the base
	/// database, depending on where its procedure lives.
	/// </summary>
	public class cReportMgr : cDataMgrBase
    {
        /// <summary>
        /// Passes both arguments to cDataMgrBase unchanged; this class declares no fields of its
        /// own.
        /// </summary>
        public cReportMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }
   
        /// <summary>
        /// Lists the documents for one appointment, including signature and completion flags for
        /// both client and technician. The list is empty when there are none.
        /// </summary>
        public virtual List<cDocument_GetListByApptDR> GetReportsByAppt(int iAppointmentID, int languageID)
        {
            List<cDocument_GetListByApptDR> oList = new List<cDocument_GetListByApptDR>();

            // The using blocks dispose the reader, command and connection even when ExecuteReader
            // or a column read throws, so a failed call does not leave the connection open.
            using (NpgsqlConnection oConn = GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Report_GetListByAppt";
                    oCmd.Connection = oConn;
                    oCmd.Parameters.AddWithValue("@LanguageID", languageID);
                    oCmd.Parameters.AddWithValue("@AppointmentID", iAppointmentID);

                    // With CommandBehavior.CloseConnection, closing or disposing the reader also
                    // closes oConn, so the connection is released when the reader block ends.
                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            while (oDR.Read())
                            {
                                cDocument_GetListByApptDR oItem = new cDocument_GetListByApptDR();

                                // -1 is the fallback passed to cNull.ToSysInt32, so callers should
                                // read a ReportID of -1 as no usable ID, not as a real report.
                                oItem.ReportID = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("ReportID")), -1);
                                oItem.RptName = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("RptName")));                               
                                // Copies is read as a byte, so the stored value must fit in 0-255.
                                oItem.Copies = cNull.ToSysByte(oDR.GetValue(oDR.GetOrdinal("Copies")));
                                oItem.ForcePrint = cNull.ToSysBoolean(oDR.GetValue(oDR.GetOrdinal("ForcePrint")));

                                oItem.ClientSignature = cNull.ToSysBoolean(oDR.GetValue(oDR.GetOrdinal("ClientSignature")));
                                oItem.ClientCompleted = cNull.ToSysBoolean(oDR.GetValue(oDR.GetOrdinal("ClientCompleted")));
                                // Both completion dates go through ToSysDateTime, so they arrive
                                // as non-nullable DateTime values; GetClientCompletedReport uses
                                // ToNDateTime instead and keeps a NULL date as null.
                                oItem.ClientCompletedDate = cNull.ToSysDateTime(oDR.GetValue(oDR.GetOrdinal("ClientCompletedDate")));
                                oItem.TechSignature = cNull.ToSysBoolean(oDR.GetValue(oDR.GetOrdinal("TechSignature")));
                                oItem.TechCompleted = cNull.ToSysBoolean(oDR.GetValue(oDR.GetOrdinal("TechCompleted")));
                                oItem.TechCompletedDate = cNull.ToSysDateTime(oDR.GetValue(oDR.GetOrdinal("TechCompletedDate")));

                                // Items are added in the order the procedure returns them; nothing
                                // here sorts, filters or removes duplicates.
                                oList.Add(oItem);
                            }
                        }

                        oDR.Close();
                    }
                }

                oConn.Close();
            }

            return oList;
        }

        /// <summary>
        /// -1 for region or location is passed straight through as a parameter value. Language 1 is
        /// the default.
        /// </summary>
        public virtual List<cDocument_GetListByServiceDR> GetReportsByService(
            int iServiceID, int iRegionID = -1, int iLocationID = -1, int languageID = 1)
        {
            // Only ReportID, RptName and Copies are filled for each row; all other properties of
            // cDocument_GetListByServiceDR keep their defaults.
            List<cDocument_GetListByServiceDR> oList = new List<cDocument_GetListByServiceDR>();

            using (NpgsqlConnection oConn = GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Report_GetListByService";
                    oCmd.Connection = oConn;
                    // Example: GetReportsByService(7) sends ServiceID 7, RegionID -1, LocationID
                    // -1 and LanguageID 1.
                    oCmd.Parameters.AddWithValue("@ServiceID", iServiceID);
                    oCmd.Parameters.AddWithValue("@RegionID", iRegionID);
                    oCmd.Parameters.AddWithValue("@LocationID", iLocationID);
                    oCmd.Parameters.AddWithValue("@LanguageID", languageID);

                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            while (oDR.Read())
                            {
                                cDocument_GetListByServiceDR oItem = new cDocument_GetListByServiceDR();

                                oItem.ReportID = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("ReportID")), -1);
                                oItem.RptName = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("RptName")));
                                oItem.Copies = cNull.ToSysByte(oDR.GetValue(oDR.GetOrdinal("Copies")));

                                oList.Add(oItem);
                            }
                        }

                        oDR.Close();
                    }
                }

                oConn.Close();
            }

            return oList;
        }

        /// <summary>
        /// A null serviceID is sent as -1.
        /// </summary>
        public virtual List<cReport_ListDR> GetDocumentsByServiceLocation(int? serviceID, int locationID, int languageID)
        {
            List<cReport_ListDR> oList = new List<cReport_ListDR>();

            // Unlike the two methods above, this one reads from the base database.
            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Document_GetList_ByServiceLocation";
                    oCmd.Connection = oConn;
                    // Example: a null serviceID is sent as -1, and a serviceID of 4 is sent as 4.
                    oCmd.Parameters.AddWithValue("@ServiceID", serviceID.GetValueOrDefault(-1));
                    oCmd.Parameters.AddWithValue("@LocationID", locationID);
                    oCmd.Parameters.AddWithValue("@LanguageID", languageID);

                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            while (oDR.Read())
                            {
                                // Items are built as cDocument_GetListByApptDR but added to a
                                // List<cReport_ListDR>, so that type has to derive from
                                // cReport_ListDR for this to compile.
                                cDocument_GetListByApptDR oItem = new cDocument_GetListByApptDR();

                                // Only four fields are set here. Copies, ForcePrint and the
                                // completion flags and dates keep the defaults of
                                // cDocument_GetListByApptDR.
                                oItem.ReportID = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("ReportID")), -1);
                                oItem.RptName = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("RptName")));
                                oItem.ClientSignature = cNull.ToSysBoolean(oDR.GetValue(oDR.GetOrdinal("ClientSignature")));
                                oItem.TechSignature = cNull.ToSysBoolean(oDR.GetValue(oDR.GetOrdinal("TechSignature")));

                                oList.Add(oItem);
                            }
                        }

                        oDR.Close();
                    }
                }

                oConn.Close();
            }

            return oList;
        }

        /// <summary>
        /// Lists the reports for one location as seen by one web user, in the given language, from
        /// the base database. The list is empty when the procedure returns no rows.
        /// </summary>
        public virtual List<cReport_ListDR> GetReportsByLocation(int locationID, int webUserID, int languageID)
        {
            List<cReport_ListDR> oList = new List<cReport_ListDR>();

            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    // The procedure name is qualified with its database, so the call resolves to
                    // that database whichever catalog the connection opens on.
                    oCmd.CommandText = "bridevel_plus_base.dbo.usp_Report_List";
                    oCmd.Connection = oConn;

                    oCmd.Parameters.AddWithValue("@WebUserId", webUserID);
                    oCmd.Parameters.AddWithValue("@LocationID", locationID);
                    oCmd.Parameters.AddWithValue("@LanguageID", languageID);

                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            while (oDR.Read())
                            {
                                cReport_ListDR oItem = new cReport_ListDR();

                                oItem.ReportID = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("ReportID")), -1);
                                oItem.RptName = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("RptName")));
                                // RptFile and FileType are filled here but not by the appointment
                                // and service lists above, so only these results carry the file
                                // details.
                                oItem.RptFile = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("RptFile")));
                                oItem.FileType = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("FileType")));

                                oList.Add(oItem);
                            }
                        }

                        oDR.Close();
                    }
                }

                oConn.Close();
            }

            return oList;
        }

        /// <summary>
        /// Every filter except the conviction state defaults to -1, and the procedure receives
        /// those values unchanged.
        /// </summary>
        public virtual List<cReport_ListDR> GetReportsByRegionsAndService(int iConvStateRegionID, int iConvCountyRegionID = -1, 
            int iConvCourtRegionID = -1, int iDLStateRegionID = -1, 
            int iServiceID = -1, int iLanguageID = 1, int iLocationID = -1,
            int iAppointmentID = -1, long iClientID = -1, long iVehicleID = -1)
        {
            // Example: GetReportsByRegionsAndService(3, iServiceID: 9) sends ConvStateRegionID 3,
            // ServiceID 9 and LanguageID 1, and -1 for the other seven filters.
            List<cReport_ListDR> oList = new List<cReport_ListDR>();

            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_ReportsByRegionService_Get";
                    oCmd.Connection = oConn;
                    oCmd.Parameters.AddWithValue("@ConvStateRegionID", iConvStateRegionID);
                    oCmd.Parameters.AddWithValue("@ConvCountyRegionID", iConvCountyRegionID);
                    oCmd.Parameters.AddWithValue("@ConvCourtRegionID", iConvCourtRegionID);
                    oCmd.Parameters.AddWithValue("@DLStateRegionID", iDLStateRegionID);
                    oCmd.Parameters.AddWithValue("@ServiceID", iServiceID);
                    oCmd.Parameters.AddWithValue("@LanguageID", iLanguageID);
                    oCmd.Parameters.AddWithValue("@LocationID", iLocationID);
                    oCmd.Parameters.AddWithValue("@AppointmentID", iAppointmentID);
                    // ClientID and VehicleID are long here, so AddWithValue sends them as 64-bit
                    // values, while the other filters go as 32-bit ints.
                    oCmd.Parameters.AddWithValue("@ClientID", iClientID);
                    oCmd.Parameters.AddWithValue("@VehicleID", iVehicleID);

                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            while (oDR.Read())
                            {
                                cReport_ListDR oItem = new cReport_ListDR();

                                oItem.ReportID = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("ReportID")), -1);
                                oItem.RptName = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("RptName")));
                                oItem.RptFile = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("RptFile")));
                                oItem.FileType = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("FileType")));

                                oItem.FileType = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("FileType")));

                                // Only the two signature flags are read. The completion flags and
                                // dates stay at their defaults in these results.
                                oItem.ClientSignature = cNull.ToSysBoolean(oDR.GetValue(oDR.GetOrdinal("ClientSignature")));
                                oItem.TechSignature = cNull.ToSysBoolean(oDR.GetValue(oDR.GetOrdinal("TechSignature")));

                                oList.Add(oItem);
                            }
                        }

                        oDR.Close();
                    }
                }

                oConn.Close();
            }

            return oList;
        }

        /// <summary>
        /// Returns null when the procedure yields no row, so callers must null-check. Only the
        /// first row is read.
        /// </summary>
        public cCompletableReportDR GetCompletableReport(long iClientID, int iReportID, int iLocationID, int iServiceID, 
            int iAppointmentID = 0, int iRegionID = 0, long iVehicleID = 0)
        {
            // oItem is assigned only inside the dr.Read() branch, so null tells the caller that no
            // row came back.
            cCompletableReportDR oItem = null;

            using (NpgsqlConnection conn = GetConnectionBase())
            {
                using (NpgsqlCommand cmd = conn.CreateCommand())
                {
                    cmd.CommandText = "usp_CompletableReport_Get";
                    cmd.CommandType = CommandType.StoredProcedure;

                    cmd.Parameters.Clear();
                    // The optional appointment, region and vehicle arguments default to 0 here,
                    // not -1 as in the list methods, so an unspecified filter reaches the
                    // procedure as 0.
                    cmd.Parameters.AddWithValue("@ClientID", iClientID);
                    cmd.Parameters.AddWithValue("@ReportID", iReportID);
                    cmd.Parameters.AddWithValue("@LocationID", iLocationID);
                    cmd.Parameters.AddWithValue("@RegionID", iRegionID);
                    cmd.Parameters.AddWithValue("@ServiceID", iServiceID);
                    cmd.Parameters.AddWithValue("@AppointmentID", iAppointmentID);
                    cmd.Parameters.AddWithValue("@VehicleID", iVehicleID);                    

                    // This reader is opened without CloseConnection, so the connection is closed
                    // explicitly below.
                    using (NpgsqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {                         
                            oItem = new cCompletableReportDR();
                            oItem.ClientSignature = cNull.ToSysBoolean(dr.GetValue(dr.GetOrdinal("ClientSignature")));
                            // The completion flags are converted via ToString(), while the
                            // signature flags pass the SQL value directly. Both end up in
                            // cNull.ToSysBoolean.
                            oItem.ClientCompleted = cNull.ToSysBoolean(dr.GetValue(dr.GetOrdinal("ClientCompleted")).ToString());
                            oItem.ClientCompletedDate = cNull.ToSysDateTime(dr.GetValue(dr.GetOrdinal("ClientCompletedDate")));

                            oItem.TechSignature = cNull.ToSysBoolean(dr.GetValue(dr.GetOrdinal("TechSignature")));
                            oItem.TechCompleted = cNull.ToSysBoolean(dr.GetValue(dr.GetOrdinal("TechCompleted")).ToString());
                            oItem.TechCompletedDate = cNull.ToSysDateTime(dr.GetValue(dr.GetOrdinal("TechCompletedDate")));
                            // -1 is the fallback given to ToSysInt32 for TechID, so a caller
                            // should treat -1 as no technician.
                            oItem.TechID = cNull.ToSysInt32(dr.GetValue(dr.GetOrdinal("TechID")), -1);

                            // ClientID and ReportID are taken from the arguments, not from the
                            // row.
                            oItem.ClientID = iClientID;
                            oItem.ReportID = iReportID;

                            oItem.FilePath = cNull.ToSysString(dr.GetValue(dr.GetOrdinal("FilePath")));
                        }

                        dr.Close();
                    }
                }

                // Close runs only while the connection is still open; the enclosing using block
                // disposes the connection again on exit either way.
                if (conn.State == ConnectionState.Open)
                    conn.Close();
                
                conn.Dispose();
            }

            return oItem;
        }

        /// <summary>
        /// Unlike GetCompletableReport, this never returns null. When there is no row, the object
        /// comes back with its defaults and ShowInPortal left unset.
        /// </summary>
        public cCompletableReportDR GetClientCompletedReport(long iClientID, int iReportID)
        {
            // The object is created before the query, so the method returns a non-null result even
            // when the procedure gives no row.
            cCompletableReportDR oItem = new cCompletableReportDR();

            using (NpgsqlConnection conn = GetConnectionBase())
            {
                using (NpgsqlCommand cmd = conn.CreateCommand())
                {
                    cmd.CommandText = "usp_ClientCompletedReport_Get";
                    cmd.CommandType = CommandType.StoredProcedure;

                    cmd.Parameters.Clear();
                    cmd.Parameters.AddWithValue("@ClientID", iClientID);
                    cmd.Parameters.AddWithValue("@ReportID", iReportID);

                    // This reader is opened without CloseConnection, so the connection stays open
                    // until conn.Close() after the block.
                    using (NpgsqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            // ShowInPortal is set to true only when a completed report row exists.
                            oItem.ShowInPortal = true;
                            // The result columns here are named Signature, Completed and
                            // CompletedDate and are mapped onto the client properties; the
                            // technician properties are never set by this method.
                            oItem.ClientSignature = cNull.ToSysBoolean(dr.GetValue(dr.GetOrdinal("Signature")));
                            
                            // Unlike GetCompletableReport, ClientID and ReportID come from the
                            // row. If the row has no usable ReportID, the -1 fallback replaces the
                            // iReportID the caller passed.
                            oItem.ClientID = cNull.ToSysInt64(dr.GetValue(dr.GetOrdinal("ClientID")));
                            oItem.ReportID = cNull.ToSysInt32(dr.GetValue(dr.GetOrdinal("ReportID")), -1);
                            oItem.ClientCompleted = cNull.ToSysBoolean(dr.GetValue(dr.GetOrdinal("Completed")));
                            // CompletedDate is nullable here, whereas GetCompletableReport fills
                            // ClientCompletedDate.
                            oItem.CompletedDate = cNull.ToNDateTime(dr.GetValue(dr.GetOrdinal("CompletedDate")));

                            oItem.FilePath = cNull.ToSysString(dr.GetValue(dr.GetOrdinal("FilePath")));
                        }

                        dr.Close();
                    }
                }

                conn.Close();
                conn.Dispose();
            }

            return oItem;
        }

        /// <summary>
        /// Groups three column ordinals as plain ints, matching the ReportID, RptName and Copies
        /// columns that GetReportsByService maps.
        /// </summary>
        struct ReportOrdinals
        {
            public int ordReportID;
            public int ordRptName;
            public int ordCopies;
        }        
    }
}
