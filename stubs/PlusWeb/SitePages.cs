// Stand-in for the absent web site's controllers (LogonController, ForgotPasswordController, the master page and a
// list page): each page calls 037's helpers the way their comments say those callers did and writes the result as
// plain text.
using System;
using System.Linq;
using System.Collections.Generic;
using System.Web;
using System.Web.SessionState;
using PlusDomain;
using PlusWebCommon;

namespace PlusWeb
{
    /// <summary>Pages (web.config maps *.plus here): Logon, Session, SiteMenu, ChangePassword, ForgotPassword, Users, Logout.</summary>
    public class SitePages : IHttpHandler, IRequiresSessionState
    {
        public bool IsReusable { get { return false; } }

        public void ProcessRequest(HttpContext c)
        {
            var q = c.Request.QueryString;
            cWebConfig oConfig = new cWebConfig();
            var oSecurity = new cSecurityBiz(oConfig);
            string sPage = System.IO.Path.GetFileNameWithoutExtension(c.Request.Path).ToLowerInvariant();
            string sOut;
            switch (sPage)
            {
                case "logon":
                    cSecurityLoginData oLogin = oSecurity.VerifyLogin(q["user"], q["pw"], cSessionHelper.GetPublicIP(c));
                    if (oLogin.ReturnCode == LoginReturnType.Success || oLogin.ReturnCode == LoginReturnType.Success_WillBePasswordExipredSoon)
                        cSessionUser.SetSecurityLogin(oSecurity, oLogin, q["user"]);
                    sOut = oLogin.ReturnCode.ToString();
                    break;
                case "session":
                    sOut = "WebUserID=" + (int)cSessionUser.GetWebUserID() + "\nUserName=" + cSessionUser.GetString(eSessionVars.SESSION_USER_NAME)
                        + "\nFullName=" + cSessionUser.GetString(eSessionVars.SESSION_USER_FULL_NAME) + "\nUserType=" + cSessionUser.GetInt32(eSessionVars.SESSION_USER_TYPE)
                        + "\nDefaultLocation=" + cSessionUser.GetInt32(eSessionVars.SESSION_USER_DEFAULT_LOC) + "\nBrand=" + cSessionUser.GetUserBrandID()
                        + "\nBaseURL=" + cSessionUser.GetString(eSessionVars.SESSION_BaseURL) + "\nSecFuncs=" + cSessionUser.GetString(eSessionVars.SESSION_SecFuncs);
                    break;
                case "sitemenu":
                    sOut = cSessionUser.GetSiteMenuHTML(oConfig);
                    break;
                case "changepassword":
                    sOut = oSecurity.ChangePassword(q["user"], q["old"], q["new"]).nReturnCode.ToString();
                    break;
                case "forgotpassword":
                    sOut = oSecurity.SendForgotPassword(q["user"], q["email"], cSessionUser.GetLanguageID());
                    break;
                case "users":
                    IPagedList oPage = oSecurity.RepoBase().WebUsers.OrderByX(q["sort"] ?? "UserName", q["order"] ?? "asc").ToPagedList(int.Parse(q["page"] ?? "0"), int.Parse(q["size"] ?? "10"));
                    sOut = "Page " + oPage.CurrentPage + " of " + oPage.TotalPages + " (" + oPage.TotalCount + " users)\n"
                        + string.Join("\n", oPage.Cast<WebUser>().Select(u => u.UserName));
                    break;
                case "logout":
                    cSessionHelper.ClearAll();
                    sOut = "Logged out";
                    break;
                default:
                    c.Response.StatusCode = 404;
                    sOut = "No page " + sPage;
                    break;
            }
            c.Response.ContentType = "text/plain";
            c.Response.Write(sOut);
        }
    }
}
