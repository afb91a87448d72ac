/*
 * Looks up web users and creates password-reset links against the unified database. GetWebUserInfo
 * queries through the UnifiedContext created in the constructor. CreateResetPasswordLink does not
 * use that context; it calls a stored procedure over its own Npgsql connection built from the
 * "UnifiedContext" connection string. Both methods report failure through a sentinel value rather
 * than an exception.
 */
using System.Linq;
using System.Data;
using Npgsql;
using System;
using System.Configuration;
using UnifiedDomain;
using PlusCommon;
using System.Net;

namespace UnifiedBusiness
{
    public class WebUserSecure
    {
        private UnifiedContext _Context;        
        public WebUserSecure()
        {
            _Context = new UnifiedContext("UnifiedContext");
        }

        /// <summary>
        /// Retrieves the active web user with the given user name
        /// </summary>
        /// <param name="webUserName">User name of web user</param>
        /// <returns>Web user</returns>
        public UnifiedDomain.WebUser GetWebUserInfo(string webUserName)
        {
            UnifiedDomain.WebUser retVal;

            try
            {
                // Only active users match. FirstOrDefault yields null when none does, so the
                // method can return null.
                var WebUser = (from webUser in _Context.WebUsers
                               where webUser.UserName == webUserName &&
                                     webUser.Active == true
                               select webUser).FirstOrDefault();

                retVal = WebUser;

            }
            catch
            {
                // Any exception in the query yields a new WebUser named "Error" instead of null,
                // so callers must check for both outcomes.
                UnifiedDomain.WebUser webUser = new UnifiedDomain.WebUser();
                webUser.UserName = "Error";
                retVal = webUser;
            }

            return retVal;
        }

        /// <summary>
        /// Create Reset Password link so that the user can reset password
        /// </summary>
        /// <param name="webUserID">Id of web user</param>
        /// <param name="requestIP">IP address</param>        
        /// <param name="iRetWebUserId">webUserId RETURN PARAM</param>
        /// <returns>link to access</returns>
        public string CreateResetPasswordLink(int webUserID, IPAddress requestIP, ref int iRetWebUserId)
        {
            string retVal = "";

            try
            {
                // The connection string is read from ConfigurationManager on every call, and a
                // missing "UnifiedContext" entry throws inside the try.
                using (NpgsqlConnection conn = SQLHelper.GetConnectionFrom(ConfigurationManager.ConnectionStrings["UnifiedContext"].ConnectionString))
                {
                    using (NpgsqlCommand comm = new NpgsqlCommand())
                    {
                        comm.Connection = conn;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.CommandText = "dbo.usp_ResetPassword_CreateLink";
                        comm.Parameters.AddWithValue("@WebUserId", webUserID);
                        comm.Parameters.AddWithValue("@CompanyID", (int)Enums.Company.Provision);
                        comm.Parameters.AddWithValue("@RequestIP", requestIP.ToString());
                        comm.Parameters.AddWithValue("@RequestApp", "PlusWebsite");

                        // CloseConnection closes the connection as soon as the reader is disposed.
                        using (NpgsqlDataReader reader = comm.ExecuteReader(CommandBehavior.CloseConnection))
                        {
                            if (reader != null)
                            {
                                // If the procedure returns several rows, the last row's values
                                // win. With no rows, retVal stays "" and iRetWebUserId keeps the
                                // caller's value.
                                while (reader.Read())
                                {
                                    retVal = reader.GetValue(reader.GetOrdinal("LinkId")).ToString();
                                    // This is an unboxing cast, so WebUserId must come back as a
                                    // 32-bit integer; any other type throws, and the method
                                    // returns the error text.
                                    iRetWebUserId = (int)reader.GetValue(reader.GetOrdinal("WebUserId"));
                                }
                            }

                            reader.Close();
                        }
                    }

                    conn.Close();
                }     

                return retVal.ToString();
            }
            catch (System.Exception)
            {
                // Any failure replaces the link id with this text, and iRetWebUserId may be left
                // at the caller's value or at a value set before the failure.
                retVal = "Error generating link";
            }

            return retVal;
        }
    }
}
