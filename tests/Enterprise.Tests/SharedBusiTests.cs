/*
 * Integration tests of the shared business rules. One test hosts two local WCF services over a
 * store built from the seed file, then runs an install, a check-in and a refused second install
 * through ServicingCompliancePlus. The other checks a deinstall decision and the program end date
 * it sets from a list of device events. The hosts listen on a free loopback port, and a finally
 * block closes them and deletes their data folder.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using BackEnd;
using BackEnd.Partners;
using SharedBusi.COServicingCompliance;
using SharedBusi.ProgramEligibility;
using Xunit;
using Result = SharedBusi.ProgramEligibility.SharedProgramEligibilityHelper.eDeinstallEligibilityResult;
using Helper = SharedBusi.ProgramEligibility.SharedProgramEligibilityHelper;

namespace Enterprise.Tests
{
    public class SharedBusiTests
    {
        /// <summary>
        /// The Plus2 (Colorado) and GARNOREN stand-ins of stubs/BackEnd on a copy of its seed; the client endpoints
        /// LSA_ServiceEndpoint and wsHttpBinding the code names are in the test project's App.config.
        /// </summary>
        [Fact]
        public void ColoradoInstall_AccountStoredCheckedIn_SecondInstallRefused()
        {
            // Walks up from the test binaries until it finds a folder holding
            // stubs/BackEnd/seed.json, so the test runs at any output depth.
            string sRoot = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(sRoot, "stubs", "BackEnd", "seed.json"))) sRoot = Path.GetDirectoryName(sRoot);
            string sDataDir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(sDataDir);
            // Port 0 lets the system pick a free port; the listener is stopped at once, and only
            // its number is kept for the hosts.
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            string sBase = "http://127.0.0.1:" + ((IPEndPoint)l.LocalEndpoint).Port + "/";
            l.Stop();
            // The store's second path lies in the temporary folder that the finally deletes.
            var oStore = new Store(Path.Combine(sRoot, "stubs", "BackEnd", "seed.json"), Path.Combine(sDataDir, "state.json"));
            ServiceHost oPlus2 = PartnerHosts.Plus2Host(oStore, sBase + "Plus2/LSA_Service.asmx");
            ServiceHost oGarnoren = Program.Host(new GarnorenService(oStore, 150m), typeof(IGarnorenInterlock), sBase + "GARNOREN/LMGWSWCF.svc");
            oPlus2.Open();
            oGarnoren.Open();
            try
            {
                var oCompliance = new ServicingCompliancePlus("user", "pw", sBase + "Plus2/LSA_Service.asmx", sBase + "GARNOREN/LMGWSWCF.svc", 500101, 1);
                var oErrors = new WebServiceErrors();
                var oInstall = new SharedBusiCommon.COServicingCompliance.InstallResult();
                var oCheckIn = new SharedBusiCommon.COServicingCompliance.CheckInResult();

                Assert.True(oCompliance.InstallInterlock(ref oInstall, ref oErrors));
                Assert.StartsWith("CO", oInstall.AccountId);
                Assert.True(oCompliance.CheckInVehicle(ref oCheckIn, ref oErrors));

                // A second, fresh object sees the install recorded by the services. IsInstalled is
                // true, and a new install is refused with the single error code '03'.
                var oAgain = new ServicingCompliancePlus("user", "pw", sBase + "Plus2/LSA_Service.asmx", sBase + "GARNOREN/LMGWSWCF.svc", 500101, 1);
                var oInstall2 = new SharedBusiCommon.COServicingCompliance.InstallResult();
                Assert.True(oAgain.IsInstalled());
                Assert.False(oAgain.InstallInterlock(ref oInstall2, ref oErrors));
                Assert.Equal("03", oErrors.ErrorCodes.Single().Code);
            }
            finally
            {
                // The hosts close in reverse order of opening, before their data folder is
                // deleted.
                oGarnoren.Close();
                oPlus2.Close();
                Directory.Delete(sDataDir, true);
            }
        }

        [Fact]
        public void MarylandDeinstall_FailedDrivingRetestWithoutPassExtendsProgram()
        {
            var oRules = SharedProgramEligibilityFactory.GetProgramEligibilityObject("md");
            DateTime dtFail = DateTime.Now.AddDays(-10);
            var oDR = new Helper.SharedProgramEligibility_DeinstallDR { ProgramEndDate = DateTime.Now.AddDays(-1), CompanyID = SharedBusi.Enums.eCompanyID.CYDEZO };
            // The second event comes eleven minutes after the first. The expected outcome is a
            // violations refusal, with the end date moved to ninety days after the first event.
            oDR.EventsToCheck.Add(new Helper.DeviceEvent(1007, 0.05, dtFail));
            oDR.EventsToCheck.Add(new Helper.DeviceEvent(1000, 0.01, dtFail.AddMinutes(11)));

            // oDR is passed by ref because EligibleForDeinstall writes the new ProgramEndDate back
            // into it.
            Result eResult = oRules.EligibleForDeinstall(ref oDR);

            Assert.Equal(Result.INELIGIBLE_TO_DEINSTALL_VIOLATIONS, eResult);
            Assert.Equal(dtFail.AddDays(90), oDR.ProgramEndDate);
            // Rules are chosen by a state code string; the 'VA' rules report that no deinstall
            // check is needed.
            Assert.False(SharedProgramEligibilityFactory.GetProgramEligibilityObject("VA").RequiresDeinstallCheck());
        }
    }
}
