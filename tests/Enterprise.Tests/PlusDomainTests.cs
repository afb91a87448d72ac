using System.ComponentModel.DataAnnotations;
using System.Linq;
using PlusDomain;
using Xunit;

namespace Enterprise.Tests
{
    public class PlusDomainTests
    {
        [Fact]
        public void WebUser_AddressRulesApplyToTechniciansOnly()
        {
            // Validate keys its address rules on the technician user type.
            var oUser = new WebUser { BrandId = 1, WebUserTypeID = (int)WebUserTypeID.Technician };
            var colTech = oUser.Validate(new ValidationContext(oUser)).SelectMany(r => r.MemberNames).ToList();
            Assert.Contains("WebUser.Zip", colTech);
            Assert.Contains("WebUser.City", colTech);

            oUser.WebUserTypeID = (int)WebUserTypeID.Technician + 1;
            Assert.Empty(oUser.Validate(new ValidationContext(oUser)));
        }
    }
}
