using System;
using System.Collections.Generic;
using PlusDomain;

namespace PlusWebCommon
{
    /// <summary>What cSecurityBiz.VerifyLogin found: the result and, for a known user, who it is and where.</summary>
    public class cSecurityLoginData
    {
        public LoginReturnType ReturnCode { get; set; }
        public WebUserID WebUserID { get; set; }
        public WebUserTypeID WebUserTypeID { get; set; }
        public string FullName { get; set; }
        public string DefaultPage { get; set; }
        public LocationID LastLocationID { get; set; }
        public LocationID DefaultLocationID { get; set; }
        public JurisdictionID DefaultJurisdictionID { get; set; }
        public BrandID BrandId { get; set; }
        public int TechNumber { get; set; }
    }

    /// <summary>Result of a password reset: where to mail and the stored password.</summary>
    public class cSecurityResetPassword
    {
        public SecurityResetCode ReturnCode { get; set; }
        public string EmailAddress { get; set; }
        public string NewDbPassword { get; set; }
    }

    /// <summary>A user a forgotten-password mail may go to.</summary>
    public class cSecurityForgotPassword
    {
        public string UserName { get; set; }
        public string Password { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string EmailAddress { get; set; }
    }

    /// <summary>The session user's security functions ("MODULE_FUNCTION" codes joined by '|').</summary>
    public class cSecurityUser
    {
        private readonly HashSet<string> m_aFunctions;

        public cSecurityUser(string sSecFuncs)
        {
            m_aFunctions = new HashSet<string>((sSecFuncs ?? "").Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries));
        }
    }
}
