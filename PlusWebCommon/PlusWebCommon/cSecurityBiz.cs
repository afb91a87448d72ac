/*
 * Checks web user logins and handles password changes, password resets and reset-link emails, and
 * builds each user's list of security function codes, all against the WebUsers data in one
 * repository. The config object and the repository are created lazily and kept per instance:
 * RepoBase reads its connection string through ConfigInfo, so every database method shares one
 * context. Each public method finds a WebUser by UserName, runs its checks in a fixed order and
 * persists changed entity fields through SaveChanges. ResetUserPassword and SendForgotPassword
 * both pass through SendPasswordLink, which builds the link and sends it through SendMail.
 */
using System;
using System.Linq;
using System.Collections.Generic;

using System.Net;
using System.Net.Sockets;

using Microsoft.EntityFrameworkCore;
using System.Configuration;

using PlusCommon;
using PlusCommonSecure;
using PlusDataTransfer;
using PlusDomain;
using PlusResource;
using PlusBusi;

// IT: master page uses this site. includes sec login
namespace PlusWebCommon
{
    // ------------------------------------------------------------------------
    public class cSecurityBiz
    {
        /// <summary>
        /// Stays null until the constructor sets it or ConfigInfo builds a fallback;
        /// SendPasswordLink reads this field directly, not through ConfigInfo.
        /// </summary>
        protected cConfigInfoSecure m_oConfigInfo = null;

        /// <summary>
        /// Built once by RepoBase and reused, so entities loaded by one method stay tracked and are
        /// written by that method's SaveChanges; the attribute keeps the context out of
        /// serialization.
        /// </summary>
        [NonSerialized]
        protected IRepositoryBase m_oRepoBase = null;

        /// <summary>
        /// Result of ChangePassword; as a struct, its fields keep default values unless the method
        /// sets them.
        /// </summary>
        public struct ChangePassword_Response
        {
            public LoginReturnType nReturnCode;
            /// <summary>
            /// Set only once the old password has matched, so it stays at its default for an
            /// unknown user or a wrong password.
            /// </summary>
            public WebUserID nWebUserID;
        }
        //----------------------------------------------------------------------
        // IT: used by LogonController
        public cSecurityBiz(cConfigInfoSecure oConfigInfo) {
            this.m_oConfigInfo = oConfigInfo;
        }

        //====================================================================
        //----------------------------------------------------------------------
        // IT: get security config info
        public cConfigInfoSecure ConfigInfo() {
            if (this.m_oConfigInfo == null) {
                // Fallback used when no config object was passed in or it was null; it is read
                // from ConfigurationManager under the keys shown.
                this.m_oConfigInfo = new cConfigInfoSecure(null, "ConfigMode", "PlusBaseDb", ConfigSource.ConfigurationManager);
            }

            return this.m_oConfigInfo;
        }

        //----------------------------------------------------------------------
        // IT: get repository
        public IRepositoryBase RepoBase() {
            if (m_oRepoBase == null) {
                // Created on first call only; later calls return the same context.
                m_oRepoBase = new BaseContext(ConfigInfo().ConnectionStringBase);
            }

            return m_oRepoBase;
        }

        //--------------------------------------------------------------------
        // IT: - used by LogonController cAdminLogonVerify.Login
        public cSecurityLoginData VerifyLogin(string sUserName, string sPassword, string sPublicIP) {
            // IT: Set default return object
            cSecurityLoginData clsReturnData = new cSecurityLoginData();
            // Every early return leaves this invalid; a real location is set only on the success
            // path.
            clsReturnData.LastLocationID = LocationID.Invalid;

            // IT: Get database connection
            IRepositoryBase oDB = this.RepoBase();

            // IT: get user
            WebUser oUser = oDB.WebUsers.FirstOrDefault(x => x.UserName == sUserName);

            if (oUser == null)
            {
                // IT: user cannot be found
                clsReturnData.ReturnCode = LoginReturnType.InvalidUserNameOrPassword;
                // Unknown user names get the same code as a wrong password.
                return clsReturnData;
            }

            #region User validations
            
            if (!oUser.Active)
            {
                // IT: Inactive user
                clsReturnData.ReturnCode = LoginReturnType.Inactive;
                // An inactive user returns without SaveChanges, so nothing is counted or written.
                return clsReturnData;
            }

            if (oUser.Password != sPassword)
            {
                // IT: Password does not match
                clsReturnData.ReturnCode = oUser.LoginInvalidAttempt();
                // Persists whatever LoginInvalidAttempt changed on the user before returning its
                // code.
                oDB.SaveChanges();

                return clsReturnData;
            }

            // IT: Populate return values
            clsReturnData.WebUserID = (WebUserID)oUser.WebUserID;
            // Identity fields are filled before the lock check, so a locked user's result still
            // carries ID, type and name.
            clsReturnData.WebUserTypeID = (WebUserTypeID)oUser.WebUserTypeID;
            
            clsReturnData.FullName = oUser.FirstName + " " + oUser.LastName;

            // Check if locked

            if (oUser.Locked == true)
            {
                clsReturnData.ReturnCode = LoginReturnType.Inactive;
                // A null count stays null; otherwise it goes up by one, for example 3 becomes 4.
                oUser.InvalidAttempts = oUser.InvalidAttempts == null ? (short?)null : (short)(oUser.InvalidAttempts + 1);
                oDB.SaveChanges();
                return clsReturnData;
            }
            
            // Check if the user must change the password
            if (oUser.MustChangePW == true)
            {
                // Returns before the attempt reset below and without SaveChanges, so the user's
                // stored counters and access data stay unchanged.
                clsReturnData.ReturnCode = LoginReturnType.ChangePassword;
                return clsReturnData;
            }
            
            // IT: Reset invalid attempts
            oUser.InvalidAttempts = 0;
            // These changes are saved on every later path, including the missing-jurisdiction and
            // expired-password returns.
            oUser.LastAccessDT = DateTime.Now;
            oUser.LastPublicIP = sPublicIP;

            #endregion

            // Sorting by DefaultLocation descending puts the row flagged as default first, so its
            // location and jurisdiction settings drive the expiry checks.
            var jurObj = (from wx in oDB.WebUserLocationXREFs where wx.WebUserID == oUser.WebUserID orderby wx.DefaultLocation descending select new { wx.LocationID, wx.Location.JurisdictionID, wx.Location.Jurisdiction.WarningDays, wx.Location.Jurisdiction.PasswordExpireDays }).FirstOrDefault();

            if (jurObj == null)
            {
                // A user with no location link cannot log in even with the right password; the
                // attempt reset and access time are still saved.
                clsReturnData.ReturnCode = LoginReturnType.MissingJurisdictionInLocationInWebUserLocationXREF;
                oDB.SaveChanges();
                return clsReturnData;
            }

            if (oUser.PasswordChangeDT != null)
            {
                // IT: Check if password expired, password last updated date + Number of Days Exoires is less than today's date
                DateTime passwordChangeDT = oUser.PasswordChangeDT.Value;
                // Expiry is measured against LastAccessDT, which was just set to now; with
                // PasswordExpireDays 90, a password changed 100 days ago is expired.
                DateTime passwordExpireDT = passwordChangeDT.AddDays(jurObj.PasswordExpireDays);
                if (passwordExpireDT < oUser.LastAccessDT)
                {
                    // Saves the reset counters and access data before reporting expiry.
                    oDB.SaveChanges();
                    clsReturnData.ReturnCode = LoginReturnType.PasswordExpired;
                    return clsReturnData;
                }
            }

            // A null PasswordChangeDT skips both expiry checks and yields plain Success.
            if (oUser.PasswordChangeDT != null)
            {
                // Check if within password expired warning period, password last updated date + Number of Days Exoires - password expire warning is less than today's date
                DateTime passwordChangeDT1 = oUser.PasswordChangeDT.Value;
                // The warning window starts WarningDays before expiry: with 90 and 10, a password
                // changed 85 days ago passes day 80 and gets the warning code.
                DateTime passwordExpireWarningDT = passwordChangeDT1.AddDays(jurObj.PasswordExpireDays - jurObj.WarningDays);
                if (passwordExpireWarningDT < oUser.LastAccessDT)
                {
                    clsReturnData.ReturnCode = LoginReturnType.Success_WillBePasswordExipredSoon;
                }
                else
                {
                    clsReturnData.ReturnCode = LoginReturnType.Success;
                }
            }
            else
            {
                clsReturnData.ReturnCode = LoginReturnType.Success;
            }
            
            // IT: Successful login
            clsReturnData.DefaultPage = oUser.DefaultPage;
            // A null last location becomes -1 before the cast.
            clsReturnData.LastLocationID = (LocationID)(oUser.LastLocationID == null ? -1 : oUser.LastLocationID.Value);
            clsReturnData.TechNumber = oUser.TechNumber == null ? 0 : oUser.TechNumber.Value;
            clsReturnData.DefaultJurisdictionID = (JurisdictionID)jurObj.JurisdictionID;
            clsReturnData.DefaultLocationID = (LocationID)jurObj.LocationID;
            // Users without a brand fall back to brand 1, as SendPasswordLink also does.
            clsReturnData.BrandId = (BrandID)(oUser.BrandId.HasValue ? oUser.BrandId.Value : 1);
            
            oDB.SaveChanges();

            return clsReturnData;
        }

        //--------------------------------------------------------------------
        // IT: used by ForgotPasswordController
        public ChangePassword_Response ChangePassword(string sUserName, string sOldCryptPassword, string sNewCryptPassword)
        {
            ChangePassword_Response oReturnData = new ChangePassword_Response();
            // Preset so an unknown user name returns this code with no other field set.
            oReturnData.nReturnCode = LoginReturnType.InvalidUserNameOrPassword;
            // Get database connection
            IRepositoryBase oDB = this.RepoBase();
            WebUser oUser = oDB.WebUsers.FirstOrDefault(x => x.UserName == sUserName);

            if (oUser == null)
            {
                return oReturnData;		// IT: DDD Error, user does not exits
            }

            // The old password is checked before the active and locked checks, so a wrong password
            // counts as an invalid attempt even for an inactive or locked user.
            if(oUser.Password != sOldCryptPassword)
            {
                oReturnData.nReturnCode = oUser.LoginInvalidAttempt();
                oDB.SaveChanges();
                return oReturnData;
            }

            oReturnData.nWebUserID = (WebUserID)oUser.WebUserID;

            // Check if user is active
            if (oUser.Active == false || oUser.Locked == true)
            {
                // Returns without SaveChanges, so the password is not changed.
                oReturnData.nReturnCode = LoginReturnType.Inactive;
                // if User is inactive, there is no point in checking for other login error conditions
                return oReturnData;
            }

            // Restarts the expiry window that VerifyLogin measures from this date, and clearing
            // MustChangePW lets the next VerifyLogin get past the change-password return.
            oUser.PasswordChangeDT = DateTime.Now;
            oUser.Password = sNewCryptPassword;
            oUser.MustChangePW = false;
            oReturnData.nReturnCode = LoginReturnType.ChangePasswordSucceeded;
            oDB.SaveChanges();
            
            return oReturnData;
        }

        //--------------------------------------------------------------------
        // IT: used by _PlusAppGlobal.Application_AcquireRequestState
        public string LoadSecurityForWebUser(WebUserID nWebUserID)
        {
            var oDB = RepoBase();
            int iWebUserID = (int)nWebUserID; // a plain int: Mono hands the cast enum to the provider as the enum
            // Each entry is the module short code, an underscore and the function short code;
            // duplicates are kept.
            List<string> data = (from x in oDB.vw_UserFunctionList where x.WebUserID == iWebUserID select ((x.SecurityFunction.SecurityModule.ShortCode + "_" + x.SecurityFunction.ShortCode))).ToList();
            data.Sort();

            // A user with no rows gets an empty string; otherwise the sorted codes are joined with
            // pipes, such as "A_X|B_Y".
            return string.Join("|", data.ToArray());
        }

        //====================================================================
        #region Misc Function for this class
        //----------------------------------------------------------------------
        /// <summary>
        /// IT: Used by WebServices.cWSSecurityUserInfo.WS_ResetUserPassword
        /// </summary>
        private cSecurityResetPassword ResetUserPassword2(string sUserName, string sNewPassword)
        {
            cSecurityResetPassword clsReturnData = new cSecurityResetPassword();
            IRepositoryBase oDB = this.RepoBase();
            // Private, so only code inside this class can reach it.
            WebUser oUser = (oDB.WebUsers.FirstOrDefault(x => x.UserName == sUserName));
            if (oUser == null)
            {
                clsReturnData.ReturnCode = SecurityResetCode.Failed;
                return clsReturnData;
            }

            // Unlock the user on password reset
            oUser.Locked = false;
            oUser.InvalidAttempts = 0;
            
            // The new password is written only when a change is still required or the flag is
            // null; otherwise the stored password stays and is what NewDbPassword returns.
            if (oUser.MustChangePW == null || oUser.MustChangePW == true)
            {
                oUser.Password = sNewPassword;
                oUser.MustChangePW = true;
            }

            clsReturnData.EmailAddress = oUser.EmailAddress;
            clsReturnData.NewDbPassword = oUser.Password;		// IT: The Password has already been encrypted in the WebService
            clsReturnData.ReturnCode = SecurityResetCode.Passed;
            oDB.SaveChanges();
            return clsReturnData;
        }

        //----------------------------------------------------------------------
        private bool SendMail(string sMailToAddress, string sSubject, string sBody, string sFromName, bool bCC)
        {
            string sFromAddress = "noreply@mailhost.example";

            // SMTP credentials come from ConfigInfo, which builds the fallback config if none was
            // set.
            cEmailConfig oEmailConfig = new cEmailConfig();

            cEmailMessage oPlusEmailMessage = new cEmailMessage(sFromAddress, sFromName, true);
            oPlusEmailMessage.Subject = sSubject;
            oPlusEmailMessage.Body = sBody;

            oPlusEmailMessage.AddMailTo(sMailToAddress, "");
            
            if (bCC)
            {
                // The blind-copy address is read from config only when bCC is true.
                oPlusEmailMessage.AddBCC(ConfigInfo().BCCForResetEmail);
            }
                
            oEmailConfig.SmtpUser = ConfigInfo().GetSMTPUserPlusWeb();
            oEmailConfig.SmtpPassword = ConfigInfo().GetSMTPPswdPlusWeb();

            // The boolean from the gateway's SendX is the method's result.
            return oEmailConfig.GetEmailGateway().SendX(oPlusEmailMessage);
        }
        #endregion

        //--------------------------------------------------------------------
        // IT: used by ForgotPasswordController.ForgotPasswordConfirm
        public string ResetUserPassword(string sUserName, LanguageID eLanguage)
        {
            // If no user matches, sEmail is null, and since SendPasswordLink requires a non-null
            // email, it then returns its not-found message.
            string sEmail = this.RepoBase().WebUsers.Where(x => x.UserName == sUserName).Select(x => x.EmailAddress).FirstOrDefault();
            string sReturnData = this.SendPasswordLink(sUserName, sEmail, eLanguage);
            return sReturnData;
        }

        //--------------------------------------------------------------------
        // IT: Gets list of users based on sUserName or sEmailAddress
        private List<cSecurityForgotPassword> GetUserForgotPassword(string sUserName, string sEmailAddress)
        {
            // Matches on user name or email address, so one call can return several users; rows
            // without an email address are excluded.
            var userInfo = from x in this.RepoBase().WebUsers
                        where x.EmailAddress != null && !string.IsNullOrEmpty(x.EmailAddress) && 
                        (x.UserName == sUserName || x.EmailAddress == sEmailAddress)
                        select new cSecurityForgotPassword
                           {
                               UserName = x.UserName,
                               Password = x.Password,
                               FirstName = x.FirstName,
                               LastName = x.LastName,
                               EmailAddress = x.EmailAddress
                           };

            // The query runs here, not where it is declared.
            return userInfo.ToList();
        }

        //--------------------------------------------------------------------
        /// <summary>
        /// IT: Used by cSecurityBiz.ResetUserPassword
        /// </summary>
        public string SendPasswordLink(string sUsername, string sEmail, LanguageID eLanguage)
        {
            // Set resource to right country
            string sCountry = "USA";

            // A country ID of 4 picks the "AUS" resources; any other value keeps "USA".
            if (cSessionUser.GetCountryID() == 4)
            {
                sCountry = "AUS";
            }

            cResource oCommonResource = new cResource(eLanguage, sCountry);
            cWebUser oWebUser = new PlusBusi.cWebUser();
            // Get member details based on username and email address
            var oUser = this.RepoBase().WebUsers.FirstOrDefault(x => x.UserName == sUsername && x.EmailAddress == sEmail && x.EmailAddress != null && !string.IsNullOrEmpty(x.EmailAddress));

            if (oUser == null)
            {
                // These two messages are fixed English text, unlike the localized texts returned
                // later.
                return "Could not locate an account with the provided User Name and Email combination. Please enter a valid User Name and Email combination.";
            }

            if (!oUser.Active)
            {
                return "Your account is not active. Please contact support.";
            }
            
            string sGARNORENPlusEMail   = oUser.EmailAddress;
            // Reads the field directly, so it needs a config object from the constructor or an
            // earlier ConfigInfo call.
            string sGARNORENPlusWWWRoot = this.m_oConfigInfo.GetGARNORENAppBaseURL();
            
            // IT: Create link for member to reset password
            #region Get IP Address

            // Getting IP Address
            string strHostName = System.Net.Dns.GetHostName();
            IPHostEntry hostByName = Dns.GetHostEntry(strHostName);

            IPAddress ipAddress;

            try
            {
                // First throws when the host has no IPv6 address, which sends control to the IPv4
                // lookup in the catch.
                ipAddress = hostByName.AddressList.First(ip => ip.AddressFamily == AddressFamily.InterNetworkV6);
            }
            catch
            {
                // FirstOrDefault leaves the address null when the host has no IPv4 address either.
                ipAddress = hostByName.AddressList.FirstOrDefault(ip => ip.AddressFamily == AddressFamily.InterNetwork);
            }

            #endregion

            // Seeded with the user's ID and passed by ref, so CreateResetPasswordLink can replace
            // it with the ID that goes into the link's "wu" parameter.
            int nNewWebUserResetPasswordID = oUser.WebUserID;
            string sCreateLink = oWebUser.CreateResetPasswordLink(oUser.WebUserID, oUser.BrandId.HasValue ? oUser.BrandId.Value : 1, ipAddress, ref nNewWebUserResetPasswordID);
            
            // Check if error has occurred on creating the link
            if (sCreateLink == "Error generating link")
            {
                return sCreateLink;
            }

            // Create forgot password body
            string sBody = oCommonResource.GetTextW(ResTextWeb.TEmailforgotpasswordinstructions) + "\r\n<br><br>"
                           + sGARNORENPlusWWWRoot
                           + oCommonResource.GetTextW(ResTextWeb.TPConfirmPasswordChange) + "?wu=" + nNewWebUserResetPasswordID //IT:... Unique key
                           + "&linkid=" + sCreateLink + "\r\n"; // IT: session id to write record in database

            // Create and Send email for forgot password with the body of email above ( sBody )           
            return SendMail(sGARNORENPlusEMail, oCommonResource.GetTextW(ResTextWeb.TInquiryForgotpassword), sBody, oCommonResource.GetTextW(ResTextWeb.TPlusWebFormSubmitterName), false) ? oCommonResource.GetTextW(ResTextWeb.TEmailSentSuccessfully) : oCommonResource.GetTextW(ResTextWeb.TEmailTransactionFailed);
        }

        //--------------------------------------------------------------------
        public string SendForgotPassword(string sUsername, string sEmail, LanguageID eLanguage)
        {
            // LEAST - Cannot send email password for PLUSADMIN
            if (sUsername.ToLower() == "plusadmin")
            {
                return "You cannot change the password for this user account";
            }

            // All other user names take the same path as ResetUserPassword, but with the caller's
            // email address instead of the stored one.
            string sReturnData = SendPasswordLink(sUsername, sEmail, eLanguage);
            return sReturnData;
        }
    }
}
