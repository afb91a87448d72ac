/*
 * Tests domain rules that other code relies on: a web user's address validation, and the table
 * from event-log services to service ids with its install and deinstall sets. It also checks that
 * mail-install status names survive a round trip through their numbers.
 */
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
            // The member names of all validation results are flattened, so the address fields are
            // found whichever result carries them.
            var colTech = oUser.Validate(new ValidationContext(oUser)).SelectMany(r => r.MemberNames).ToList();
            Assert.Contains("WebUser.Zip", colTech);
            Assert.Contains("WebUser.City", colTech);

            // Any other type number, here the technician value plus one, gives no results at all.
            oUser.WebUserTypeID = (int)WebUserTypeID.Technician + 1;
            Assert.Empty(oUser.Validate(new ValidationContext(oUser)));
        }

        [Fact]
        public void EventLogServices_OfTheConsoleIndexTheServiceTable_InTheirInstallAndDeinstallSets()
        {
            // fServiceR looks the invoice's first service up by the event-log service of its flow.
            Assert.Equal((int)ServiceID.Install, PlusData.EventLogServiceToService[(int)EventLogServiceID.Install]);
            Assert.Equal((int)ServiceID.Deinstall, PlusData.EventLogServiceToService[(int)EventLogServiceID.Deinstall]);
            Assert.Equal(13, PlusData.EventLogServiceToService[(int)EventLogServiceID.ReInstall]);
            // These services need only be valid indexes into the table, so that lookups by them
            // stay in range.
            foreach (EventLogServiceID e in new[] { EventLogServiceID.Monitor, EventLogServiceID.SwapOut, EventLogServiceID.ERecall, EventLogServiceID.SwapIn, EventLogServiceID.SendMail, EventLogServiceID.ServiceStart })
                Assert.InRange((int)e, 0, PlusData.EventLogServiceToService.Length - 1);
            Assert.Contains((int)EventLogServiceID.SwapIn, PlusData.EventLogServiceInstalls);
            Assert.Contains((int)EventLogServiceID.SwapOut, PlusData.EventLogServiceDeinstalls);
        }

        [Fact]
        public void MailInstallStatus_StoredAndReadBack_KeepsRemovedApartFromSendMail()
        {
            // If the two members shared a number, casting to int and back and then calling
            // ToString would give the same name for both. Distinct names show that they have
            // distinct values.
            Assert.Equal("Removed", ((MailInstallStatusID)(int)MailInstallStatusID.Removed).ToString());
            Assert.Equal("SendMail", ((MailInstallStatusID)(int)MailInstallStatusID.SendMail).ToString());
        }
    }
}
