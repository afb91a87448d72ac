/*
 * Fetches the states linked to one jurisdiction by running a stored procedure on the base
 * connection and turning each returned row into an ID and description pair. When no rows come
 * back, the caller gets an empty list.
 */
using System.Collections.Generic;
using System.Data;
using Npgsql;

using PlusDataTransfer;
using PlusCommon;

namespace PlusDataMgr
{
	public class cJurisdictionMgr : cDataMgrBase
	{
		public cJurisdictionMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
			: base(oConfigInfo, sConnectionStringJur) { }

		public List<cTupleID> GetStatesForJur(int jurisdictionID)
		{
			List<cTupleID> oStates = new List<cTupleID>();

			using(NpgsqlConnection oConn = GetConnectionBase())
			{
				using (NpgsqlCommand oCommand = new NpgsqlCommand())
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.CommandText = "usp_Jurisdiction_GetStatesList";
					oCommand.Connection = oConn;

					oCommand.Parameters.AddWithValue("@JurisdictionID", jurisdictionID);

					using (NpgsqlDataReader oRdr = oCommand.ExecuteReader(CommandBehavior.CloseConnection))
					{
						if (oRdr != null)
						{
							while (oRdr.Read())
							{
								cTupleID oUser = new cTupleID();

								// RegionID becomes the pair's ID, with -1 passed as the fallback
								// argument. The Description column becomes its text.
								oUser.ID = cNull.ToSysInt32(oRdr.GetValue(oRdr.GetOrdinal("RegionID"))
									, -1);
								oUser.Description = cNull.ToSysString(oRdr.GetValue(oRdr.GetOrdinal("Description")));
								
								oStates.Add(oUser);
							}
						}

						oRdr.Close();
					}
				}

				oConn.Close();
			}

			return oStates;
		}
	}
}
