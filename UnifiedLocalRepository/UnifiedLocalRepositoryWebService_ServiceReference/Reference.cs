namespace UnifiedLocalRepository.UnifiedLocalRepositoryWebService_ServiceReference {
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class UnifiedLocalRepositoryWebServiceClient : System.ServiceModel.ClientBase<UnifiedLocalRepositoryWebService>, UnifiedLocalRepositoryWebService {
        
        public UnifiedLocalRepositoryWebServiceClient() {
        }
        
        public UnifiedLocalRepositoryWebServiceClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public UnifiedLocalRepositoryWebServiceClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public UnifiedLocalRepositoryWebServiceClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public UnifiedLocalRepositoryWebServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public string BaseLocalRepository() {
            return WebCall(() => base.Channel.BaseLocalRepository());
        }
        
        public string LocationLocalRepository(string locationId_Plus_String) {
            return WebCall(() => base.Channel.LocationLocalRepository(locationId_Plus_String));
        }
        
        public string LoadOptionsRepository(int[] unitOptionSetIds) {
            return WebCall(() => base.Channel.LoadOptionsRepository(unitOptionSetIds));
        }
        
        public string LoadFirmwareRevisions(int JurisdictionID) {
            return WebCall(() => base.Channel.LoadFirmwareRevisions(JurisdictionID));
        }
        
        public string LoadJurisdictions() {
            return base.Channel.LoadJurisdictions();
        }
        
        /// <summary>
        /// Runs a call with no SynchronizationContext: on a UI thread, blocked in the call, Mono's HTTP client may post a
        /// step of the request to that thread's context, and the call would hang until its SendTimeout.
        /// </summary>
        private static T WebCall<T>(System.Func<T> fCall) {
            System.Threading.SynchronizationContext oContext = System.Threading.SynchronizationContext.Current;
            System.Threading.SynchronizationContext.SetSynchronizationContext(null);
            try {
                return fCall();
            } finally {
                System.Threading.SynchronizationContext.SetSynchronizationContext(oContext);
            }
        }
    }
}
namespace UnifiedLocalRepository.UnifiedLocalRepositoryWebService_ServiceReference {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="", ConfigurationName="UnifiedLocalRepositoryWebService_ServiceReference.UnifiedLocalReposito" +
        "ryWebService")]
    public interface UnifiedLocalRepositoryWebService {
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:UnifiedLocalRepositoryWebService/BaseLocalRepository", ReplyAction="urn:UnifiedLocalRepositoryWebService/BaseLocalRepositoryResponse")]
        string BaseLocalRepository();
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:UnifiedLocalRepositoryWebService/LocationLocalRepository", ReplyAction="urn:UnifiedLocalRepositoryWebService/LocationLocalRepositoryResponse")]
        string LocationLocalRepository(string locationId_Plus_String);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:UnifiedLocalRepositoryWebService/LoadOptionsRepository", ReplyAction="urn:UnifiedLocalRepositoryWebService/LoadOptionsRepositoryResponse")]
        string LoadOptionsRepository(int[] unitOptionSetIds);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:UnifiedLocalRepositoryWebService/LoadFirmwareRevisions", ReplyAction="urn:UnifiedLocalRepositoryWebService/LoadFirmwareRevisionsResponse")]
        string LoadFirmwareRevisions(int JurisdictionID);
        
        [System.ServiceModel.OperationContractAttribute(Action="urn:UnifiedLocalRepositoryWebService/LoadJurisdictions", ReplyAction="urn:UnifiedLocalRepositoryWebService/LoadJurisdictionsResponse")]
        string LoadJurisdictions();
    }
}
