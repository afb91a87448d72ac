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
    [XmlType("BELTEVIO.cClient")]
    public class cClient : PlusBusi.cClient
    {
        public cClient() : base()
        {
        }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo)
        {
        }

        /// <summary>
        /// This function sets the fields that need to be sent from the client
        /// to the service when GetClient, AddClient, or UpdateClient is needed
        /// </summary>
        public override void LoadGetClientFields()
        {
            base.LoadGetClientFields();

            if (GetJurisdictionID() == JurisdictionID.CAAlamedaARS)
            {
                SetShowField("InterlockCup", true);
            }
        }

        /// <summary>
        /// Specific for California only. 
        /// Save/update the records in the caInterlockCup table. 
        /// </summary>
        public static void SaveCAInterlockCup(IRepositoryJur oRepoJur, Int64 iClientID, WebUserID AuditID, bool bInterlockCup)
        {
            // At most one open record per client is expected: an open record has RemBy null;
            // retired records stay as history and are never reopened.
            CAInterlockCup oInterlockCup = oRepoJur.CAInterlockCups
                .FirstOrDefault(x => x.ClientID == iClientID && x.RemBy == null);

            // Four cases: no open record and flag off does nothing; no open record and flag on
            // adds one; open record and flag off retires it; open record and flag on leaves it
            // unchanged.
            if (oInterlockCup == null)
            {
                if (!bInterlockCup)
                {
                    // Returning here skips SaveChanges, so nothing is written when the flag is off
                    // and no record exists.
                    return;
                }
                else
                {
                    oInterlockCup = new CAInterlockCup()
                    {
                        ClientID = iClientID,
                        AddBy = (int)AuditID,
                        AddDT = DateTime.Now
                    };

                    oRepoJur.CAInterlockCups.Add(oInterlockCup);
                }
            }
            else
            {
                if (!bInterlockCup)
                {
                    // The record is retired, not deleted, so the audit user and time of removal
                    // are kept.
                    oInterlockCup.RemBy = (int)AuditID;
                    oInterlockCup.RemDT = DateTime.Now;
                }
            }

            // Also reached when an open record exists and the flag is still on, which leaves
            // nothing pending to write.
            oRepoJur.SaveChanges();
        }

        /// <summary>
        /// This function is for saving a client's information to the database
        /// </summary>        
        /// <param name="bFromService">True if this was called from the UmbrellaService,
        ///     False if this was called from the desktop</param>        
        public override List<cValidationError> SaveClient(WebUserID AuditID, bool bFromService)
        {
            List<cValidationError> ErrList = base.SaveClient(AuditID, bFromService);

            // Runs after the base save so ClientID refers to the saved client; a null InterlockCup
            // is passed on as its converted boolean, which may retire an open record.
            SaveCAInterlockCup(RepoJur(), cNull.ToSysInt64(ClientID), AuditID, cNull.ToSysBoolean(InterlockCup));

            return ErrList;
        }

        /// <summary>
        /// Loads the information of the specified client into the class
        /// </summary>
        /// <param name="iClientID">The ClientID of the client whose information needs to be loaded</param>
        public override void LoadClient(Int64 iClientID)
        {
            base.LoadClient(iClientID);

            // The flag is true only while an unretired record exists for the client.
            InterlockCup = RepoJur().CAInterlockCups.Any(x => x.ClientID == iClientID && x.RemBy == null);
        }

        /// <summary>
        /// This function sets which of the client's required fields need to be sent from the client
        /// to the web service, and SHOULD NOT be sent from the web service to the client.
        /// </summary>
        public override void LoadRequiredClientFields()
        {
            base.LoadRequiredClientFields();

            // The driver's licence number is not required for these clients.
            SetRequiredFieldNot("DLNum");
        }

        /// <summary>
        /// This function sets which of the client's required fields need to be sent from the client
        /// to the web service, and SHOULD NOT be sent from the web service to the client.
        /// </summary>
        public override void LoadRequiredServiceClientFields()
        {
            // This calls the base LoadRequiredClientFields, not LoadRequiredServiceClientFields,
            // so the service list starts from the client-side required fields.
            base.LoadRequiredClientFields();

            SetRequiredFieldNot("DLNum");
        }
    }
}
