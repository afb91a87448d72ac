/*
 * Reads lookup lists from the database, mostly by running one stored procedure per method and
 * copying each result row into a small transfer object that goes into the returned list. Each
 * method creates its own connection or data context and disposes it before returning. No state is
 * kept between calls, so they can be made in any order. The procedure calls read with
 * CommandBehavior.CloseConnection, which ties the connection's lifetime to the reader. Most
 * methods use GetConnectionBase, but three do not: GetFeesForDisplay uses GetConnectionJur, the
 * grace-period lookup reads the UnifiedContext connection string from configuration, and
 * GetCountyCourtList queries a data context instead of a procedure.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Configuration;
using System.Data;
using Npgsql;
using NpgsqlTypes;
using PlusDataTransfer;
using PlusCommon;
using PlusDomain;

namespace PlusDataMgr
{
	public class cListMgr : cDataMgrBase
	{
		/// <summary>
		/// Passes the configuration and the jurisdiction connection string unchanged to
		/// cDataMgrBase. The class keeps no fields of its own.
		/// </summary>
		public cListMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
			: base(oConfigInfo, sConnectionStringJur)
		{ }

        /// <summary>
        /// Virtual, so a subclass can replace this lookup. It returns the name suffixes for one
        /// language as ID and description pairs, in the order the procedure returns them.
        /// </summary>
        public virtual List<cTupleID> GetNameSuffixByLangIDList(int iLanguageID)
        {
            List<cTupleID> oNameSuffixList = new List<cTupleID>();

            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand oCommand = new NpgsqlCommand())
                {
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.CommandText = "usp_NameSuffixLanguageByLangID_Get";
                    oCommand.Connection = oConn;

                    oCommand.Parameters.AddWithValue("@LanguageID", iLanguageID);

                    // With CloseConnection, closing or disposing the reader also closes oConn.
                    // This releases the connection as soon as reading ends, even if an exception
                    // leaves the loop early.
                    using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oRdr != null)
                        {
                            while (oRdr.Read())
                            {
                                cTupleID oNameSuffix = new cTupleID();

                                // NameSuffixID is read by column name with -1 as the fallback
                                // argument. A renamed column makes GetOrdinal throw rather than
                                // return a default.
                                oNameSuffix.ID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("NameSuffixID")), -1);
                                oNameSuffix.Description = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("Description")));

                                oNameSuffixList.Add(oNameSuffix);
                            }
                        }
                        oRdr.Close();
                    }
                }
                oConn.Close();
            }
            return oNameSuffixList;
        }

		/// <summary>
		/// Builds the menu rows for one web user and language. The application parameter is always
		/// the PAM member of GARNORENApplicationID, cast to int.
		/// </summary>
		public List<cSiteMenuDR> GetSiteMenuList(int iWebUserID, int iLanguageID)
		{
			List<cSiteMenuDR> oSiteMenuCollection = new List<cSiteMenuDR>();

			using (NpgsqlConnection oConn = GetConnectionBase())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_SiteMenu_Get";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@WebUserID", iWebUserID);
					oCommand.Parameters.AddWithValue("@LanguageID", iLanguageID);
					// The enum is cast to int so the procedure receives its numeric value rather
					// than its name.
					oCommand.Parameters.AddWithValue("@GARNORENApplicationID", (int)GARNORENApplicationID.PAM);

					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								cSiteMenuDR oSiteMenu = new cSiteMenuDR();

								// Each integer column is read with -1 as the fallback argument.
								// OrderNum and ParentID are only copied, so the list keeps the
								// procedure's row order, and any sorting or tree building from
								// ParentID is left to the caller.
								oSiteMenu.SiteMenuID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("SiteMenuID"))
									, -1);
								oSiteMenu.Text = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("Text")));
								oSiteMenu.NavigateURL = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("NavigateURL")));
								oSiteMenu.LinkTarget = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("LinkTarget")));
								oSiteMenu.OrderNum = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("OrderNum"))
									, -1);
								oSiteMenu.ParentID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("ParentID"))
									, -1);
								oSiteMenu.FunctionID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("FunctionID"))
									, -1);
								oSiteMenu.GARNORENApplicationID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("GARNORENApplicationID"))
									, -1);

								oSiteMenuCollection.Add(oSiteMenu);
							}
						}
						oRdr.Close();
					}
				}
				oConn.Close();
			}
			return oSiteMenuCollection;
		}

		/// <summary>
		/// Returns one integer from usp_Get_GracePeriod_ByUnitOptionSettingID. ExecuteScalar yields
		/// the first column of the first row. Convert.ToInt32 turns a null result, which means no
		/// rows, into 0, but throws on a DBNull value.
		/// </summary>
		public int GetGracePeriodByUnitOptionSettingID(int unitoptionsettingid)
		{
			int iReturnValue = 0;

			try
			{
				// This connection comes from the UnifiedContext entry in the application
				// configuration, not from the manager's own connection strings. If that entry is
				// missing, the indexer returns null and reading ConnectionString throws.
				using (NpgsqlConnection oConn = SQLHelper.GetConnectionFrom(ConfigurationManager.ConnectionStrings["UnifiedContext"].ConnectionString))
				{
					using (NpgsqlCommand oCommand = new NpgsqlCommand())
					{
						//setup to call the stored procedure
						oCommand.CommandType = CommandType.StoredProcedure;
						oCommand.CommandText = "usp_Get_GracePeriod_ByUnitOptionSettingID";
						oCommand.Connection = oConn;

						//this is an input parameter
						oCommand.Parameters.Add("@unitoptionsettingid", NpgsqlDbType.Integer);
						// The parameter is typed explicitly as Integer instead of being inferred
						// by AddWithValue as the other methods do.
						oCommand.Parameters["@unitoptionsettingid"].Direction = ParameterDirection.Input;
						oCommand.Parameters["@unitoptionsettingid"].Value = unitoptionsettingid;

						//this is a return parameters
						iReturnValue = Convert.ToInt32(oCommand.ExecuteScalar());
					}

					oConn.Close();
				}
			}
			catch (Exception)
			{
				// A bare throw rethrows the same exception with its original stack trace. The
				// caller sees exactly what the database call raised.
				throw;
			}

			return iReturnValue;

		}

		/// <summary>
		/// Lists fee groups for a location and fee group type. iClientID defaults to -1 and the
		/// client type to PersonalVehicleDriver.
		/// </summary>
		public List<cTupleID> GetFeeGroupsByLocationFGType(int iFeeGroupTypeID, LocationID iLocationID
			, long iClientID = -1, ClientTypeID oClientTypeID = ClientTypeID.PersonalVehicleDriver)
		{
			List<cTupleID> oFeeGroups = new List<cTupleID>();

			using (NpgsqlConnection oConn = GetConnectionBase())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_FeeGroup_DListLocationFGType";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@FieldGroupTypeID", iFeeGroupTypeID);
					// LocationID is an enum, so it is cast to send its numeric value.
					oCommand.Parameters.AddWithValue("@LocationID", (int)iLocationID);
					oCommand.Parameters.AddWithValue("@ClientID", iClientID);
					// The client type is sent as its enum name, not as a number. With the default,
					// the procedure receives the text PersonalVehicleDriver.
					oCommand.Parameters.AddWithValue("@ClientType", oClientTypeID.ToString());

					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								cTupleID oFeeGroup = new cTupleID();

								oFeeGroup.ID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("FeeGroupID"))
									, -1);
								oFeeGroup.Description = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("Description")));
								
								oFeeGroups.Add(oFeeGroup);
							}
						}
						oRdr.Close();
					}
					oConn.Close();
				}
				// Returning inside the using block still disposes the connection before the list
				// reaches the caller.
				return oFeeGroups;
			}
		}

		/// <summary>
		/// Follows the same pattern as GetFeeGroupsByLocationFGType but sends only the location and
		/// client. iClientID still defaults to -1 when the caller omits it.
		/// </summary>
		public List<cTupleID> GetFeeGroupDListLocation(LocationID iLocationID, long iClientID = -1)
        {
            List<cTupleID> oFeeGroups = new List<cTupleID>();

            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand oCommand = new NpgsqlCommand())
                {
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.CommandText = "usp_FeeGroup_DListLocation";
                    oCommand.Connection = oConn;

                    oCommand.Parameters.AddWithValue("@LocationID", (int)iLocationID);
					oCommand.Parameters.AddWithValue("@ClientID", iClientID);

                    using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oRdr != null)
                        {
                            while (oRdr.Read())
                            {
                                cTupleID oFeeGroup = new cTupleID();

                                oFeeGroup.ID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("FeeGroupID"))
                                    , -1);
                                oFeeGroup.Description = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("Description")));

                                oFeeGroups.Add(oFeeGroup);
                            }
                        }
                        oRdr.Close();
                    }
                }
                oConn.Close();
            }

            return oFeeGroups;
        }

        /// <summary>
        /// Returns the state option rows for a conviction state. iClientTypeId defaults to 0 and is
        /// passed straight through.
        /// </summary>
        public List<cUnifiedStateOptionDR> GetUnifiedStateOptionsList(RegionID iConvictionStateRegionID, int iClientTypeId = 0)
		{
			List<cUnifiedStateOptionDR> oUnifiedStateOptions = new List<cUnifiedStateOptionDR>();

			using (NpgsqlConnection oConn = GetConnectionBase())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_UnifiedStateOptionsByState_Get";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@ConvictionStateRegionID", (int)iConvictionStateRegionID);

					oCommand.Parameters.AddWithValue("@ClientTypeId", iClientTypeId);

					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								cUnifiedStateOptionDR oUnifiedStateOption = new cUnifiedStateOptionDR();

								// Both ID columns use -1 as the fallback argument. IsDefault goes
								// through cNull.ToSysBoolean, which yields a plain bool, not a
								// nullable one.
								oUnifiedStateOption.UnifiedStateOptionID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("UnifiedStateOptionID"))
									, -1);
								oUnifiedStateOption.UnifiedUnitOptionSettingID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("UnifiedUnitOptionSettingID"))
									, -1);
								oUnifiedStateOption.Description = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("Description")));
								oUnifiedStateOption.IsDefault = cNull.ToSysBoolean(oRdr.GetValue(oRdr.GetOrdinal("IsDefault")));
								
								oUnifiedStateOptions.Add(oUnifiedStateOption);
							}
						}
						oRdr.Close();
					}
				}
				oConn.Close();
			}
			return oUnifiedStateOptions;
		}

		/*
		 * GetPAMUnifiedStateOptionsList()
		 * PAM does all searches as TrafficRegistry so we made this one that does not include reg filter as well
		 */
		public List<cUnifiedStateOptionDR> GetPAMUnifiedStateOptionsList(RegionID iConvictionStateRegionID)
		{
			// Maps rows exactly as GetUnifiedStateOptionsList does. The difference is that only
			// the conviction state region ID is sent, with no client type parameter.
			List<cUnifiedStateOptionDR> oUnifiedStateOptions = new List<cUnifiedStateOptionDR>();

			using (NpgsqlConnection oConn = GetConnectionBase())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_PAMUnifiedStateOptionsByState_Get";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@ConvictionStateRegionID", (int)iConvictionStateRegionID);

					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								cUnifiedStateOptionDR oUnifiedStateOption = new cUnifiedStateOptionDR();

								oUnifiedStateOption.UnifiedStateOptionID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("UnifiedStateOptionID"))
									, -1);
								oUnifiedStateOption.UnifiedUnitOptionSettingID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("UnifiedUnitOptionSettingID"))
									, -1);
								oUnifiedStateOption.Description = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("Description")));
								oUnifiedStateOption.IsDefault = cNull.ToSysBoolean(oRdr.GetValue(oRdr.GetOrdinal("IsDefault")));
								
								oUnifiedStateOptions.Add(oUnifiedStateOption);
							}
						}
						oRdr.Close();
					}
				}
				oConn.Close();
			}
			return oUnifiedStateOptions;
		}

		/// <summary>
		/// Returns the reports for one email report type. ReportID becomes the ID, with -1 as the
		/// fallback argument, and the RptName column becomes the Description.
		/// </summary>
		public List<cTupleID> GetReportsForEmailReports(int iEmailReportTypeID)
		{
			List<cTupleID> oReports = new List<cTupleID>();

			using (NpgsqlConnection oConn = GetConnectionBase())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_Report_GetForEmailReportType";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@EmailReportTypeID", iEmailReportTypeID);

					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								cTupleID oState = new cTupleID();

								oState.ID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("ReportID"))
									, -1);
								oState.Description = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("RptName")));

								oReports.Add(oState);
							}
						}
						oRdr.Close();
					}
				}
				oConn.Close();
			}
			return oReports;
		}

		

		#region GetDLStatusTypeList

		/// <summary>
		/// Returns driver's licence status types for a region and language as cDLStatusType items
		/// holding an ID and a description.
		/// </summary>
		public List<cDLStatusType> GetDLStatusTypeList(int iRegionID, int iLanguageID)
		{
			List<cDLStatusType> oClientDLStatus = new List<cDLStatusType>();

			using (NpgsqlConnection oConn = GetConnectionBase())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_DLStatusTypeList_Get";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@RegionID", iRegionID);
					oCommand.Parameters.AddWithValue("@LanguageID", iLanguageID);

					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								cDLStatusType oDLStatusType = new cDLStatusType();

								// DLStatusTypeID is read as text and parsed. A NULL leaves -1, the
								// text "12" gives 12, and text that is not an integer gives 0,
								// because TryParse writes 0 into iID when it fails.
								int iID = -1;
								if (!oRdr.IsDBNull(oRdr.GetOrdinal("DLStatusTypeID")))
								{
									// GetString requires the column to arrive as a string type. A
									// numeric column here would make the call throw instead of
									// parse.
									string sID = oRdr.GetString(oRdr.GetOrdinal("DLStatusTypeID"));
									Int32.TryParse(sID, out iID);
								}
								oDLStatusType.ID = iID;
								oDLStatusType.Description = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("Description")));

								oClientDLStatus.Add(oDLStatusType);
							}
						}

						oRdr.Close();
					}
				}

				oConn.Close();
			}
			return oClientDLStatus;
		}

		#endregion GetDLStatusTypeList

		#region GetProcessingLogs
		/// <summary>
		/// Returns every processing log row for one client, reading columns by name through the
		/// reader's indexer.
		/// </summary>
		public List<PlusDataTransfer.cProcessingLog> GetProcessingLogs(long lClientID)
		{
			List<PlusDataTransfer.cProcessingLog> retProcessingLogs = new List<PlusDataTransfer.cProcessingLog>();
			using (NpgsqlConnection oConn = GetConnectionBase())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_ClientProcessingLogs_Get";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@ClientID", lClientID);
					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								cProcessingLog oItem = new cProcessingLog();

								// ProcessingLogID goes through Convert.ToInt32, so a NULL in that
								// column throws. The nullable fields use the cNull.ToN helpers
								// instead.
								oItem.ProcessingLogID = Convert.ToInt32(oRdr["ProcessingLogID"]);
								oItem.VehicleID = cNull.ToNInt64(oRdr["VehicleID"]);

								// Calling ToString on a DBNull gives an empty string. A NULL
								// FileName, ManifestItemName, ErrorMessage or SerialNumber
								// therefore arrives as "" rather than null.
								oItem.FileName = oRdr["FileName"].ToString();
								oItem.ManifestItemName = oRdr["ManifestItemName"].ToString();
								oItem.JurisdictionID = cNull.ToNInt32(oRdr["JurisdictionID"]);

								oItem.ProcessingDate = cNull.ToNDateTime(oRdr["ProcessingDate"]);
								oItem.EventLogID = cNull.ToNInt32(oRdr["EventLogID"]);
								oItem.ErrorMessage = oRdr["ErrorMessage"].ToString();
								oItem.ProcessingTypeID = cNull.ToNInt32(oRdr["ProcessingTypeID"]);
								oItem.ProcessingResultID = cNull.ToNInt32(oRdr["ProcessingResultID"]);
								oItem.SerialNumber = oRdr["SerialNumber"].ToString();

								retProcessingLogs.Add(oItem);
							}
						}
						oRdr.Close();
					}
				}
				oConn.Close();
			}
			return retProcessingLogs;
		}
		#endregion GetProcessingLogs


		#region GetPaymentTypeList

		/// <summary>
		/// Returns payment types for a jurisdiction and web user, including the audit fields and
		/// display order, in the procedure's row order.
		/// </summary>
		public List<cPaymentTypeListDR> GetPaymentTypeList(int iJurisdictionID, int iWebUserID)
		{
			List<cPaymentTypeListDR> oPaymentTypeList = new List<cPaymentTypeListDR>();

			using (NpgsqlConnection oConn = GetConnectionBase())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_PaymentTypes_Get";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@JurisdictionID", iJurisdictionID);
					oCommand.Parameters.AddWithValue("@WebUserID", iWebUserID);

					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								cPaymentTypeListDR oPaymentListItem = new cPaymentTypeListDR();

								oPaymentListItem.PaymentTypeID = cNull.ToSysInt32(oRdr["PaymentTypeID"], -1);
								// Description uses ToString directly, so a NULL becomes an empty
								// string.
								oPaymentListItem.Description = oRdr["Description"].ToString();
								oPaymentListItem.LanguageID = cNull.ToSysInt32(oRdr["LanguageID"], -1);

								oPaymentListItem.Active = cNull.ToSysBoolean(oRdr["Active"]);
								oPaymentListItem.AddBy = cNull.ToSysInt32(oRdr["AddBy"], -1);
								oPaymentListItem.AddDT = cNull.ToSysDateTime(oRdr["AddDT"]);

								oPaymentListItem.ModBy = cNull.ToSysInt32(oRdr["ModBy"], -1);
								oPaymentListItem.ModDT = cNull.ToSysDateTime(oRdr["ModDT"]);
								oPaymentListItem.FunctionID = cNull.ToNInt32(oRdr["FunctionID"]);
								// Unlike Description, FunctionCode keeps a database NULL as a real
								// null. Callers can then tell a missing code apart from an empty
								// one.
								oPaymentListItem.FunctionCode = (oRdr["FunctionCode"] == null || oRdr["FunctionCode"] is DBNull) ? null: oRdr["FunctionCode"].ToString();
								oPaymentListItem.DisplayOrder = cNull.ToSysInt32(oRdr["DisplayOrder"], -1);

								oPaymentTypeList.Add(oPaymentListItem);
							}

						}

						oRdr.Close();
					}
				}

				oConn.Close();
			}

			return oPaymentTypeList;
		}

		#endregion GetPaymentTypeList

		#region GetConvictionLevelTypeList

		/// <summary>
		/// Sends the state, county and court region IDs, the language, and bGetAllActive, which is
		/// false unless given. Rows are returned as ID and description pairs.
		/// </summary>
		public List<cTupleID> GetConvictionLevelTypeList(int iConvStateRegionID, int iConvCountyRegionID, int iConvCourtRegionID
			, int iLanguageID, bool bGetAllActive = false)
		{
			List<cTupleID> oConvictionLevelTypeList = new List<cTupleID>();

			using (NpgsqlConnection oConn = GetConnectionBase())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_ConvictionLevelTypeList_Get";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@ConvState", iConvStateRegionID);
					oCommand.Parameters.AddWithValue("@ConvCounty", iConvCountyRegionID);
					oCommand.Parameters.AddWithValue("@ConvCourt", iConvCourtRegionID);
					oCommand.Parameters.AddWithValue("@LanguageID", iLanguageID);

					oCommand.Parameters.AddWithValue("@GetAllActive", bGetAllActive);

					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								cTupleID oItem = new cTupleID();

								// ConvictionLevelTypeID is read with -1 as the fallback argument.
								oItem.ID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("ConvictionLevelTypeID")), -1);
								oItem.Description = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("Description")));

								oConvictionLevelTypeList.Add(oItem);
							}
						}
						oRdr.Close();
					}
				}
				oConn.Close();
			}
			return oConvictionLevelTypeList;
		}

		#endregion GetConvictionLevelTypeList

		#region GetFeesForDisplay

		/// <summary>
		/// Returns the fee lines to show for a location, fee group, indigent flag and client.
		/// </summary>
		public List<cFeeForDisplayDR> GetFeesForDisplay(int iLocationID, int iFeeGroupID, bool bIndigent, long iClientID)
		{
			List<cFeeForDisplayDR> oFeeList = new List<cFeeForDisplayDR>();

			// This is the only procedure call here that goes through GetConnectionJur rather than
			// GetConnectionBase.
			using (NpgsqlConnection oConn = GetConnectionJur())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_FeesForDisplay_Get";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@LocationID", iLocationID);
					oCommand.Parameters.AddWithValue("@FeeGroupID", iFeeGroupID);
					oCommand.Parameters.AddWithValue("@Indigent", bIndigent);
					oCommand.Parameters.AddWithValue("@ClientID", iClientID);

					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								cFeeForDisplayDR oFeeItem = new cFeeForDisplayDR();

								oFeeItem.FeeDescription = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("FeeDescription")));
								// PaymentAmount is read through cNull.ToSysDecimal, so each line
								// carries a plain decimal amount. FeeDisplayID uses -1 as its
								// fallback argument.
								oFeeItem.PaymentAmount = cNull.ToSysDecimal(oRdr.GetValue(oRdr.GetOrdinal("PaymentAmount")));
								oFeeItem.FeeDisplayID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("FeeDisplayID"))
									, -1);
								
								oFeeList.Add(oFeeItem);
							}
						}

						oRdr.Close();
					}

				}

				oConn.Close();
			}

			return oFeeList;
		}

		#endregion GetFeesForDisplay

		#region GetCountryListInUse

		/// <summary>
		/// Returns RegionID and Description pairs from usp_Region_ListState for a country and
		/// jurisdiction. bShowAll is passed through as a boolean parameter.
		/// </summary>
		public List<cTupleID> GetRegionStateListByCountryID(bool bShowAll, int iCountryID, int iJurisdictionID)
		{
			List<cTupleID> oCountryCollection = new List<cTupleID>();

			using (NpgsqlConnection oConn = GetConnectionBase())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_Region_ListState";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@ShowAll", bShowAll);
					oCommand.Parameters.AddWithValue("@CountryID", iCountryID);
					oCommand.Parameters.AddWithValue("@JurisdictionID", iJurisdictionID);
					
					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								cTupleID oCountry = new cTupleID();

								oCountry.ID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("RegionID"))
									, -1);
								oCountry.Description = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("Description")));

								oCountryCollection.Add(oCountry);
							}
						}
						oRdr.Close();
					}
				}
				oConn.Close();
			}
			return oCountryCollection;
		}

		#endregion GetCountryListInUse

		#region GetLocationLocalRepository

		/// <summary>
		/// Fills a single object, not a list. Each row read overwrites the same fields, so with
		/// several rows the last one wins. With no rows, the caller gets a freshly constructed
		/// cLocationLocalRepositoryDR.
		/// </summary>
		public cLocationLocalRepositoryDR GetLocationLocalRepository(int iLocationID)
		{
			cLocationLocalRepositoryDR thisLocationLocalRepositoryDR = new cLocationLocalRepositoryDR();

			using (NpgsqlConnection oConn = GetConnectionBase())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_Location_GetLocalRepository";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@LocationID", iLocationID);

					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								// The Name column maps to LocationName. Both time zone offsets use
								// -1 as the fallback argument, and DaylightSavingsTime is read as
								// a plain bool.
								thisLocationLocalRepositoryDR.LocationID = cNull.ToSysInt32(
									oRdr.GetValue(oRdr.GetOrdinal("LocationID")), -1);
								thisLocationLocalRepositoryDR.LocationName = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("Name")));
								thisLocationLocalRepositoryDR.TimeZoneAdjust = cNull.ToSysInt32(
									oRdr.GetValue(oRdr.GetOrdinal("TimeZoneAdjust")), -1);
								thisLocationLocalRepositoryDR.TimeZoneAdjustMinutes = cNull.ToSysInt32(
									oRdr.GetValue(oRdr.GetOrdinal("TimeZoneAdjustMinutes")), -1);
								thisLocationLocalRepositoryDR.DaylightSavingsTime = 
									cNull.ToSysBoolean(oRdr.GetValue(oRdr.GetOrdinal("DaylightSavingsTime")));
							}
						}
						oRdr.Close();
					}
				}

				oConn.Close();
			}
			return thisLocationLocalRepositoryDR;
		}

		#endregion GetLocationLocalRepository

		#region GetCountyList

		/// <summary>
		/// Returns the counties and courts under one state. It queries the region table through a
		/// PlusBaseDB context opened with GetConnectionStringAs(true), not through a stored
		/// procedure.
		/// </summary>
		public List<cTupleID> GetCountyCourtList(int iStateRegionID)
		{
			List<cTupleID> retList = new List<cTupleID>();

			using (PlusBaseContext.PlusBaseDB Bdb = new PlusBaseContext.PlusBaseDB(GetConnectionStringAs(true)))
			{
				List<PlusBaseContext.PlusRegion> oList = new List<PlusBaseContext.PlusRegion>();
				// Keeps children of the state whose region type is County or Court, sorted by type first,
				// so all of one type come before the other, then by description. The uppercase
				// comparison drops "Court Convicted" in any letter case.
				oList = (from r in Bdb.PlusRegions 
							where r.ParentRegionID == iStateRegionID && (r.RegionTypeID==(int)PlusDomain.RegionTypeID.County || r.RegionTypeID == (int)PlusDomain.RegionTypeID.Court) 
							&& r.Description.ToUpper() != "COURT CONVICTED"
							orderby r.RegionTypeID , r.Description
							select r).ToList<PlusBaseContext.PlusRegion>();

				if (oList != null)
				{
					foreach (PlusBaseContext.PlusRegion oitem in oList)
					{
						// Each region's RegionID and Description are copied into a pair in the
						// query's order. All regions of one type therefore stay grouped ahead of
						// the other.
						cTupleID tmpItem = new cTupleID();
						tmpItem.ID = oitem.RegionID;
						tmpItem.Description = oitem.Description;
						retList.Add(tmpItem);
					}
				}
			}

				// The context is disposed before this return. A state ID with no matching child
				// regions yields an empty list.
				return retList;

		}
		#endregion GetCountyList

	}
}
