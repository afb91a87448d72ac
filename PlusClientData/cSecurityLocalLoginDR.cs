using System.Collections.Generic;
using System.Runtime.Serialization;
using PlusDataTransfer;

namespace PlusClientData {
    /// <summary>The logged-in web user as the back end answers a login; kept on disk (password encrypted) for the offline login.</summary>
    [DataContract]
    public class cSecurityLocalLoginDR {
        [DataMember] public int WebUserID { get; set; }
        [DataMember] public string UserName { get; set; }
        [DataMember] public string FullName { get; set; }
        /// <summary>Encrypted with cCrypt.</summary>
        [DataMember] public string Password { get; set; }
        [DataMember] public string TechNumber { get; set; }
        [DataMember] public string DeviceSerialNumber { get; set; }
        [DataMember] public string SessionID { get; set; }
        [DataMember] public List<int> SecTokIDs { get; set; } = new List<int>();
        [DataMember] public List<cLocation_ListWebUserDR> LocationList { get; set; } = new List<cLocation_ListWebUserDR>();
        public PlusDomain.BrandID BrandId { get; set; }
        public UnifiedBusiness.FirmwareRevision.FirmwareRevisionRepository FWRepo { get; set; }

        /// <summary>BrandID goes over the wire as its number (the enum has no EnumMember values).</summary>
        [DataMember(Name = "BrandId")]
        private int BrandIdValue {
            get { return (int)BrandId; }
            set { BrandId = (PlusDomain.BrandID)value; }
        }
    }
}
