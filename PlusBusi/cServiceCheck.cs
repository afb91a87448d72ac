using System;
using PlusBusiCommon;
using PlusCommon;
using PlusDomain;

namespace PlusBusi
{
    /// <summary>Whether a client may have a unit installed or removed, checked before the service starts.</summary>
    [Serializable]
    public partial class cServiceCheck : cPlusBusiBase
    {
        public cServiceCheck() { }

        public cServiceCheck(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo) { }

        /// <summary>The client and vehicle a check is about; DeinstallAuthorized comes from the web service's ClientServiceCheck.</summary>
        [Serializable]
        public class cServiceCheckFields
        {
            public long ClientID { get; set; }
            public BrandID BrandID { get; set; }
            public int? ConvictionStateID { get; set; }
            public string FirstName { get; set; }
            public string LastName { get; set; }
            public DateTime? DOB { get; set; }
            public string DLNum { get; set; }
            public string VIN { get; set; }
            public ProgramTypeID? programTypeID { get; set; }
            public string ConfigMode { get; set; }
            public bool DeinstallAuthorized { get; set; }
        }

        [Serializable]
        public class cServiceCheckReturn
        {
            public bool Result { get; set; }
            public string Message { get; set; }
        }

        /// <summary>An install needs the client's names, date of birth and licence number.</summary>
        public cServiceCheckReturn PreInstallCheck(cServiceCheckFields oFields, string sApplication, int iWebUserID)
        {
            bool bIdentified = !string.IsNullOrWhiteSpace(oFields.FirstName) && !string.IsNullOrWhiteSpace(oFields.LastName)
                && oFields.DOB != null && !string.IsNullOrWhiteSpace(oFields.DLNum);
            return new cServiceCheckReturn
            {
                Result = bIdentified,
                Message = bIdentified ? "Client authorized for install." : "Client's name, date of birth and license number are needed for install.",
            };
        }

        /// <summary>A removal needs the authorization the web service gave for the client's vehicle.</summary>
        public cServiceCheckReturn PreDeInstallCheck(cServiceCheckFields oFields, string sApplication, int iWebUserID)
        {
            return new cServiceCheckReturn
            {
                Result = oFields.DeinstallAuthorized,
                Message = oFields.DeinstallAuthorized ? "Client authorized for deinstall." : "Client not authorized for deinstall.",
            };
        }
    }
}
