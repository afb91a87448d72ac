/*
 * Loads a location's client activity for a time window from one of two PostgreSQL procedures and
 * maps each row into a cLocationClientActivityDR. GetClientActivity chooses the procedure, binds
 * language, location and the two dates, looks up eleven column ordinals once, and hands each row
 * to PopulateClientActivity. No state is kept between calls.
 */
using System;
using System.Collections.Generic;
using Npgsql;
using PlusCommon;
using PlusDataTransfer;
using PlusDomain;

namespace PlusDataMgr
{
    public class cClientActivityMgr : cDataMgrBase
    {
        /// <summary>
        /// Column positions for the eleven-column activity result, looked up once per result set
        /// and passed by value to PopulateClientActivity.
        /// </summary>
        private struct ClientActivityOrdinals
        {
            public int
                    ordLocationID,
                    ordBeginDT,
                    ordClientID,
                    ordClientName,
                    ordServiceDescription,
                    ordAppointmentStatusDescription,
                    ordEventlogID,
                    ordInvoiceID,
                    ordSerial,
                    ordViolationCount,
                    ordMonitorCount;
        }

        public cClientActivityMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur) { }

        /// <summary>
        /// isMMUActivity changes only the procedure name. Parameters, columns and mapping are
        /// shared, so both procedures must return the same eleven columns. An empty list comes back
        /// when no rows match.
        /// </summary>
        public virtual List<cLocationClientActivityDR> GetClientActivity(LocationID iLocationID, DateTime dBeginDT, DateTime dEndDT, LanguageID languageID, bool isMMUActivity = false)
        {
            List<cLocationClientActivityDR> lstData = new List<cLocationClientActivityDR>();

            using (NpgsqlConnection oDBConnection = GetConnectionJur())
            {
                using (NpgsqlCommand oDBCommand = new NpgsqlCommand())
                {
                    oDBCommand.CommandType = System.Data.CommandType.StoredProcedure;
                    if (isMMUActivity)
                        oDBCommand.CommandText = "usp_ClientActivity_MMU";
                    else
                        oDBCommand.CommandText = "usp_ClientActivity";
                    oDBCommand.Connection = oDBConnection;

                    // LanguageID and LocationID are cast to int before binding, so the procedures
                    // receive plain integers rather than the domain types.
                    oDBCommand.Parameters.AddWithValue("@LanguageID", (int)languageID);
                    oDBCommand.Parameters.AddWithValue("@LocationID", (int)iLocationID);
                    // Unlike the report lists, these dates are bound directly, without cNull.ToDB.
                    oDBCommand.Parameters.AddWithValue("@BeginDT", dBeginDT);
                    oDBCommand.Parameters.AddWithValue("@EndDT", dEndDT);
                    // This allows 60 seconds instead of the NpgsqlCommand default of 30 before a
                    // timeout exception.
                    oDBCommand.CommandTimeout = 60;

                    // CloseConnection makes closing the reader also close the connection, so the
                    // later Close runs on a connection that is already closed.
                    using (NpgsqlDataReader oDR = oDBCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            ClientActivityOrdinals oOrd = new ClientActivityOrdinals();
                            // Each GetOrdinal throws if the procedure returns no column of that
                            // name, so a schema change fails before any row is read.
                            oOrd.ordLocationID = oDR.GetOrdinal("LocationID");
                            oOrd.ordBeginDT = oDR.GetOrdinal("BeginDT");
                            oOrd.ordClientID = oDR.GetOrdinal("ClientID");
                            oOrd.ordClientName = oDR.GetOrdinal("ClientName");
                            oOrd.ordServiceDescription = oDR.GetOrdinal("ServiceDescription");
                            oOrd.ordAppointmentStatusDescription = oDR.GetOrdinal("AppointmentStatusDescription");
                            oOrd.ordEventlogID = oDR.GetOrdinal("EventlogID");
                            oOrd.ordInvoiceID = oDR.GetOrdinal("InvoiceID");
                            oOrd.ordSerial = oDR.GetOrdinal("Serial");
                            oOrd.ordViolationCount = oDR.GetOrdinal("ViolationCount");
                            oOrd.ordMonitorCount = oDR.GetOrdinal("MonitorCount");

                            while (oDR.Read())
                            {
                                lstData.Add(PopulateClientActivity(oDR, oOrd));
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
        /// Maps the reader's current row, so the caller must already have advanced with Read.
        /// Integer fields pass -1 as the second argument to cNull.ToSysInt32, while ClientID uses
        /// ToSysInt64 alone. Values are fetched as object through GetValue, so the typed getters
        /// that throw on DBNull are not used.
        /// </summary>
        private cLocationClientActivityDR PopulateClientActivity(NpgsqlDataReader oDR, ClientActivityOrdinals oOrd)
        {
            cLocationClientActivityDR oClientActivityDR = new cLocationClientActivityDR();

            oClientActivityDR.LocationID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordLocationID), -1);
            oClientActivityDR.BeginDT = cNull.ToSysDateTime(oDR.GetValue(oOrd.ordBeginDT));
            oClientActivityDR.ClientID = cNull.ToSysInt64(oDR.GetValue(oOrd.ordClientID));
            oClientActivityDR.ClientName = cNull.ToSysString(oDR.GetValue(oOrd.ordClientName));
            oClientActivityDR.ServiceDescription = cNull.ToSysString(oDR.GetValue(oOrd.ordServiceDescription));
            oClientActivityDR.AppointmentStatusDescription = cNull.ToSysString(oDR.GetValue(oOrd.ordAppointmentStatusDescription));
            oClientActivityDR.EventlogID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordEventlogID), -1);
            oClientActivityDR.InvoiceID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordInvoiceID), -1);
            oClientActivityDR.Serial = cNull.ToSysString(oDR.GetValue(oOrd.ordSerial));
            oClientActivityDR.ViolationCount = cNull.ToSysInt32(oDR.GetValue(oOrd.ordViolationCount), -1);
            oClientActivityDR.MonitorCount = cNull.ToSysInt32(oDR.GetValue(oOrd.ordMonitorCount), -1);

            return oClientActivityDR;
        }
    }
}
