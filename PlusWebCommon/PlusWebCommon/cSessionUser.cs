/*
 * Puts the generic session helpers behind the eSessionVars enum and builds per-user session state
 * on them. Each enum member is stored under its name via ToString. Login stores the user's fields
 * once, and later readers return -1, 0, false or empty until that has run. Some costly values are
 * cached in the session after first use: the rendered site menu HTML, and the jurisdiction list of
 * the most recently viewed client. GetClientHeaderInfo combines these cached values with
 * business-object calls and optional payment and balance lookups, several of which swallow
 * failures so a header is still returned.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web;

using PlusCommon;
using PlusDomain;
using PlusResource;
using PlusBusiCommon;
using PlusBusi;
using PlusDataTransfer;

namespace PlusWebCommon
{
    public class cSessionUser : cSessionHelper
    {
        /// <summary>
        /// The key string is the enum member's name, so eSessionVars.SESSION_USER_ID shares its
        /// slot with the string key "SESSION_USER_ID" used through cSessionHelper.
        /// </summary>
        public static void ClearKey(eSessionVars key)
        {
            cSessionHelper.ClearKey(key.ToString());
        }

        public static bool HasKey(eSessionVars key)
        {
            return cSessionHelper.HasKey(key.ToString());
        }

        /// <summary>
        /// Same unboxing rule as the base Get&lt;T&gt;: the stored type must match T. A missing key
        /// gives default(T), e.g. false for GetBool.
        /// </summary>
        private static T Get<T>(eSessionVars key)
        {
            return cSessionHelper.Get<T>(key.ToString());
        }

        public static bool GetBool(eSessionVars key)
        {
            return Get<bool>(key);
        }

        public static string GetString(eSessionVars key)
        {
            return cSessionHelper.GetString(key.ToString());
        }

        public static int GetInt32(eSessionVars key, int iDef = 0)
        {
            return cSessionHelper.GetInt32(key.ToString(), iDef);
        }

        public static long GetInt64(eSessionVars key, long iDef = 0)
        {
            return cSessionHelper.GetInt64(key.ToString(), iDef);
        }

        protected static object GetObject(eSessionVars key)
        {
            return cSessionHelper.GetObject(key.ToString());
        }

        public static void Set<T>(eSessionVars key, T value)
        {
            cSessionHelper.Set<T>(key.ToString(), value);
        }

        public static void SetString(eSessionVars key, string value)
        {
            cSessionHelper.SetString(key.ToString(), value);
        }

        public static void SetBool(eSessionVars key, bool value)
        {
            cSessionHelper.Set<bool>(key.ToString(), value);
        }

        public static void SetInt32(eSessionVars key, int value)
        {
            cSessionHelper.Set<int>(key.ToString(), value);
        }

        public static void SetInt64(eSessionVars key, long value)
        {
            cSessionHelper.Set<long>(key.ToString(), value);
        }

        public static LanguageID GetLanguageID()
        {
            return cLanguage.GetLanguageID(GetString(eSessionVars.SESSION_Lang));
        }

        public static cResource LangResource()
        {
            // Only a session country equal to CountryID.AUS selects the AUS resources. Any other
            // value, including -1 when no country is stored, uses USA.
            const string cCountryIso3 = CountryIso3.USA;
            new cWebConfig();
            if (GetCountryID() == (int)CountryID.AUS)
                return new cResource(GetLanguageID(), CountryIso3.AUS);
            return new cResource(GetLanguageID(), cCountryIso3);
            
        }
        public static string GetTextW(ResTextWeb eText)
        {
            return LangResource().GetTextW(eText);
        }

        public static int GetCountryID()
        {
            // Gives -1 when the country is missing or not an integer. The ID getters below use the
            // same -1 fallback before casting to their enum.
            return cSessionUser.GetInt32(eSessionVars.SESSION_COUNTRYID, -1);
        }

        public static WebUserID GetWebUserID()
        {
            return (WebUserID) cSessionUser.GetInt32(eSessionVars.SESSION_USER_ID, -1);
        }

        public static BrandID GetUserBrandID()
        {
            return (BrandID)cSessionUser.GetInt32(eSessionVars.SESSION_USER_BRANDID, -1);
        }

        public static LocationID GetLocationID()
        {
            return (LocationID)cSessionUser.GetInt32(eSessionVars.SESSION_LocationID, -1);
        }

        public static JurisdictionID GetJurisdictionID()
        {
            return (JurisdictionID)cSessionUser.GetInt32(eSessionVars.SESSION_JurisdictionID, -1);
        }

        public static cJurisdictionInfo GetJurInfo()
        {
            return cSessionUser.Get<cJurisdictionInfo>(eSessionVars.SESSION_JurisdictionInfo);
        }

        /// <summary>
        /// Recursively renders the items whose parent is iParentID; a null ParentID counts as 0,
        /// i.e. top level. Each call rescans the full list. An item with no children returns before
        /// opening a list, so no empty &lt;ul&gt; is written. For example, A (id 1, parent null)
        /// and B (id 2, parent 1) give &lt;ul class='sf-menu'&gt;&lt;li
        /// class='sf-root'&gt;A&lt;ul&gt;&lt;li
        /// class=''&gt;B&lt;/li&gt;&lt;/ul&gt;&lt;/li&gt;&lt;/ul&gt;, with each name inside its
        /// link.
        /// </summary>
        private static void BuildSiteMenuHTML(List<cSiteMenuDR> oSiteMenu, int iParentID, StringBuilder sb, string sBaseURL)
        {
            List<cSiteMenuDR> oList = (from x in oSiteMenu
                                       where (x.ParentID ?? 0) == iParentID
                                       select x).ToList<cSiteMenuDR>();

            if (oList.Count <= 0)
                return;

            sb.Append(iParentID == 0 ? "<ul class='sf-menu'>" : "<ul>"); 

            foreach (cSiteMenuDR m in oList)
            {
                sb.Append(iParentID == 0 ? "<li class='sf-root'>" : "<li class=''>");
                sb.Append(String.Format("<a href='{0}' target='{1}'>{2}</a>", m.GetNavigationURL(sBaseURL), m.LinkTarget, m.Text));

                BuildSiteMenuHTML(oSiteMenu, m.SiteMenuID, sb, sBaseURL);

                sb.Append("</li>");
            }

            sb.Append(iParentID == 0 ? "</ul>" : "</ul>");
        }




        public static string GetSiteMenuHTML(cWebConfig oWebConfig)
        {

            string sSiteMenu = GetString(eSessionVars.SESSION_SiteMenu);

            // The menu is built once per session and reused afterwards. An empty or whitespace
            // result is stored but fails this test, so it is rebuilt on every call.
            if (String.IsNullOrWhiteSpace(sSiteMenu))
            {
                cWebUser oWebUser = cPlusBusiBase.Create<cWebUser>(null, oWebConfig);

                StringBuilder sb = new StringBuilder();

                BuildSiteMenuHTML(
                    oWebUser.GetSiteMenuItems((int)GetWebUserID(), (int)GetLanguageID()),
                    0, 
                    sb,
                    oWebConfig.GetBaseURL()
                );

                sSiteMenu = sb.ToString();
                SetString(eSessionVars.SESSION_SiteMenu, sSiteMenu);
            }

            return sSiteMenu;
        }


        /// <summary>
        /// Whitespace-only messages are ignored. The stored level only ever rises to the highest
        /// level posted. Messages are appended with no separator, so "Saved." then "Check dates."
        /// become "Saved.Check dates.".
        /// </summary>
        public static void DisplayAlert(string sMsgNew, DisplayAlert iLevelNew = PlusWebCommon.DisplayAlert.info)
        {
            if (String.IsNullOrWhiteSpace(sMsgNew))
                return;

            int iCurrentLevel = GetInt32(eSessionVars.SESSION_DisplayAlertLevel, 0);

            if ((int)iLevelNew > iCurrentLevel)
                SetInt32(eSessionVars.SESSION_DisplayAlertLevel, (int)iLevelNew);

            string sCurrentMsg = GetString(eSessionVars.SESSION_DisplayAlertMsg);

            SetString(eSessionVars.SESSION_DisplayAlertMsg, sCurrentMsg + sMsgNew);
        }
 



        public static void SetSecurityLogin(cSecurityBiz oSecurityBiz, cSecurityLoginData oLoginRtn, string sUserName)
        {
            // Security functions are loaded before any login field is written, so an exception
            // here leaves the session without the new user's ID.
            string sSecFuncs = oSecurityBiz.LoadSecurityForWebUser(oLoginRtn.WebUserID);

            SetInt32(eSessionVars.SESSION_USER_ID,          (int)oLoginRtn.WebUserID);
            Set<string>(eSessionVars.SESSION_SecFuncs,             sSecFuncs);
            SetInt32(eSessionVars.SESSION_USER_TYPE,        (int)oLoginRtn.WebUserTypeID);
            SetString(eSessionVars.SESSION_USER_FULL_NAME,         oLoginRtn.FullName);
            SetInt32(eSessionVars.SESSION_USER_DEFAULT_LOC, (int)oLoginRtn.DefaultLocationID);
            SetString(eSessionVars.SESSION_USER_NAME,              sUserName);
            // The base URL is taken from the current request at login time.
            SetString(eSessionVars.SESSION_BaseURL,                cSessionHelper.GetBaseURLFromContext(null));
            SetInt32(eSessionVars.SESSION_USER_BRANDID, (int)oLoginRtn.BrandId);
        }


        public static cSecurityUser GetSecurity()
        {
            // A new cSecurityUser is built from the stored string on every call.
            return new cSecurityUser(GetString(eSessionVars.SESSION_SecFuncs));
        }


        public static List<cTupleID> GetClientJurisdictions(long iClientID, cClient oClient, cWebConfig oConfigInfo)
        {
            // The cache is used only when iClientID equals the last stored client ID (0 if none)
            // and a jurisdiction list is stored. If the JSON cannot be read as a list, the catch
            // falls through to a reload.
            long lClientID = cSessionUser.GetInt64(eSessionVars.SESSION_ClientHeaderID);
            if (iClientID == lClientID)
            {
                if (cSessionUser.HasKey(eSessionVars.SESSION_ClientHeaderJurs))
                {
                    try
                    {
                        var oRtn = cSessionUser.GetString(eSessionVars.SESSION_ClientHeaderJurs).FromJSONListX<cTupleID>();
                        return oRtn;
                    }
                    catch { } // If not list then continue and re-get clientID
                }
            }

            // Without a supplied client object, one is created from the session's jurisdiction
            // info.
            if (oClient== null)
            {
                cJurisdictionInfo oJurInfo = cSessionUser.GetJurInfo();
                oClient = cPlusBusiBase.Create<cClient>(oJurInfo, oConfigInfo);
            }            

            List<cTupleID> oTupleIDs = oClient.GetClientJurisdictions(iClientID, oClient.GetJurisdictionID());
            // The list and the client ID are overwritten together, so the session caches only one
            // client's jurisdictions at a time.
            cSessionUser.SetString(eSessionVars.SESSION_ClientHeaderJurs, oTupleIDs.ToJSON());
            cSessionUser.SetInt64(eSessionVars.SESSION_ClientHeaderID, iClientID);
            return oTupleIDs;
        }

        public static cClientHeaderInfo GetClientHeaderInfo(long iClientID, cWebConfig oConfigInfo, bool bGetAdditionalInfo = false, bool bShowRCCPayInfo = false, bool bShowBalance = false)
        {
            cJurisdictionInfo oJurInfo = GetJurInfo();
            cClient oClient = cPlusBusiBase.Create<cClient>(oJurInfo, oConfigInfo);
            
            cClientHeaderInfo oInfo = oClient.GetClientHeaderInfo(iClientID, bGetAdditionalInfo: bGetAdditionalInfo, iCallingWebUserID: (int)GetWebUserID());


            // When the business layer finds no header, a blank one carrying only the user type is
            // returned and the photo, jurisdiction, payment and balance steps are skipped.
            if (oInfo is null)
            {
                oInfo = new cClientHeaderInfo();
                oInfo.WebUserTypeID = GetInt32(eSessionVars.SESSION_USER_TYPE, 0);

                return oInfo;
            }
            else
            {
                oInfo.WebUserTypeID = GetInt32(eSessionVars.SESSION_USER_TYPE, 0);
            }

            // The configured client photo URL is used first; only when it is blank is the client's
            // stored image file path turned into a URL.
            oInfo.ClientImageURL = oConfigInfo.GetPhotoClientURL(iClientID);

            if (String.IsNullOrWhiteSpace(oInfo.ClientImageURL))
            {
                string sFilePath = oClient.GetClientImageFilePath(iClientID);
                if (!String.IsNullOrWhiteSpace(sFilePath))
                    oInfo.ClientImageURL = oConfigInfo.GetPhotoURL(sFilePath);
            }

            var oTupleIDs = cSessionUser.GetClientJurisdictions(iClientID, oClient, oConfigInfo);
            if (oTupleIDs.Count <= 0)
            {
                oInfo.AlsoInOtherJurs = "";
            }
            else
            {
                // Jurisdiction descriptions are joined with ", ", e.g. "North, South".
                List<string> sKeyList = oTupleIDs.Select(x => x.Description).ToList<string>();
                oInfo.AlsoInOtherJurs = String.Join(", ", sKeyList);
            }

            try
            {
                // Install days are set only when positive. Any failure is swallowed and
                // TotalInstallDays keeps its prior value.
                int iTotal = -1;
                iTotal = oClient.GetTotalInstallDayByClientID(iClientID);

                if (iTotal > 0)
                    oInfo.TotalInstallDays = iTotal;
            }
            catch (Exception) { }

            if (bShowRCCPayInfo)
            {
                try
                {
                    var recurringPaymentCard = new cRecurringPaymentCard();
                    var cards = recurringPaymentCard.GetClientCards(iClientID);
                    if (cards == null || cards.Count == 0)
                    {
                        oInfo.RCCPayInfo = "Not Currently on Auto-bill";
                    }
                    else
                    {
                        // Any active card wins and stops the scan. Otherwise any inactive card
                        // gives "Card on File", and other statuses give the expired/inactive text.
                        // For example, cards [I, A] give "Automatic Payment".
                        bool isActiveCardPresent = false, isInactiveCardPresent = false;
                        foreach (var card in cards)
                        {
                            if (card.CreditCardStatusId == (int)CreditCardStatusID.A)
                            {
                                isActiveCardPresent = true;
                                break;
                            }
                            else if (card.CreditCardStatusId == (int)CreditCardStatusID.I)
                            {
                                isInactiveCardPresent = true;
                            }
                        }
                        if (isActiveCardPresent)
                        {
                            oInfo.RCCPayInfo = "Automatic Payment";
                        }
                        else if (isInactiveCardPresent)
                        {
                            oInfo.RCCPayInfo = "Card on File";
                        }
                        else
                        {
                            oInfo.RCCPayInfo = "Card on file is expired or inactive";
                        }
                    }
                }
                catch { }
            }

            if (bShowBalance)
            {
                try
                {
                    // Balance is read only on request; a failure leaves it unset rather than
                    // failing the header.
                    var oBusiInvoice = new cInvoice(oJurInfo, oConfigInfo);
                    oInfo.Balance = oBusiInvoice.GetClientBalanceFromInvoiceSnapshot(iClientID);
                }
                catch (Exception) { }
            }
            // Unlike the optional steps above, this call is not wrapped in try, so its exceptions
            // reach the caller.
            oInfo.LastLoginDateMessage = oClient.GetCPClientLastLoginDateMessageByClientID(iClientID, (int)GetJurisdictionID(), (int)GetWebUserID());
            return oInfo;
        }

        /// <summary>
        /// Gets the reference photo URL for the client.
        /// </summary>
        public static string  GetMMURefPhotoURL(long lClientID, cWebConfig oConfigInfo)
        {
            // Returns the config object's reference photo URL for the client unchanged.
            string sFilePath = "";
            sFilePath = oConfigInfo.GetMMURefPhotoURL(lClientID);
            return sFilePath;
        }
    }
}
