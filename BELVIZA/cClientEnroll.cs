/*
 * Extends the base client enrollment with a driver's licence lookup against an external order web
 * service, and with extra persistence after a save. Check_Aris logs a request row, sends the
 * licence number as a single order, stores the response and copies the program type and dates from
 * it back onto this object; a rejected or failed lookup becomes a validation error on DLNum. The
 * save override runs the base save first and, only when that returns no errors, marks the stored
 * client enrolled, copies those values onto it and adds an OntarioClient row. Loading the
 * enrollment fields also shows IndianNum and Indian.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using PlusCommon;
using PlusDomain;
using PlusBusi;
using PlusResource;
using PlusBusiCommon;
using BELVIZA.ArisWSF;
using System.Net;

namespace BELVIZA
{
    [Serializable()]
    [System.Xml.Serialization.XmlType("BELVIZA.cClientEnroll")]
    public class cClientEnroll : PlusBusi.cClientEnroll
    {
        public cClientEnroll()
        {

        }

        public cClientEnroll(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) : base(oJurInfo, oConfigInfo)
        {
        }
        private void Check_Aris(List<cValidationError> oValErrCol)
        {
            ArisRequest req = new ArisRequest();
            req.RequestBy = (int)cBusinessApp.Web;
            req.RequestDT = DateTime.Now;

            // The request row is saved before the call so the database can assign RequestID, which
            // is sent as the order reference; if it stays 0 the method returns with no lookup and
            // no error.
            RepoJur().ArisRequests.Add(req);
            RepoJur().SaveChanges();

            if (req.RequestID == 0)
            {
                return;
            }

            cArisProxy aris = new cArisProxy();
            aris.Credentials = new NetworkCredential(aris.UserName, aris.Password);
            aris.PreAuthenticate = true;

            OrderCriteria criteria = new OrderCriteria();
            // Dashes are stripped, so "A12-345" is sent as "A12345".
            criteria.criteriaString = Convert.ToString(DLNum).Replace("-", "");
            criteria.authorizedUse = "AU15";
            criteria.clientAccountNr = aris.Account;
            criteria.criteriaDate = DateTime.Now;
            criteria.reference = req.RequestID.ToString();

            OrderCriteria[] criteriaSet = new OrderCriteria[] { criteria };

            OrderRequest orderQery = new OrderRequest();
            orderQery.userAccountNr = aris.Account;
            orderQery.productCode = "DSIIN001";
            orderQery.criterias = criteriaSet;

            // The request row is updated with the exact values sent and saved before the call, so
            // the attempt is on record even if the call throws.
            req.AccountNum = criteria.clientAccountNr;
            req.AuthorizeUse = criteria.authorizedUse;
            req.DLNum = criteria.criteriaString;
            req.ProductCode = orderQery.productCode;

            RepoJur().SaveChanges();

            ArisResponse res = new ArisResponse();
            try
            {
                OrderResult orderRes = aris.executeSingleOrder(orderQery);
                res.Success = orderRes.success;
                // Success starts as the service's flag, and SetResultParse can clear it after
                // reading the ASCII result, so both the service outcome and the parsed result must
                // pass.
                if (orderRes.success)
                {
                    res.SetResultParse(System.Text.Encoding.ASCII.GetString(orderRes.result));
                    if(!res.Success.Value)
                    {
                        ValidateFail(oValErrCol, "DLNum", LangResource("USA").GetTextC(ResTextClient.INVALID_DRIVERS_LICENSE_NUMBER));
                    }
                }
                else
                {
                    ValidateFail(oValErrCol, "DLNum", LangResource("USA").GetTextC(ResTextClient.INVALID_DRIVERS_LICENSE_NUMBER));
                }
            }
            catch
            {
                // Any exception adds a "can't contact" error instead and returns before a response
                // row is stored or any field is changed.
                ValidateFail(oValErrCol, "DLNum", LangResource("USA").GetTextC(ResTextClient.CANT_CONTACT_FOR_DRIVERS_LICENSE_VALIDATION));
                return;
            }

            res.RequestID = req.RequestID;
            RepoJur().ArisResponses.Add(res);
            RepoJur().SaveChanges();

            // Update Client User Entered
            ProgramTypeID = res.GetProgramTypeID((PlusDomain.ProgramTypeID)cNull.ToSysInt32(ProgramTypeID, -1));
            // The 12/31/9999 value is treated as "no date" and leaves ProgEndDate as it was.
            if(res.ExpiryDT != null && res.ExpiryDT.ToString() != "12/31/9999 12:00:00 AM" )
                ProgEndDate = SQLHelper.ToValidSqlSmallDateTime(res.ExpiryDT);

            ConvictedDT = SQLHelper.ToValidSqlSmallDateTime(res.ConvictionDT);

            // EopDT takes priority; ExpiryDT is the fallback only when EopDT is null, so an EopDT
            // holding the 12/31/9999 value leaves ProgEOPEligibleDate unchanged.
            if (res.EopDT != null)
            {
                if (res.EopDT.ToString() != "12/31/9999 12:00:00 AM")
                    ProgEOPEligibleDate = SQLHelper.ToValidSqlSmallDateTime(res.EopDT);
            }
            else if (res.ExpiryDT != null && res.ExpiryDT.ToString() != "12/31/9999 12:00:00 AM")
                ProgEOPEligibleDate = SQLHelper.ToValidSqlSmallDateTimeN(res.ExpiryDT);
            InstByDt = SQLHelper.ToValidSqlSmallDateTime(res.InstallByDT);
        }
        /// <summary>
        /// Starts the validation of the ClientEnroll.
        /// </summary>
        /// <returns>Returns a List of cValidationErrors pertaining to this object.</returns>
        public override List<cValidationError> ValidateClientEnroll(List<string> SkipFields)
        {
            var valErr = base.ValidateClientEnroll(SkipFields);
            return valErr;
        }
        public override void LoadGetClientEnrollFields()
        {
            base.LoadGetClientEnrollFields();

            SetShowField("IndianNum", true);
            SetShowField("Indian", true);
        }
        /// <summary>
        /// Saves the ClientEnroll.
        /// </summary>
        /// <returns>Returns a List of cValidationErros pertaining to this object.</returns>
        public List<cValidationError> SaveClientEnroll(PlusDomain.WebUserID AuditID, int iLeadID)
        {
            // Both short overloads pass a null warning list; the overload taking only AuditID also
            // uses lead ID 0.
            List<cValidationError> oWarningList = null;
            return SaveClientEnroll(AuditID, iLeadID, oWarningList);
        }
        public List<cValidationError> SaveClientEnroll(PlusDomain.WebUserID AuditID)
        {
            List<cValidationError> oWarningList = null;
            return SaveClientEnroll(AuditID, 0, oWarningList);
        }
        public override List<cValidationError> SaveClientEnroll(PlusDomain.WebUserID AuditID, int iLeadID, List<cValidationError> oWarningList, bool bIsMMUOnly = false)
        {
            var valErr = base.SaveClientEnroll(AuditID, iLeadID, oWarningList, bIsMMUOnly);

            // Nothing extra is written when the base save reports errors; those errors are
            // returned as they are.
            if (valErr.Count > 0)
                return valErr;

            long iClientID = cNull.ToSysInt64(this.ClientID);

            IRepositoryJur repo = RepoJur();
            Client client = repo.Clients.FirstOrDefault(x => x.ClientID == iClientID);
            client.ClientStatusID = (int)PlusDomain.ClientStatusID.Enrolled;
            client.ProgramTypeID = cNull.ToNInt32(ProgramTypeID);
            // The 12/31/9999 value keeps the stored EOP date instead of overwriting it.
            if (this.ProgEOPEligibleDate.ToString() != "12/31/9999 12:00:00 AM" )
                client.ProgEOPEligibleDate = SQLHelper.ToValidSqlSmallDateTimeN(cNull.ToNDateTime(ProgEOPEligibleDate));
            client.ProgEndDate = cNull.ToNDateTime(ProgEndDate);
            client.ConvictedDT = cNull.ToNDateTime(ConvictedDT);
            client.InstByDt = cNull.ToNDateTime(InstByDt);

            DateTime now = DateTime.Now;
            // Adds one OntarioClient row for this client, stamped with the time of this save, and
            // commits it with the client changes in one SaveChanges.
            var OntClient = new OntarioClient
            {
                ClientID = iClientID,
                Client = client,
                ModDT = now,
            };
            repo.OntarioClients.Add(OntClient);

            repo.SaveChanges();
            return valErr;
        }
    }
}
