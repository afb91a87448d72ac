/*
 * Tests the web security and session-user code against a real database from DatabaseFixture, which
 * xUnit shares across the tests of this class. TestConfig points cSecurityBiz at that database.
 * Each test either inserts its own web user under a random name or uses the seeded 'webtech' user.
 * Calls that need a web request run under a fake HttpContext with an in-process session. Finally
 * blocks clear that context and restore the saved configuration system.
 */
using System;
using System.Configuration;
using System.IO;
using System.Reflection;
using System.Web;
using System.Web.SessionState;
using PlusCommonSecure;
using PlusDomain;
using PlusWebCommon;
using Xunit;

namespace Enterprise.Tests
{
    public class PlusWebCommonTests : IClassFixture<DatabaseFixture>
    {
        /// <summary>
        /// Takes the connection string from the fixture, so each cSecurityBiz built in these tests
        /// works on the test database.
        /// </summary>
        private class TestConfig : cConfigInfoSecure
        {
            public TestConfig() { ConnectionStringBase = DatabaseFixture.ConnectionString; }
        }

        private readonly DatabaseFixture m_oDb;

        public PlusWebCommonTests(DatabaseFixture oDb) { m_oDb = oDb; }

        [Fact]
        public void VerifyLogin_WrongPasswordRefused_ThirdLocksEvenTheRightOne()
        {
            // Ten hex digits from a GUID keep the user name apart from other users in the shared
            // database.
            string sUser = "web" + Guid.NewGuid().ToString("N").Substring(0, 10);
            m_oDb.Sql("INSERT INTO webuser (username, password, active, firstname, lastname) VALUES (@p0, 'right', true, 'Ann', 'Lee')", sUser);
            var oSecurity = new cSecurityBiz(new TestConfig());

            Assert.Equal(LoginReturnType.Failed, oSecurity.VerifyLogin(sUser, "wrong", "127.0.0.1").ReturnCode);
            // The first wrong password both fails and stores one invalid attempt in the webuser
            // row.
            Assert.Equal(1, Convert.ToInt32(m_oDb.Sql("SELECT invalidattempts FROM webuser WHERE username = @p0", sUser)));
            Assert.Equal(LoginReturnType.WarningNextLock, oSecurity.VerifyLogin(sUser, "wrong", "127.0.0.1").ReturnCode);
            Assert.Equal(LoginReturnType.Locked, oSecurity.VerifyLogin(sUser, "wrong", "127.0.0.1").ReturnCode);
            // A fresh cSecurityBiz is used, so the lock must come from the stored row and not from
            // the first object. After three wrong tries, even the right password gives Inactive.
            Assert.Equal(LoginReturnType.Inactive, new cSecurityBiz(new TestConfig()).VerifyLogin(sUser, "right", "127.0.0.1").ReturnCode);
        }

        [Fact]
        public void ResetUserPassword_ByUserName_CreatesTheResetLink()
        {
            string sUser = "web" + Guid.NewGuid().ToString("N").Substring(0, 10);
            m_oDb.Sql("INSERT INTO webuser (username, password, active, firstname, lastname, emailaddress, brandid) VALUES (@p0, 'right', true, 'Ann', 'Lee', 'ann@example.org', 1)", sUser);

            // System.Web takes over the program's configuration while it runs (Mono): it is given back after.
            FieldInfo oConfigSystem = typeof(ConfigurationManager).GetField("configSystem", BindingFlags.Static | BindingFlags.NonPublic);
            // Saved before System.Web is touched, so that the finally can put it back.
            object oProgramConfig = oConfigSystem.GetValue(null);
            HttpContext.Current = new HttpContext(new HttpRequest("", "http://127.0.0.1/", ""), new HttpResponse(new StringWriter()));
            // The session has id 'reset', a 20-minute timeout, is marked new, uses cookies, is
            // in-process and is not read-only.
            SessionStateUtility.AddHttpSessionStateToContext(HttpContext.Current, new HttpSessionStateContainer("reset", new SessionStateItemCollection(),
                new HttpStaticObjectsCollection(), 20, true, HttpCookieMode.UseCookies, SessionStateMode.InProc, false));
            try { new cSecurityBiz(new TestConfig()).ResetUserPassword(sUser, PlusCommon.LanguageID.English); }
            finally { HttpContext.Current = null; oConfigSystem.SetValue(null, oProgramConfig); }

            // Exactly one reset request row is expected for the user, joined through webuserid.
            Assert.Equal(1L, Convert.ToInt64(m_oDb.Sql("SELECT count(*) FROM passwordresetrequest r JOIN webuser w ON w.webuserid = r.webuserid WHERE w.username = @p0", sUser)));
        }

        [Fact]
        public void SiteMenu_OfTheSeededWebUser_NestsItsRowsAndLeavesOutTheOneWithoutItsRight()
        {
            // System.Web takes over the program's configuration while it runs (Mono): it is given back after.
            FieldInfo oConfigSystem = typeof(ConfigurationManager).GetField("configSystem", BindingFlags.Static | BindingFlags.NonPublic);
            object oProgramConfig = oConfigSystem.GetValue(null);
            HttpContext.Current = new HttpContext(new HttpRequest("", "http://127.0.0.1/", ""), new HttpResponse(new StringWriter()));
            SessionStateUtility.AddHttpSessionStateToContext(HttpContext.Current, new HttpSessionStateContainer("menu", new SessionStateItemCollection(),
                new HttpStaticObjectsCollection(), 20, true, HttpCookieMode.UseCookies, SessionStateMode.InProc, false));
            // The menu is built for whichever user id is in the session, here the seeded 'webtech'
            // user.
            cSessionUser.SetInt32(eSessionVars.SESSION_USER_ID, Convert.ToInt32(m_oDb.Sql("SELECT webuserid FROM webuser WHERE username = 'webtech'")));

            string sMenu;
            try { sMenu = cSessionUser.GetSiteMenuHTML(new cWebConfig()); }
            finally { HttpContext.Current = null; oConfigSystem.SetValue(null, oProgramConfig); }

            // The root item nests its child in an inner list, and the links come out absolute
            // rather than '~/' relative.
            Assert.StartsWith("<ul class='sf-menu'><li class='sf-root'><a href='http://127.0.0.1:8095/Clients/List.aspx' target='_self'>Clients</a>"
                + "<ul><li class=''><a href='http://127.0.0.1:8095/Clients/Search.aspx' target='_self'>Client Search</a></li></ul></li>", sMenu);
            Assert.DoesNotContain("Admin", sMenu);
        }
    }
}
