// Stand-in for IIS hosting the project's own WCF service 007 (UnifiedLocalRepositoryWebService.svc in the web app
// "PlusMVC"): a ServiceHost with a SOAP BasicHttpBinding endpoint, as 009's service reference calls it. The service
// code is 007's own and reads the database through 013.
using System;
using System.ServiceModel;
using System.ServiceModel.Description;
using UnifiedLocalRepositoryWebService;

namespace BackEnd.Unified
{
    public static class UnifiedHost
    {
        /// <summary>Opens the service at sBaseUrl + PlusMVC/UnifiedLocalRepositoryWebService.svc (and TestService.svc).</summary>
        public static ServiceHost[] Open(string sBaseUrl)
        {
            Uri oBase = new Uri(sBaseUrl.TrimEnd('/') + "/PlusMVC/");
            // Exact host name: Mono then listens on 127.0.0.1 only and the back end's other listeners share the port.
            var oBinding = new BasicHttpBinding { HostNameComparisonMode = HostNameComparisonMode.Exact };
            var oRepo = new ServiceHost(typeof(LocalRepositoryWebService), new Uri(oBase, "UnifiedLocalRepositoryWebService.svc"));
            oRepo.AddServiceEndpoint(typeof(LocalRepositoryWebService), oBinding, "");
            var oTest = new ServiceHost(typeof(TestService), new Uri(oBase, "TestService.svc"));
            oTest.AddServiceEndpoint(typeof(TestService), oBinding, "");
            // No help page: Mono serves it on a transaction-flow binding whose listener leaves a TransactionScope on the
            // thread that opens the host, never disposed (Close completes it); Npgsql's Open then throws on that thread.
            foreach (ServiceHost oHost in new[] { oRepo, oTest }) oHost.Description.Behaviors.Find<ServiceDebugBehavior>().HttpHelpPageEnabled = false;
            oRepo.Open();
            oTest.Open();
            return new[] { oRepo, oTest };
        }
    }
}
