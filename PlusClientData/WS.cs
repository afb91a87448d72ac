using System.Collections.Generic;
using System.ServiceModel;
using PlusCommon;
using PlusDataTransfer;

namespace PlusClientData {
    /// <summary>Calls of the legacy Plus2 web service that take only the user's session token (address: app setting Plus2WebServicesURL).</summary>
    public static class WS {
        /// <summary>The client's appointments.</summary>
        public static List<cAppointmentDR> GetMonitorAppointments(string sUserSessionID, long lClientID) {
            string sURL = new cConfigInfo(typeof(WS).Assembly, cConfigInfo.k_Config_ConfigMode, null).GetConfigAppSetting(cClientData.k_Cfg_Plus2WebServicesURL);
            var oService = new cDataWebService(new BasicHttpBinding { MaxReceivedMessageSize = int.MaxValue }, new EndpointAddress(sURL));
            try {
                return oService.GetMonitorAppointments(sUserSessionID, lClientID);
            } finally {
                oService.Abort();
            }
        }
    }
}
