/*
 * Writes one wireless real-time event to the database by calling the usp_MMUWirelessEvent_Save
 * stored procedure through Npgsql. SaveMMURealTimeEvent gets a connection from the base class,
 * binds each event property as a typed input parameter, and executes the procedure once. Nested
 * using blocks then dispose the command and the connection. No state is kept on the manager
 * between calls.
 */
using PlusCommon;
using System;
using System.Data;
using PlusDataTransfer;
using Npgsql;
using NpgsqlTypes;
using PAMDataTransfer.TwoWay;
using PlusDomain;

namespace PlusDataMgr
{
	public class cWirelessMgr : cDataMgrBase
	{
		public cWirelessMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur)
		{
		}

        #region Public Methods
        /// <summary>
        /// Virtual, so a subclass can replace the save. It returns the same instance it was given,
        /// unchanged: no output parameters are bound and the procedure's result is discarded, so no
        /// database-generated value flows back into oEvent.
        /// </summary>
        public virtual MMURealTimeEvent SaveMMURealTimeEvent(MMURealTimeEvent oEvent)
        {

            // ExecuteNonQuery below is called without an Open here, so it relies on
            // GetConnectionBase handing back a connection that is already open.
            using (NpgsqlConnection oConnectionDC = GetConnectionBase())
            {

                using (NpgsqlCommand oCommandDC = new NpgsqlCommand())
                {
                    // With CommandType.StoredProcedure, Npgsql calls the named routine with the
                    // bound parameters instead of treating CommandText as SQL.
                    oCommandDC.CommandType = CommandType.StoredProcedure;
                    oCommandDC.CommandText = "usp_MMUWirelessEvent_Save";
                    oCommandDC.Connection = oConnectionDC;

                    // Each parameter is declared with an explicit NpgsqlDbType, so its value is
                    // sent as that type. For example, ClientID goes as bigint, the GPS coordinates
                    // as numeric, and StatusUpdate as boolean.
                    oCommandDC.Parameters.Add("@ClientID", NpgsqlDbType.Bigint);
                    oCommandDC.Parameters["@ClientID"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@ClientID"].Value = oEvent.ClientID;

                    oCommandDC.Parameters.Add("@SerialNumber", NpgsqlDbType.Varchar);
                    oCommandDC.Parameters["@SerialNumber"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@SerialNumber"].Value = oEvent.SerialNumber;

                    oCommandDC.Parameters.Add("@EventDT", NpgsqlDbType.Timestamp);
                    oCommandDC.Parameters["@EventDT"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@EventDT"].Value = oEvent.EventDT;

                    oCommandDC.Parameters.Add("@EventDescription", NpgsqlDbType.Varchar);
                    oCommandDC.Parameters["@EventDescription"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@EventDescription"].Value = oEvent.EventDescription;

                    oCommandDC.Parameters.Add("@EventValue", NpgsqlDbType.Varchar);
                    oCommandDC.Parameters["@EventValue"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@EventValue"].Value = oEvent.EventValue;

                    oCommandDC.Parameters.Add("@PhotoFileName", NpgsqlDbType.Varchar);
                    oCommandDC.Parameters["@PhotoFileName"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@PhotoFileName"].Value = oEvent.PhotoFileName;

                    oCommandDC.Parameters.Add("@GPSLatitude", NpgsqlDbType.Numeric);
                    oCommandDC.Parameters["@GPSLatitude"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@GPSLatitude"].Value = oEvent.GPSLatitude;

                    oCommandDC.Parameters.Add("@GPSLongitude", NpgsqlDbType.Numeric);
                    oCommandDC.Parameters["@GPSLongitude"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@GPSLongitude"].Value = oEvent.GPSLongitude;

                    oCommandDC.Parameters.Add("@SignalStrength", NpgsqlDbType.Integer);
                    oCommandDC.Parameters["@SignalStrength"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@SignalStrength"].Value = oEvent.SignalStrength;

                    oCommandDC.Parameters.Add("@UnitState", NpgsqlDbType.Integer);
                    oCommandDC.Parameters["@UnitState"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@UnitState"].Value = oEvent.UnitState;

                    oCommandDC.Parameters.Add("@StatusUpdate", NpgsqlDbType.Boolean);
                    oCommandDC.Parameters["@StatusUpdate"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@StatusUpdate"].Value = oEvent.StatusUpdate;

                    oCommandDC.Parameters.Add("@SatellitesInView", NpgsqlDbType.Integer);
                    oCommandDC.Parameters["@SatellitesInView"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@SatellitesInView"].Value = oEvent.SatellitesInView;

                    oCommandDC.Parameters.Add("@EstimatedLocation", NpgsqlDbType.Varchar);
                    oCommandDC.Parameters["@EstimatedLocation"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@EstimatedLocation"].Value = oEvent.EstimatedLocation;

                    oCommandDC.Parameters.Add("@AddDT", NpgsqlDbType.Timestamp);
                    oCommandDC.Parameters["@AddDT"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@AddDT"].Value = oEvent.AddDT;

                    oCommandDC.Parameters.Add("@EventLogCodeID", NpgsqlDbType.Integer);
                    oCommandDC.Parameters["@EventLogCodeID"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@EventLogCodeID"].Value = oEvent.EventLogCodeID;

                    oCommandDC.Parameters.Add("@IDMatchScore", NpgsqlDbType.Integer);
                    oCommandDC.Parameters["@IDMatchScore"].Direction = ParameterDirection.Input;
                    // Only IDMatchScore and PositiveIDMatch pass through cNull.ToDB before
                    // binding; every other value is assigned exactly as the property holds it.
                    oCommandDC.Parameters["@IDMatchScore"].Value = cNull.ToDB(oEvent.IDMatchScore);

                    oCommandDC.Parameters.Add("@PositiveIDMatch", NpgsqlDbType.Boolean);
                    oCommandDC.Parameters["@PositiveIDMatch"].Direction = ParameterDirection.Input;
                    oCommandDC.Parameters["@PositiveIDMatch"].Value = cNull.ToDB(oEvent.PositiveIDMatch);

                    // Executes once and discards the affected-row count. Any database error
                    // propagates out of the method after the using blocks dispose the command and
                    // the connection.
                    oCommandDC.ExecuteNonQuery();

                }

                // Closes before the outer using disposes the connection. This line is skipped if
                // ExecuteNonQuery throws, in which case disposal alone closes the connection.
                oConnectionDC.Close();
            }

            return oEvent;
        }

        #endregion
	}
}
