// Stands in for the back end the client talks to: the web service ILSWebService, the legacy Plus2
// service, the update server and the file areas, all in one process on 127.0.0.1; beside them the
// partner and payment stand-ins and 007's service (Partners/PartnerHosts.cs).
// Usage: mono BackEnd.exe [--port N] [--data DIR] [--sftp-port N]   (ports also from the app settings Port and SftpPort; data:
// DIR/state.json, first filled from seed.json beside the program; the event-log SFTP server, SftpServer.cs, writes to DIR/files/eventlogs).
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.ServiceModel;
using System.ServiceModel.Description;
using System.Threading;

namespace BackEnd {
    public static class Program {
        public static int Main(string[] args) {
            string sPort = Arg(args, "--port") ?? ConfigurationManager.AppSettings["Port"] ?? "8090";
            string sDataDir = Arg(args, "--data") ?? Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data");
            Directory.CreateDirectory(sDataDir);
            string sBase = "http://127.0.0.1:" + sPort + "/";
            var oStore = new Store(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "seed.json"), Path.Combine(sDataDir, "state.json"));

            var colHosts = new List<ServiceHost> {
                Host(new LSWebService(oStore), typeof(PlusClientData.GalvoNia.ILSWebService), sBase + "LSWebService.svc"),
                Partners.PartnerHosts.Plus2Host(oStore, sBase + "Plus2/LSA_Service.asmx"),
            };
            foreach (ServiceHost oHost in colHosts) oHost.Open();
            new FileServer(oStore, sBase + "files/").Start();
            Partners.PartnerHosts.Open(oStore, sBase);
            Console.WriteLine("BackEnd listening on " + sBase);
            string sSftpPort = Arg(args, "--sftp-port") ?? ConfigurationManager.AppSettings["SftpPort"] ?? "2222";
            try {
                new SftpServer(Path.Combine(sDataDir, "files", "eventlogs"), ConfigurationManager.AppSettings["SftpUser"], ConfigurationManager.AppSettings["SftpPassword"]).Start(int.Parse(sSftpPort));
                Console.WriteLine("SFTP listening on 127.0.0.1:" + sSftpPort);
            } catch (Exception ex) {
                Console.WriteLine("SFTP not started on port " + sSftpPort + ": " + ex.Message);
            }

            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        /// <summary>
        /// A host for the service object on BasicHttpBinding at the address (with ?wsdl). Exact host name: Mono then listens
        /// on 127.0.0.1 only, beside the other listeners on the same port (a wildcard listener would take the port).
        /// </summary>
        public static ServiceHost Host(object oService, Type tContract, string sAddress) {
            var oHost = new ServiceHost(oService, new Uri(sAddress));
            var oBinding = new BasicHttpBinding { MaxReceivedMessageSize = int.MaxValue, HostNameComparisonMode = HostNameComparisonMode.Exact };
            oBinding.ReaderQuotas.MaxArrayLength = int.MaxValue;
            oBinding.ReaderQuotas.MaxStringContentLength = int.MaxValue;
            oHost.AddServiceEndpoint(tContract, oBinding, "");
            // Metadata on this binding and no help page: Mono's default binding for both is a transaction-flow binding whose
            // listener leaves a TransactionScope, never disposed, on the thread that opens the host.
            oHost.Description.Behaviors.Add(new ServiceMetadataBehavior { HttpGetEnabled = true, HttpGetBinding = oBinding });
            oHost.Description.Behaviors.Find<ServiceDebugBehavior>().IncludeExceptionDetailInFaults = true;
            oHost.Description.Behaviors.Find<ServiceDebugBehavior>().HttpHelpPageEnabled = false;
            return oHost;
        }

        private static string Arg(string[] args, string sName) {
            int i = Array.IndexOf(args, sName);
            return i >= 0 && i + 1 < args.Length ? args[i + 1] : null;
        }
    }
}
