using System;
using PlusCommonSecure;
using PlusDomain;
using PlusWebCommon;
using Xunit;

namespace Enterprise.Tests
{
    public class PlusWebCommonTests : IClassFixture<DatabaseFixture>
    {
        private class TestConfig : cConfigInfoSecure
        {
            public TestConfig() { ConnectionStringBase = DatabaseFixture.ConnectionString; }
        }

        private readonly DatabaseFixture m_oDb;

        public PlusWebCommonTests(DatabaseFixture oDb) { m_oDb = oDb; }

        [Fact]
        public void VerifyLogin_WrongPasswordRefused_ThirdLocksEvenTheRightOne()
        {
            string sUser = "web" + Guid.NewGuid().ToString("N").Substring(0, 10);
            m_oDb.Sql("INSERT INTO webuser (username, password, active, firstname, lastname) VALUES (@p0, 'right', true, 'Ann', 'Lee')", sUser);
            var oSecurity = new cSecurityBiz(new TestConfig());

            Assert.Equal(LoginReturnType.Failed, oSecurity.VerifyLogin(sUser, "wrong", "127.0.0.1").ReturnCode);
            Assert.Equal(1, Convert.ToInt32(m_oDb.Sql("SELECT invalidattempts FROM webuser WHERE username = @p0", sUser)));
            Assert.Equal(LoginReturnType.WarningNextLock, oSecurity.VerifyLogin(sUser, "wrong", "127.0.0.1").ReturnCode);
            Assert.Equal(LoginReturnType.Locked, oSecurity.VerifyLogin(sUser, "wrong", "127.0.0.1").ReturnCode);
            Assert.Equal(LoginReturnType.Inactive, new cSecurityBiz(new TestConfig()).VerifyLogin(sUser, "right", "127.0.0.1").ReturnCode);
        }
    }
}
