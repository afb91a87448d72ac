using System.Collections.Generic;
using System.Runtime.Serialization;

namespace PlusClientData.GalvoNia {
    /// <summary>The web session handed out at login and passed back with each call.</summary>
    [DataContract(Name="DataWebSession", Namespace="http://schemas.datacontract.org/2004/07/PlusClientData")]
    public class DataWebSession {
        [DataMember] public string SessionID { get; set; }
        [DataMember] public int WebUserID { get; set; }
        [DataMember] public int LocationID { get; set; }
        [DataMember] public int JurisdictionID { get; set; }

        internal System.Func<ILSWebService> WebService;

        /// <summary>Asks the back end whether the relay that goes with the handset is recalled.</summary>
        public bool Check4HandsetRelay(string sRelaySerialNumber) {
            return WebService().QS_CheckForRecall(this, JurisdictionID, sRelaySerialNumber);
        }

        /// <summary>Asks the back end whether the camera that goes with the handset is recalled.</summary>
        public bool Check4HandsetCamera(string sCameraSerialNumber) {
            return WebService().QS_CheckForRecall(this, JurisdictionID, sCameraSerialNumber);
        }
    }

    /// <summary>A client as GetClientInfo returns it: the units installed for the client.</summary>
    [DataContract(Name="cClientInfoDR", Namespace="http://schemas.datacontract.org/2004/07/PlusBusi")]
    public class cClientInfoDR {
        [DataMember] public long ClientID { get; set; }
        [DataMember] public List<PlusDataTransfer.cUnit_ListDR> InstalledUnits { get; set; }
    }

    public partial class cDeviceFailureDR {
        /// <summary>The business record goes over the wire as this contract.</summary>
        public static implicit operator cDeviceFailureDR(PlusBusi.cDeviceFailureDR dr) {
            return new cDeviceFailureDR {
                AppointmentIDk__BackingField = dr.AppointmentID, DeviceFailureDTk__BackingField = dr.DeviceFailureDT,
                DeviceFailureIDk__BackingField = dr.DeviceFailureID, JurisdictionIDk__BackingField = dr.JurisdictionID,
                LocationIDk__BackingField = dr.LocationID, Messagek__BackingField = dr.Message,
                ProcessorSyncedk__BackingField = dr.ProcessorSynced, SerialNumberk__BackingField = dr.SerialNumber };
        }
    }
}
