/*
 * Reads region rule settings, bypass-code eligibility and driver-licence status requirements
 * through PostgreSQL stored procedures, and maps the result rows into PlusDataTransfer objects.
 * Bypass and licence-status lookups go through the jurisdiction connection, while region rule
 * lookups go through the base connection. Each method opens its own connection, runs a single
 * procedure and disposes everything before it returns, so no state is shared between calls.
 * GetRegionRuleByRegionIDRuleID chains two of the lookups: it tries the region-specific rows first
 * and falls back to the rule's default value. The three keyed detail queries share
 * MapDBObjToDataTransfer, so they map columns identically.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Npgsql;
using System.Data;
using PlusDataTransfer;
using PlusDataMgr.PlusAdminContext;
using PlusDataMgr.PlusBaseContext;
using PlusCommon;

namespace PlusDataMgr
{
    public class cRegionRuleMgr : cDataMgrBase
    {
        public cRegionRuleMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Runs usp_BypassCodeEligibility_Get for a client and serial number and copies the
        /// returned columns onto one cByPassEligibility. If no row comes back, the caller receives
        /// a fresh object with none of these properties set by this method.
        /// </summary>
        public cByPassEligibility GetByPassCodeEligibility(long iClientID, string sSerialNum)
        {
            cByPassEligibility oByPass = new cByPassEligibility();

            using (NpgsqlConnection oConn = GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_BypassCodeEligibility_Get";
                    oCmd.Connection = oConn;
                    oCmd.Parameters.AddWithValue("@ClientID", iClientID);
                    oCmd.Parameters.AddWithValue("@SerialNum", sSerialNum);

                    // CloseConnection ties the connection's lifetime to the reader, so closing the
                    // reader also closes the connection. ExecuteReader needs the connection
                    // returned by GetConnectionJur to already be open.
                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            // Each row overwrites the same object, so when the procedure returns
                            // several rows, the values from the last row are the ones returned.
                            while (oDR.Read())
                            {
                                oByPass.IsAllowed = cNull.ToSysBoolean(oDR.GetValue(oDR.GetOrdinal("IsAllowed")));

                                // Integer columns go through cNull.ToSysInt32 with -1 as the
                                // second argument, in the same way as NumAllowed and NumUsed
                                // below.
                                oByPass.Interval = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("Interval")), -1);
                                oByPass.IntervalText = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("IntervalText")));

                                oByPass.NumAllowed = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("NumAllowed")), -1);
                                oByPass.NumUsed = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("NumUsed")), -1);
                                oByPass.ConvictionState = cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("ConvictionState")));
                            }
                        }

                        oDR.Close();
                    }
                }

                oConn.Close();
            }

            return oByPass;
        }
        
        /// <summary>
        /// Loads every region rule detail row, with no filter, from usp_RegionRuleDetails_Get into
        /// a new list. It maps rows inline instead of through MapDBObjToDataTransfer, so its
        /// handling of Value and DefaultValue differs from the keyed queries below.
        /// </summary>
        public List<RegionRuleDetailDR> GetRegionRuleDetails()
        {
            List<RegionRuleDetailDR> oList = new List<RegionRuleDetailDR>();

            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_RegionRuleDetails_Get";
                    oCmd.Connection = oConn;

                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            while (oDR.Read())
                            {
                                RegionRuleDetailDR oDetail = new RegionRuleDetailDR();

                                oDetail.RegionID = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("RegionID")), -1);
                                oDetail.RegionRuleDetailID = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("RegionRuleDetailID")), -1);
                                oDetail.RegionRuleID = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("RegionRuleID")), -1);

                                // Any exception thrown while reading or converting Value (for
                                // example a missing column) is swallowed, and the row keeps
                                // loading with "-1" in its place.
                                try
                                {
                                    oDetail.Value = Convert.ToString(cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("Value"))));
                                }
                                catch
                                {
                                    oDetail.Value = "-1"; 
                                }
                                oDetail.RegionTypeID = cNull.ToSysInt32(oDR.GetValue(oDR.GetOrdinal("RegionTypeID")), -1);

                                // Same pattern as Value: a failure on DefaultValue stores "-1" and
                                // does not abort the row or the list.
                                try
                                {
                                    oDetail.DefaultValue = Convert.ToString(cNull.ToSysString(oDR.GetValue(oDR.GetOrdinal("DefaultValue"))));
                                }
                                catch
                                {
                                    oDetail.DefaultValue = "-1";
                                }

                                oList.Add(oDetail);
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
        /// Resolves one rule for one region. With no region-specific rows, it falls back to the
        /// rule-wide default from GetRegionRuleDefaultValue. With rows present, it uses the first
        /// row's Value, and any further rows are ignored.
        /// </summary>
        public string GetRegionRuleByRegionIDRuleID(int iRegionID, int iRegionRuleID)
        {
            string sValue = "";

            List<RegionRuleDetailDR> oList = GetRegionRuleDetails(iRegionID, iRegionRuleID);

            if (oList.Count == 0)
            {
                sValue = GetRegionRuleDefaultValue(iRegionRuleID);
            }
            else
            {
                // This value can be null when the stored Value is an empty string, because
                // MapDBObjToDataTransfer maps that case to null. It can also stay unset when the
                // column is NULL. Either way, the default is not consulted in these cases.
                sValue = oList[0].Value;
            }

            return sValue;
        }

        /// <summary>
        /// Asks usp_DLStatusType_Required_Get whether a region requires a driver-licence status. It
        /// returns false when the procedure yields no rows.
        /// </summary>
        public bool IsDLStatusRequired(int iRegionID)
        {
            bool bReq = false;

            using (NpgsqlConnection oConn = GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_DLStatusType_Required_Get";
                    oCmd.Connection = oConn;
                    oCmd.Parameters.AddWithValue("@RegionID", iRegionID);

                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            while (oDR.Read())
                            {
                                // Reads the first column by position rather than by name. With
                                // several rows, the last row's value wins.
                                bReq = cNull.ToSysBoolean(oDR.GetValue(0));
                            }
                        }

                        oDR.Close();
                    }
                }

                oConn.Close();
            }

            return bReq;
        }

        /// <summary>
        /// Returns every detail row for one region and rule pair, each mapped by
        /// MapDBObjToDataTransfer. An empty list means the region has no override, which is how
        /// GetRegionRuleByRegionIDRuleID decides to fall back to the default.
        /// </summary>
        public List<PlusDataTransfer.RegionRuleDetailDR> GetRegionRuleDetails(int iRegionID, int iRegionRuleID)
        {
            List<RegionRuleDetailDR> oList = new List<RegionRuleDetailDR>();

            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                // CreateCommand already binds the command to oConn, so, unlike the unfiltered
                // overload, no Connection assignment is needed.
                using (NpgsqlCommand oCmd = oConn.CreateCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_RegionRuleDetails_GetByRegionIDRuleID";
                    oCmd.Parameters.AddWithValue("@RegionID", iRegionID);
                    oCmd.Parameters.AddWithValue("@RegionRuleID", iRegionRuleID);

                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            while (oDR.Read())
                            {
                                RegionRuleDetailDR oItem = MapDBObjToDataTransfer(oDR);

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
        /// Same shape as the region query, but keyed by location, and it calls
        /// usp_RegionRuleDetails_GetByLocationIDRuleID.
        /// </summary>
        public List<PlusDataTransfer.RegionRuleDetailDR> GetRegionRuleDetailsByLocationIDRuleID(int iLocationID, int iRegionRuleID)
        {
            List<RegionRuleDetailDR> oList = new List<RegionRuleDetailDR>();

            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand oCmd = oConn.CreateCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_RegionRuleDetails_GetByLocationIDRuleID";
                    oCmd.Parameters.AddWithValue("@LocationID", iLocationID);
                    oCmd.Parameters.AddWithValue("@RegionRuleID", iRegionRuleID);

                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            while (oDR.Read())
                            {
                                RegionRuleDetailDR oItem = MapDBObjToDataTransfer(oDR);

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
        /// Same shape again, keyed by jurisdiction, using
        /// usp_RegionRuleDetails_GetByJurisdictionIDRuleID.
        /// </summary>
        public List<PlusDataTransfer.RegionRuleDetailDR> GetRegionRuleDetailsByJurIDRuleID(int iJurisdictionID, int iRegionRuleID)
        {
            List<RegionRuleDetailDR> oList = new List<RegionRuleDetailDR>();

            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand oCmd = oConn.CreateCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_RegionRuleDetails_GetByJurisdictionIDRuleID";
                    oCmd.Parameters.AddWithValue("@JurisdictionID", iJurisdictionID);
                    oCmd.Parameters.AddWithValue("@RegionRuleID", iRegionRuleID);

                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            while (oDR.Read())
                            {
                                RegionRuleDetailDR oItem = MapDBObjToDataTransfer(oDR);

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
        /// Builds one RegionRuleDetailDR from the reader's current row. Callers must have called
        /// Read successfully before invoking it. Each column is assigned only when it is not NULL,
        /// so a NULL column leaves that property at whatever the new object starts with, rather
        /// than writing -1 as the unfiltered overload does.
        /// </summary>
        private RegionRuleDetailDR MapDBObjToDataTransfer(NpgsqlDataReader oDR)
        {
            RegionRuleDetailDR oItem = new RegionRuleDetailDR();

            if (!oDR.IsDBNull(oDR.GetOrdinal("RegionRuleID")))
                oItem.RegionRuleID = oDR.GetInt32(oDR.GetOrdinal("RegionRuleID"));

            if (!oDR.IsDBNull(oDR.GetOrdinal("RegionRuleDetailID")))
                oItem.RegionRuleDetailID = oDR.GetInt32(oDR.GetOrdinal("RegionRuleDetailID"));

            if (!oDR.IsDBNull(oDR.GetOrdinal("RegionID")))
                oItem.RegionID = oDR.GetInt32(oDR.GetOrdinal("RegionID"));

            if (!oDR.IsDBNull(oDR.GetOrdinal("RegionTypeID")))
                oItem.RegionTypeID = oDR.GetInt32(oDR.GetOrdinal("RegionTypeId"));

            if (!oDR.IsDBNull(oDR.GetOrdinal("Value")))
            {
                oItem.sValue = oDR.GetString(oDR.GetOrdinal("Value"));

                // The raw text is kept in sValue. Value receives it only when it is non-empty, and
                // an empty string becomes null.
                if (!string.IsNullOrEmpty(oItem.sValue))
                {
                    oItem.Value = oItem.sValue;
                }
                else oItem.Value = null;
            }

            if (!oDR.IsDBNull(oDR.GetOrdinal("DefaultValue")))
            {
                oItem.sDefaultValue = oDR.GetString(oDR.GetOrdinal("DefaultValue"));

                if (!string.IsNullOrEmpty(oItem.sDefaultValue))
                {
                    oItem.DefaultValue = oItem.sDefaultValue;
                }
                else
                {
                    // Unlike Value, an empty DefaultValue becomes "-1", while a NULL DefaultValue
                    // leaves both sDefaultValue and DefaultValue untouched.
                    oItem.DefaultValue = "-1";
                }
            }

            return oItem;
        }


        /// <summary>
        /// Fetches the rule-wide default through usp_RegionRule_GetDefaultValue. It returns "" when
        /// no row comes back, and returns the last row's value when several do.
        /// </summary>
        public string GetRegionRuleDefaultValue(int iRegionRuleID)
        {
            string sValue = "";

            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand oCmd = oConn.CreateCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_RegionRule_GetDefaultValue";
                    oCmd.Parameters.AddWithValue("@RegionRuleID", iRegionRuleID);

                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            while (oDR.Read())
                            {
                                // GetString is called without an IsDBNull check, unlike the checks
                                // in MapDBObjToDataTransfer.
                                sValue = oDR.GetString(oDR.GetOrdinal("DefaultValue"));
                            }
                        }

                        oDR.Close();
                    }

                }

                oConn.Close();
            }

            return sValue;
        }
    }

}
