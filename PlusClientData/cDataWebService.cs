/*
 * Defines a WCF contract with three calls and a client that sends each call over its channel
 * through GalvoNia.WebCall.Run. Every call takes the session token as its first argument.
 */
using System.ServiceModel;

namespace PlusClientData {
    /// <summary>The legacy Plus2 web service; its session is the plain token of DataWebSession_legacy.</summary>
    [ServiceContract(Namespace="http://v2.interlockportal.example/LSA_Webservice/", ConfigurationName="Plus2.DataWebService")]
    public interface IDataWebService {
        /// <summary>
        /// The namespace on the contract must match the service's, or calls fail to match the
        /// service's operations.
        /// </summary>
        [OperationContract] bool VerifyUnitExists(string sSessionToken, string sSerialNumber, int iJurisdictionID);
        [OperationContract] int ProcessEventLogUploaded(string sSessionToken, PlusDataTransfer.cEventLogDR oEventLogDR, bool bUploaded, int iJurisdictionID, int iWebUserID);
        [OperationContract] System.Collections.Generic.List<PlusDataTransfer.cAppointmentDR> GetMonitorAppointments(string sSessionToken, long lClientID);
    }

    /// <summary>
    /// Binding and address come only from the constructor, so the ConfigurationName is not what
    /// sets the endpoint here.
    /// </summary>
    public class cDataWebService : ClientBase<IDataWebService>, IDataWebService {
        public cDataWebService(System.ServiceModel.Channels.Binding binding, EndpointAddress remoteAddress) : base(binding, remoteAddress) { }
        /// <summary>
        /// Each method wraps the channel call in the same way, so any handling of faults happens in
        /// WebCall.Run rather than here.
        /// </summary>
        public bool VerifyUnitExists(string sSessionToken, string sSerialNumber, int iJurisdictionID) { return GalvoNia.WebCall.Run(() => Channel.VerifyUnitExists(sSessionToken, sSerialNumber, iJurisdictionID)); }
        public int ProcessEventLogUploaded(string sSessionToken, PlusDataTransfer.cEventLogDR oEventLogDR, bool bUploaded, int iJurisdictionID, int iWebUserID) { return GalvoNia.WebCall.Run(() => Channel.ProcessEventLogUploaded(sSessionToken, oEventLogDR, bUploaded, iJurisdictionID, iWebUserID)); }
        public System.Collections.Generic.List<PlusDataTransfer.cAppointmentDR> GetMonitorAppointments(string sSessionToken, long lClientID) { return GalvoNia.WebCall.Run(() => Channel.GetMonitorAppointments(sSessionToken, lClientID)); }
    }
}
