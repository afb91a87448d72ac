/*
 * Asks the database to create a password-reset link for a web user through a stored procedure and
 * hands back the link identifier along with the user ID the procedure reports. Every failure
 * becomes a fixed error string instead of an exception, so callers always get a string.
 */
using System;
using Npgsql;
using System.Net;
using PlusResources;
using PlusDataTransfer;
using PlusCommon;

namespace PlusDataMgr
{
    public class cSecurityMgr : cDataMgrBase
    {
        #region member variables
		#endregion
		#region constructors
        public cSecurityMgr(cConfigInfo oConfigInfo, string sConnectionStringJur)
            : base(oConfigInfo, sConnectionStringJur)
		{
		}
		#endregion
		#region public functions

        /// <summary>
        /// Returns the LinkId column as text and writes the WebUserId column into iRetWebUserId. If
        /// the procedure yields no rows, the result is an empty string and iRetWebUserId keeps its
        /// incoming value.
        /// </summary>
        public string CreateResetPasswordLink(int iWebUserID, int iBrandId, IPAddress oRequestIP, ref int iRetWebUserId)
        {
            string oLinkId = "";
            try
            {
                using (NpgsqlConnection oConnection = GetConnectionBase())
                {
                    using (NpgsqlCommand oCommand = new NpgsqlCommand())
                    {
                        oCommand.Connection = oConnection;
                        oCommand.CommandType = System.Data.CommandType.StoredProcedure;
                        oCommand.CommandText = "dbo.usp_ResetPassword_CreateLink";
                        oCommand.Parameters.AddWithValue("@WebUserId", iWebUserID);
                        oCommand.Parameters.AddWithValue("@BrandId", iBrandId);
                        oCommand.Parameters.AddWithValue("@RequestIP", oRequestIP.ToString());
                        oCommand.Parameters.AddWithValue("@RequestApp", "PlusWebsite");
                        // CloseConnection closes the connection when the reader is closed. If
                        // several rows come back, the last row's values win.
                        using (NpgsqlDataReader dr = oCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection))
                        {
                            if (dr != null)
                            {
                                while (dr.Read())
                                {
                                    oLinkId = dr.GetValue(dr.GetOrdinal("LinkId")).ToString();
                                    iRetWebUserId = (int)dr.GetValue(dr.GetOrdinal("WebUserId"));
                                }
                            }
                            dr.Close();
                        }
                    }
                    oConnection.Close();
                }
                return oLinkId.ToString();
            }
            catch (Exception ex)
            {
                // Any exception lands here, such as a null oRequestIP or a WebUserId column that
                // is not an int, and it replaces any link already read.
                oLinkId = "Error generating link";
            }
            return oLinkId;
        } 
		#endregion		
    }
}
