/*
 * Extends the shared client business object with rules for this jurisdiction: the header gains a
 * reporting-agency status taken from the return code that cFLReport looks up, Sex is required, and
 * saving can trigger a change file. SaveClient reads the stored client before calling the base
 * save, then HasDHSMVChanges reloads it and compares the two copies field by field. Only when the
 * save returned no errors and a tracked field differs is cFLReport.BuildChangeFile called for that
 * client.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using PlusCommon;
using PlusDataTransfer;
using PlusBusiCommon;
using PlusDomain;
using PlusResource;

namespace FENNEVIK
{
    [Serializable]
    [XmlType("FENNEVIK.cClient")]
    public class cClient : PlusBusi.cClient
    {
        public cClient() : base() { }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo)
        {
        }

        public override string LockoutReportURL
        {
            get
            {
                return ("flreport.aspx?mode=lockout&");
            }
        }

        /// <summary>
        /// The base header is built first and only ReportingAgencyStatus is overwritten; its text
        /// always comes from the "USA" language resource.
        /// </summary>
        public override cClientHeaderInfo GetClientHeaderInfo(long iClientID, bool bGetAdditionalInfo = false, int iWebUserID = 1)
        {
            cClientHeaderInfo ClientHeaderInfo = base.GetClientHeaderInfo(iClientID, bGetAdditionalInfo, iWebUserID);

            cFLReport oFLBusi = Create<cFLReport>();
            DHSMVReturnCodeID eDHSMVReturnCodeID = oFLBusi.GetDHSMVReturnCodeID(iClientID);
            switch (eDHSMVReturnCodeID)
            {
                case DHSMVReturnCodeID.Served:
                    {
                        ClientHeaderInfo.ReportingAgencyStatus = LangResource("USA").GetTextC(ResTextClient.REPORTING_AGENCY_STATUS_SERVED);
                        break;
                    }
                case DHSMVReturnCodeID.NotServed:
                    {
                        ClientHeaderInfo.ReportingAgencyStatus = LangResource("USA").GetTextC(ResTextClient.REPORTING_AGENCY_STATUS_NOT_SERVED);
                        break;
                    }
                // Any return code other than Served or NotServed falls through to the
                // pending-status text.
                default:
                    {
                        ClientHeaderInfo.ReportingAgencyStatus = LangResource("USA").GetTextC(ResTextClient.REPORTING_AGENCY_STATUS_PENDING);
                        break;
                    }
            }
            return ClientHeaderInfo;

        }

        public override void LoadRequiredClientFields()
        {
            base.LoadRequiredClientFields();

            //Sex is always required for FL jurisdictions
            SetRequiredField("Sex", true);
        }

        /// <summary>
        /// A null snapshot counts as a change, while a snapshot whose status was Unserved or
        /// NotServed returns false before any reload. Otherwise the snapshot is compared with a
        /// fresh read, so this must run after the save has been written.
        /// </summary>
        private bool HasDHSMVChanges(Client oClientOrig)
        {
            if (oClientOrig == null)
                return true;

            //if originally unserved or not served, there is no DHSMV change
            if (oClientOrig.ClientStatusID == ((int)ClientStatusID.Unserved) || oClientOrig.ClientStatusID == ((int)ClientStatusID.NotServed))
                return false;

            Client oClient = this.GetClient(oClientOrig.ClientID);

            //only these fields cause a DHSMV notification
            if (oClientOrig.DLNum != oClient.DLNum)
                return true;
            if (oClientOrig.LastName != oClient.LastName)
                return true;
            if (oClientOrig.FirstName != oClient.FirstName)
                return true;
            if (oClientOrig.MidName != oClient.MidName)
                return true;
            if (oClientOrig.HomeAddr1 != oClient.HomeAddr1)
                return true;
            if (oClientOrig.HomeAddr2 != oClient.HomeAddr2)
                return true;
            if (oClientOrig.City != oClient.City)
                return true;
            if (oClientOrig.State != oClient.State)
                return true;
            if (oClientOrig.Zip != oClient.Zip)
                return true;
            if (oClientOrig.HomePhone != oClient.HomePhone)
                return true;
            if (oClientOrig.DOB != oClient.DOB)
                return true;
            if (oClientOrig.Sex != oClient.Sex)
                return true;
            // A change in a single field is enough, so a new NameSuffixID alone returns true even
            // when every name and address field is unchanged.
            if (oClientOrig.Indigent != oClient.Indigent)
                return true;
            if (oClientOrig.NameSuffixID != oClient.NameSuffixID)
                return true;

            return false;
        }

        public override List<cValidationError> SaveClient(WebUserID AuditID, bool bFromService)
        {
            // The original must be read here, before base.SaveClient writes the edits, or both
            // copies in the later comparison would match and no change file would be built.
            long ClientID = cNull.ToSysInt64(base.ClientID);
            Client oClientOrig = GetClient(ClientID);

            var errors = base.SaveClient(AuditID, bFromService);
            // Any validation error skips the change file, even if tracked fields differ.
            if (errors.Count == 0 && HasDHSMVChanges(oClientOrig))
            {
                cFLReport oFLBusi = Create<cFLReport>();
                oFLBusi.BuildChangeFile(ClientID);
            }

            return errors;
        }

    }
}
