using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using PlusResources;
using PlusDataTransfer;
using PlusCommon;

namespace PlusDataMgr
{
    public class cSolutionManufacturerMgr : cDataMgrBase
    {
        public cSolutionManufacturerMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) 
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Reads all solution manufacturers; an empty result gives an empty list, never null.
        /// </summary>
        public List<cSolutionManufacturerDR> GetSolutionManufacturers()
        {
            List<cSolutionManufacturerDR> outList = new List<cSolutionManufacturerDR>();
            using (SqlConnection oConnection = this.GetConnectionBase())
            {
                using (SqlCommand oCommand = new SqlCommand())
                {
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.CommandText = "usp_SolutionManufacturers_Get";
                    oCommand.Connection = oConnection;
                    // Allows 60 seconds instead of the 30-second default before the query times
                    // out.
                    oCommand.CommandTimeout = 60;
                    
                    // CloseConnection closes the connection when the reader closes, so the later
                    // Close is redundant but harmless.
                    using (SqlDataReader dr = oCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection))
                    {
                        if (dr != null)
                        {
                            while (dr.Read())
                            {
                                cSolutionManufacturerDR oSolutionManufacturer = new cSolutionManufacturerDR();

                                // Null ids and user ids map to -1 so callers can tell a missing
                                // value from a real key.
                                oSolutionManufacturer.SolutionManufacturerID = cNull.ToSysInt32(dr.GetSqlValue(dr.GetOrdinal("SolutionManufacturerID")), -1);
                                oSolutionManufacturer.ManufacturerName = cNull.ToSysString(dr.GetSqlValue(dr.GetOrdinal("ManufacturerName")));
                                oSolutionManufacturer.DryGas = cNull.ToSysBoolean(dr.GetSqlValue(dr.GetOrdinal("DryGas")));
                                oSolutionManufacturer.WetBath = cNull.ToSysBoolean(dr.GetSqlValue(dr.GetOrdinal("WetBath")));
                                oSolutionManufacturer.AddBy = cNull.ToSysInt32(dr.GetSqlValue(dr.GetOrdinal("AddBy")), -1);
                                oSolutionManufacturer.AddDT = cNull.ToSysDateTime(dr.GetSqlValue(dr.GetOrdinal("AddDT")));
                                oSolutionManufacturer.ModBy = cNull.ToSysInt32(dr.GetSqlValue(dr.GetOrdinal("ModBy")), -1);
                                oSolutionManufacturer.ModDT = cNull.ToSysDateTime(dr.GetSqlValue(dr.GetOrdinal("ModDT")));
                                oSolutionManufacturer.Active = cNull.ToSysBoolean(dr.GetSqlValue(dr.GetOrdinal("Active")));
     
                                outList.Add(oSolutionManufacturer);
                            }
                        }
                        dr.Close();
                    }
                }
                oConnection.Close();
            }
            return outList;
        }
    }
}
