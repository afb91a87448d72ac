/*
 * Reads enrollment codes in two ways: through the PlusBaseDB context, copying entity fields into
 * cEnrollmentCode objects, and through stored procedures run on a connection from
 * GetConnectionBase. The procedure results are mapped from the first two columns of each row into
 * cTupleID ID and description pairs. Each method creates and disposes its own context or
 * connection, so the methods share no state and need no call order. Where nothing matches, the
 * methods return an empty list or an object with default values, never null.
 */
using System.Collections.Generic;
using System.Linq;
using PlusCommon;
using PlusDataTransfer;
using PlusDataMgr.PlusBaseContext;

namespace PlusDataMgr
{
    public class cEnrollmentCodeMgr : cDataMgrBase
    {
        public cEnrollmentCodeMgr(cConfigInfo oConfigInfo,
                                  string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Returns every code whose Active flag is true, across all regions and locations, with no
        /// sort applied, so the order is whatever the database returns.
        /// </summary>
        public List<cEnrollmentCode> GetActiveEnrollmentCodes()
        {
            List<cEnrollmentCode> ccEnrollmentCodes = new List<cEnrollmentCode>();

            using (var dc = new PlusBaseDB(GetConnectionStringAs(true)))
            {
                List<PlusEnrollmentCode> peecs = new List<PlusEnrollmentCode>();
                peecs = dc.PlusEnrollmentCodes.Where(ec => ec.Active == true).ToList();
                if (peecs != null)
                {
                    // Each entity becomes a new cEnrollmentCode with the same nine fields copied
                    // one to one; the same mapping appears in the two methods below, so a field
                    // added to the transfer type must be copied in all three places.
                    foreach (var peec in peecs)
                    {
                        cEnrollmentCode ccEnrollmentCode = new cEnrollmentCode();
                        ccEnrollmentCode.EnrollmentCodeId = peec.EnrollmentCodeId;
                        ccEnrollmentCode.EnrollmentCode = peec.EnrollmentCode;
                        ccEnrollmentCode.Description = peec.Description;
                        ccEnrollmentCode.RegionId = peec.RegionId;
                        ccEnrollmentCode.LocationId = peec.LocationId;
                        ccEnrollmentCode.FeeGroupId = peec.FeeGroupId;
                        ccEnrollmentCode.PartnerId = peec.PartnerId;
                        ccEnrollmentCode.Active = peec.Active;
                        ccEnrollmentCode.CreditAmount = peec.CreditAmount;
                        ccEnrollmentCodes.Add(ccEnrollmentCode);
                    }
                }
            }

            return ccEnrollmentCodes;
        }

        /// <summary>
        /// Only codes that match both the region and the location and are marked active are
        /// returned; an unknown pair gives an empty list.
        /// </summary>
        public List<cEnrollmentCode> GetEnrollmentCodesForCountyLocation(int iCountyRegionID, int iLocationID)
        {
            List<cEnrollmentCode> ccEnrollmentCodes = new List<cEnrollmentCode>();

            using (var dc = new PlusBaseDB(GetConnectionStringAs(true)))
            {
                List<PlusEnrollmentCode> peecs = new List<PlusEnrollmentCode>();
                peecs = dc.PlusEnrollmentCodes.Where(ec => ec.RegionId == iCountyRegionID && ec.LocationId == iLocationID && ec.Active == true).ToList();
                if (peecs != null && peecs.Count > 0)
                {
                    foreach (var peec in peecs)
                    {
                        cEnrollmentCode ccEnrollmentCode = new cEnrollmentCode();
                        ccEnrollmentCode.EnrollmentCodeId = peec.EnrollmentCodeId;
                        ccEnrollmentCode.EnrollmentCode = peec.EnrollmentCode;
                        ccEnrollmentCode.Description = peec.Description;
                        ccEnrollmentCode.RegionId = peec.RegionId;
                        ccEnrollmentCode.LocationId = peec.LocationId;
                        ccEnrollmentCode.FeeGroupId = peec.FeeGroupId;
                        ccEnrollmentCode.PartnerId = peec.PartnerId;
                        ccEnrollmentCode.Active = peec.Active;
                        ccEnrollmentCode.CreditAmount = peec.CreditAmount;
                        ccEnrollmentCodes.Add(ccEnrollmentCode);
                    }
                }
            }
            // The sort runs in memory after the context is closed, ascending by Description with
            // the default string comparer, so codes described as Beta and Alpha come back with
            // Alpha first.
            ccEnrollmentCodes = ccEnrollmentCodes.OrderBy(ec => ec.Description).ToList();
            return ccEnrollmentCodes;
        }

        /// <summary>
        /// Finds a code by ID whatever its Active flag, so inactive codes are returned too.
        /// </summary>
        public cEnrollmentCode GetEnrollmentCode(int enrollmentCodeId)
        {
            // Created before the query so that a missing ID returns this object with default field
            // values rather than null; callers detect a miss from its default EnrollmentCodeId.
            cEnrollmentCode ccEnrollmentCode = new cEnrollmentCode();

            using (var dc = new PlusBaseDB(GetConnectionStringAs(true)))
            {
                PlusEnrollmentCode peec = new PlusEnrollmentCode();
                // FirstOrDefault gives null when no row has the ID and replaces the instance made
                // above; the null check then leaves ccEnrollmentCode unfilled.
                peec = dc.PlusEnrollmentCodes.Where(ec => ec.EnrollmentCodeId == enrollmentCodeId).FirstOrDefault();
                if (peec != null)
                {
                    ccEnrollmentCode.EnrollmentCodeId = peec.EnrollmentCodeId;
                    ccEnrollmentCode.EnrollmentCode = peec.EnrollmentCode;
                    ccEnrollmentCode.Description = peec.Description;
                    ccEnrollmentCode.RegionId = peec.RegionId;
                    ccEnrollmentCode.LocationId = peec.LocationId;
                    ccEnrollmentCode.FeeGroupId = peec.FeeGroupId;
                    ccEnrollmentCode.PartnerId = peec.PartnerId;
                    ccEnrollmentCode.Active = peec.Active;
                    ccEnrollmentCode.CreditAmount = peec.CreditAmount;
                }
            }

            return ccEnrollmentCode;
        }

        /// <summary>
        /// Runs a stored procedure for a state region and returns one cTupleID per result row in
        /// the procedure's order. It takes column 0 as the ID and column 1 as the description by
        /// position, so the procedure's column order must not change.
        /// </summary>
        public List<cTupleID> GetEnrollmentCodeIDsWPartnersForState(int iStateRegionID)
        {
            List<cTupleID> ccTupleIDs = new List<cTupleID>();
            // No Open call is made here, so the connection from GetConnectionBase must already be
            // open for ExecuteReader to work.
            using (var sqlConn = GetConnectionBase())
            {
                using (var sqlComm = sqlConn.CreateCommand())
                {
                    // create parameters
                    sqlComm.CommandText = "usp_EnrollmentCodeIDs_WPartner_GetByStateID";
                    // With CommandType.StoredProcedure, CommandText is the procedure name and the
                    // parameters are passed to that procedure rather than to SQL text.
                    sqlComm.CommandType = System.Data.CommandType.StoredProcedure;
                    sqlComm.Parameters.Clear();
                    sqlComm.Parameters.AddWithValue("@StateRegionID", iStateRegionID);

                    using (var SQLReader = sqlComm.ExecuteReader())
                    {
                        while (SQLReader.Read())
                        {
                            cTupleID ccTupleID = new cTupleID();
                            // -1 is passed to cNull.ToSysInt32 as the fallback ID, so callers
                            // should treat an ID of -1 as unusable.
                            ccTupleID.ID = cNull.ToSysInt32(SQLReader.GetValue(0), -1);
                            ccTupleID.Description = cNull.ToSysString(SQLReader.GetValue(1));
                            ccTupleIDs.Add(ccTupleID);
                        }
                        SQLReader.Close();
                    }
                }

                if (sqlConn.State == System.Data.ConnectionState.Open)
                    sqlConn.Close();
                sqlConn.Dispose();
            }

            return ccTupleIDs;
        }

        /// <summary>
        /// Reads only the first row the procedure returns and ignores any others; with no row, the
        /// returned cTupleID keeps its default values rather than being null.
        /// </summary>
        public cTupleID GetEnrollmentCodeIDWPartner(int iEnrollmentCodeID)
        {
            cTupleID ccTupleID = new cTupleID();
            using (var sqlConn = GetConnectionBase())
            {
                using (var sqlComm = sqlConn.CreateCommand())
                {
                    // create parameters
                    sqlComm.CommandText = "usp_EnrollmentCodeID_WPartner_Get";
                    sqlComm.CommandType = System.Data.CommandType.StoredProcedure;
                    sqlComm.Parameters.Clear();
                    sqlComm.Parameters.AddWithValue("@EnrollmentCodeID", iEnrollmentCodeID);

                    using (var sqlReader = sqlComm.ExecuteReader())
                    {
                        if (sqlReader.Read())
                        {
                            ccTupleID.ID = cNull.ToSysInt32(sqlReader.GetValue(0), -1);
                            ccTupleID.Description = cNull.ToSysString(sqlReader.GetValue(1));
                        }
                        sqlReader.Close();
                    }
                }

                if (sqlConn.State == System.Data.ConnectionState.Open)
                    sqlConn.Close();
                sqlConn.Dispose();
            }

            return ccTupleID;
        }


        /// <summary>
        /// Returns a list, but because a single if is used rather than a loop, it holds at most one
        /// entry, taken from the first row; an empty list means the procedure returned no rows.
        /// </summary>
        public List<cTupleID> GetEnrollmentCodeFeeGroupType(int iEnrollmentCodeID)
        {
            List<cTupleID> ccTupleIDs = new List<cTupleID>();
            using (var sqlConn = GetConnectionBase())
            {
                using (var sqlComm = sqlConn.CreateCommand())
                {
                    // create parameters
                    sqlComm.CommandText = "usp_EnrollmentCodeFeeGroupType_Get";
                    sqlComm.CommandType = System.Data.CommandType.StoredProcedure;
                    sqlComm.Parameters.Clear();
                    sqlComm.Parameters.AddWithValue("@EnrollmentCodeID", iEnrollmentCodeID);

                    using (var SQLReader = sqlComm.ExecuteReader())
                    {
                        if (SQLReader.Read())
                        {
                            cTupleID ccTupleID = new cTupleID();
                            ccTupleID.ID = cNull.ToSysInt32(SQLReader.GetValue(0), -1);
                            ccTupleID.Description = cNull.ToSysString(SQLReader.GetValue(1));
                            ccTupleIDs.Add(ccTupleID);
                        }
                        SQLReader.Close();
                    }
                }

                if (sqlConn.State == System.Data.ConnectionState.Open)
                    sqlConn.Close();
                sqlConn.Dispose();
            }

            return ccTupleIDs;
        }

        /// <summary>
        /// Same shape as GetEnrollmentCodeFeeGroupType but against a different procedure: zero or
        /// one cTupleID built from columns 0 and 1 of the first row.
        /// </summary>
        public List<cTupleID> GetEnrollmentCodeFeeGroup(int iEnrollmentCodeID)
        {
            List<cTupleID> ccTupleIDs = new List<cTupleID>();
            using (var sqlConn = GetConnectionBase())
            {
                using (var sqlComm = sqlConn.CreateCommand())
                {
                    // create parameters
                    sqlComm.CommandText = "usp_EnrollmentCodeFeeGroup_EnrollmentCodeID_Get";
                    sqlComm.CommandType = System.Data.CommandType.StoredProcedure;
                    sqlComm.Parameters.Clear();
                    sqlComm.Parameters.AddWithValue("@EnrollmentCodeID", iEnrollmentCodeID);

                    using (var sqlReader = sqlComm.ExecuteReader())
                    {
                        if (sqlReader.Read())
                        {
                            cTupleID ccTupleID = new cTupleID();
                            ccTupleID.ID = cNull.ToSysInt32(sqlReader.GetValue(0), -1);
                            ccTupleID.Description = cNull.ToSysString(sqlReader.GetValue(1));
                            ccTupleIDs.Add(ccTupleID);
                        }
                        sqlReader.Close();
                    }
                }

                if (sqlConn.State == System.Data.ConnectionState.Open)
                    sqlConn.Close();
                sqlConn.Dispose();
            }

            return ccTupleIDs;
        }
    }
}
