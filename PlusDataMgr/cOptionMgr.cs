/*
 * Saves a jurisdiction's unified state option by passing the jurisdiction, option setting, default
 * flag and acting user to one stored procedure, over a new connection from the base class on each
 * call.
 */
using System.Data;
using Npgsql;
using PlusResources;
using PlusDataTransfer;
using PlusCommon;

namespace PlusDataMgr
{
    public class cOptionMgr : cDataMgrBase
    {
        public cOptionMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
        {
        }

        /// <summary>
        /// Saves one unified state option setting for a jurisdiction, with iWebUserID recorded as
        /// the user making the change; no result is returned and database errors propagate.
        /// </summary>
        public void SaveUnifiedStateOption(int iJurID, int iUnifiedUnitOptionSettingID, bool bUnifiedDefault, int iWebUserID)
        {
            // Each call gets its own connection, and the using block releases it even when the
            // procedure throws.
            using (NpgsqlConnection oConnection = this.GetConnectionBase())
            {
                using (NpgsqlCommand oCommand = new NpgsqlCommand())
                {
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.CommandText = "usp_UnifiedStateOption_Save";
                    oCommand.Connection = oConnection;
                    // Values are bound by name, so each name must match a procedure parameter;
                    // AddWithValue infers the database type from the C# type, which is int or bool
                    // here.
                    oCommand.Parameters.AddWithValue("@JurID", iJurID);
                    oCommand.Parameters.AddWithValue("@UnifiedUnitOptionSettingID", iUnifiedUnitOptionSettingID);
                    oCommand.Parameters.AddWithValue("@UnifiedDefault", bUnifiedDefault);
                    oCommand.Parameters.AddWithValue("@WebUserID", iWebUserID);
                    oCommand.ExecuteNonQuery();
                }
                oConnection.Close();
            }
        }
    }
}
