/*
 * Provides what a signed-in web user needs from the jurisdiction database: the site menu in a
 * chosen language and a password-reset link. Each call builds a data manager from this object's
 * configuration and the jurisdiction's connection string and passes its arguments straight
 * through.
 */
using System;
using System.Collections.Generic;
using System.Net;
using PlusBusiCommon;
using PlusCommon;
using PlusDataMgr;
using PlusDataTransfer;

namespace PlusBusi
{
    /// <summary>A web user's site menu and password-reset link.</summary>
    public class cWebUser : cPlusBusiBase
    {
        public cWebUser() { }

        public cWebUser(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        public List<cSiteMenuDR> GetSiteMenuItems(int iWebUserID, int iLanguageID)
        {
            return new cListMgr(ConfigInfo(), GetConnectionStringJur()).GetSiteMenuList(iWebUserID, iLanguageID);
        }

        public string CreateResetPasswordLink(int iWebUserID, int iBrandId, IPAddress oRequestIP, ref int iRetWebUserId)
        {
            // iRetWebUserId is passed by reference, so whatever cSecurityMgr writes to it reaches
            // the caller.
            return new cSecurityMgr(ConfigInfo(), GetConnectionStringJur()).CreateResetPasswordLink(iWebUserID, iBrandId, oRequestIP, ref iRetWebUserId);
        }
    }
}
