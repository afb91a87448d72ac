using System.Data;
using Npgsql;
using PlusDataTransfer;
using PlusCommon;

namespace PlusDataMgr
{
    /// <summary>
    /// Unit lookups on the base connection.
    /// </summary>
    public class cUnitMgr : cDataMgrBase
    {
        public cUnitMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// The unit type with that id; an unknown id gives an empty unit type (Description null).
        /// </summary>
        public cUnitType GetUnitTypeByUnitTypeID(int iUnitTypeID)
        {
            cUnitType oUnitType = new cUnitType();
            using (NpgsqlConnection cn = GetConnectionBase())
            {
                using (NpgsqlCommand cm = cn.CreateCommand())
                {
                    cm.CommandType = CommandType.StoredProcedure;
                    cm.CommandText = "usp_UnitType_GetByUnitTypeID";
                    cm.Parameters.AddWithValue("@UnitTypeID", iUnitTypeID);
                    using (NpgsqlDataReader dr = cm.ExecuteReader())
                    {
                        if (dr.Read())
                            oUnitType.Description = cNull.ToNString(dr.GetValue(dr.GetOrdinal("Description")));
                    }
                }
            }
            return oUnitType;
        }
    }
}
