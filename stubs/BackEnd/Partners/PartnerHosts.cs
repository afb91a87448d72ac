// Opens the partner and payment stand-ins and 007's service in the back-end process (see the files beside this one,
// ../Payment and ../Unified).
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.ServiceModel;
using BackEnd.Payment;
using BackEnd.Unified;

namespace BackEnd.Partners
{
    public static class PartnerHosts
    {
        /// <summary>The Plus2 service at sAddress with the Colorado compliance operations on the same address.</summary>
        public static ServiceHost Plus2Host(Store oStore, string sAddress)
        {
            ServiceHost oHost = Program.Host(new Plus2Colorado(oStore), typeof(PlusClientData.IDataWebService), sAddress);
            oHost.AddServiceEndpoint(typeof(IColoradoCompliance), oHost.Description.Endpoints[0].Binding, "");
            return oHost;
        }

        /// <summary>
        /// Opens GARNOREN at sBase/GARNOREN/LMGWSWCF.svc, 007 at sBase/PlusMVC/UnifiedLocalRepositoryWebService.svc and the
        /// payment gateway's pages under sBase/wswebservices/ (merchant account: app settings TaldeToUser, TaldeToPassword;
        /// the state's install assistance: GarnorenAssistance).
        /// </summary>
        public static List<object> Open(Store oStore, string sBase)
        {
            decimal.TryParse(ConfigurationManager.AppSettings["GarnorenAssistance"], out decimal dAssistance);
            ServiceHost oGarnoren = Program.Host(new GarnorenService(oStore, dAssistance), typeof(IGarnorenInterlock), sBase + "GARNOREN/LMGWSWCF.svc");
            oGarnoren.Open();
            var colOpen = new List<object> { oGarnoren };
            colOpen.AddRange(UnifiedHost.Open(sBase));
            colOpen.Add(new PaymentGateway(sBase + "wswebservices/", ConfigurationManager.AppSettings["TaldeToUser"] ?? "",
                ConfigurationManager.AppSettings["TaldeToPassword"] ?? "", Path.Combine(oStore.DataDir, "payments.json")));
            return colOpen;
        }
    }
}
