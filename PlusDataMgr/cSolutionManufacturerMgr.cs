/*
 * Reads the full list of solution manufacturers with one stored procedure and maps each row into a
 * cSolutionManufacturerDR, turning database nulls into defaults through the cNull helpers. The
 * connection comes from the base class and the command runs with a longer timeout. Rows are copied
 * into a list, which is returned once the reader and connection are closed.
 */
using System.Collections.Generic;
using System.Data;
using Npgsql;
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
            using (NpgsqlConnection oConnection = this.GetConnectionBase())
            {
                using (NpgsqlCommand oCommand = new NpgsqlCommand())
                {
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.CommandText = "usp_SolutionManufacturers_Get";
                    oCommand.Connection = oConnection;
                    // Allows 60 seconds instead of the 30-second default before the query times
                    // out.
                    oCommand.CommandTimeout = 60;
                    
                    // CloseConnection closes the connection when the reader closes, so the later
                    // Close is redundant but harmless.
                    using (NpgsqlDataReader dr = oCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection))
                    {
                        if (dr != null)
                        {
                            // Each Read moves to the next row, and the loop builds one object per
                            // row, so the list keeps the procedure's row order.
                            while (dr.Read())
                            {
                                // A new object is created for every row, so list entries never
                                // share state.
                                cSolutionManufacturerDR oSolutionManufacturer = new cSolutionManufacturerDR();

                                // Null ids and user ids map to -1 so callers can tell a missing
                                // value from a real key.
                                oSolutionManufacturer.SolutionManufacturerID = cNull.ToSysInt32(dr.GetValue(dr.GetOrdinal("SolutionManufacturerID")), -1);
                                // GetOrdinal finds each column by name, so a column missing from
                                // the result set throws. Text, flag and date columns use cNull
                                // overloads with no explicit fallback, so their null defaults are
                                // whatever those helpers return.
                                oSolutionManufacturer.ManufacturerName = cNull.ToSysString(dr.GetValue(dr.GetOrdinal("ManufacturerName")));
                                oSolutionManufacturer.DryGas = cNull.ToSysBoolean(dr.GetValue(dr.GetOrdinal("DryGas")));
                                oSolutionManufacturer.WetBath = cNull.ToSysBoolean(dr.GetValue(dr.GetOrdinal("WetBath")));
                                oSolutionManufacturer.AddBy = cNull.ToSysInt32(dr.GetValue(dr.GetOrdinal("AddBy")), -1);
                                oSolutionManufacturer.AddDT = cNull.ToSysDateTime(dr.GetValue(dr.GetOrdinal("AddDT")));
                                oSolutionManufacturer.ModBy = cNull.ToSysInt32(dr.GetValue(dr.GetOrdinal("ModBy")), -1);
                                oSolutionManufacturer.ModDT = cNull.ToSysDateTime(dr.GetValue(dr.GetOrdinal("ModDT")));
                                oSolutionManufacturer.Active = cNull.ToSysBoolean(dr.GetValue(dr.GetOrdinal("Active")));
     
                                outList.Add(oSolutionManufacturer);
                            }
                        }
                        dr.Close();
                    }
                }
                oConnection.Close();
            }
            // The whole list is built in memory before it is returned; nothing is streamed to the
            // caller.
            return outList;
        }
    }
}
