using System.ServiceModel;
using PlusDomain;

namespace PlusClientData {
    public partial interface IClientData {
        int GetDocCountToBeSignedVA(LocationID iLocationID, long lClientID, int iWebUserID, int iAppointmentID);
        VERAService.Token GetVASSOToken(string sUserName, string sPassword, int iWebUserID);
    }

    /// <summary>The e-signing calls, answered by the GARNOREN service (app setting GARNORENWebServicesURL).</summary>
    public partial class cClientData {
        private GARNORENWebServices.LMGWSWCFClient NewGarnorenClient() {
            return new GARNORENWebServices.LMGWSWCFClient(NewBinding(), new EndpointAddress(m_oAppConfig.GetConfigAppSetting("GARNORENWebServicesURL")));
        }

        /// <summary>The documents the technician still has to sign for the appointment.</summary>
        public int GetDocCountToBeSignedVA(LocationID iLocationID, long lClientID, int iWebUserID, int iAppointmentID) {
            var oClient = NewGarnorenClient();
            try {
                return GalvoNia.WebCall.Run(() => oClient.GetTechSignatureReportCount((int)iLocationID, lClientID, iWebUserID, iAppointmentID));
            } finally {
                oClient.Abort();
            }
        }

        /// <summary>A one-time code that signs the user in to the e-signing site.</summary>
        public VERAService.Token GetVASSOToken(string sUserName, string sPassword, int iWebUserID) {
            var oClient = NewGarnorenClient();
            try {
                return new VERAService.Token { ResetCode = GalvoNia.WebCall.Run(() => oClient.GenerateResetCodeForPlusWebUser(sUserName, PlusCommon.cCrypt.Decrypt(sPassword), iWebUserID, 0)).ResetCode };
            } finally {
                oClient.Abort();
            }
        }
    }
}
