using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using PlusBusiCommon;
using PlusCommon;
using PlusDomain;

namespace BELTEVIO
{
    [Serializable]
    [XmlType("BELTEVIO.cClientEnroll")]
    public class cClientEnroll : PlusBusi.cClientEnroll
    {
        public cClientEnroll() : base()
        {
        }

        public cClientEnroll(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo)
        {
        }

        /// <summary>
        /// This function sets the fields that need to be sent from the client
        /// to the service when GetClientEnroll, AddClientEnroll, or UpdateClientEnroll is needed
        /// </summary>
        public override void LoadGetClientEnrollFields()
        {
            base.LoadGetClientEnrollFields();

            // The flag is shown only for the Alameda ARS jurisdiction; other jurisdictions keep
            // the base field set.
            if (GetJurisdictionID() == JurisdictionID.CAAlamedaARS)
            {
                SetShowField("InterlockCup", true);
            }
        }

        /// <summary>
        /// This function sets which of the client's required fields need to be sent from the client
        /// to the web service, and SHOULD NOT be sent from the web service to the client.
        /// </summary>
        public override void LoadRequiredClientEnrollFields()
        {
            base.LoadRequiredClientEnrollFields();

            // The driver's licence number is not required on enrollment either.
            SetRequiredFieldNot("DLNum");
        }

        /// <summary>
        /// This function is for saving a client's information to the database.
        /// </summary>        
        public override List<cValidationError> SaveClientEnroll(WebUserID AuditID, 
            Int32 iLeadID = 0, 
            List<cValidationError> oWarningList = null, bool bIsMMUOnly = false)
        {
            List<cValidationError> ErrList = base.SaveClientEnroll(AuditID, iLeadID, oWarningList, bIsMMUOnly);

            bool bInterlockCup = cNull.ToSysBoolean(InterlockCup);

            // Enrollment only adds the flag: when it is off, SaveCAInterlockCup is not called, so
            // an existing open record is never retired from here.
            if (bInterlockCup)
            {
                cClient.SaveCAInterlockCup(RepoJur(), cNull.ToSysInt64(ClientID), AuditID, bInterlockCup);
            }

            return ErrList;
        }
    }
}
