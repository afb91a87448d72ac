/*
 * Checks a client's driver's licence against ARIS, records each exchange, and keeps enrolment
 * dates in OntarioClient when the client's status changes. GetClientLicenseStatus sets DLNum and
 * runs Check_Aris, which logs an ArisRequest, calls cArisProxy, stores the ArisResponse and copies
 * its dates and program type onto this object without saving the client.
 * UpdateClientWithInfoFromAris checks a response against this client, applies it and persists it
 * through SaveClient. SaveClient reads the stored status before the base save so it can detect a
 * change afterwards.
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
    [System.Xml.Serialization.XmlType("BELVIZA.cClient")]
    public class cClient : PlusBusi.cClient
    {

        /// <summary>
        /// The query string ends with an ampersand, so more parameters can be appended directly.
        /// </summary>
        public override string LockoutReportURL
        {
            get { return "client.aspx?mode=lockout&" ; }
        }
        #region Constructors
        public cClient()
        {            
        }

        public cClient(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo) : base(oJurInfo, oConfigInfo)
        {
        }
        #endregion


        #region Aris
        /// <summary>
        /// Errors are added to oValErrCol and the response is always returned. It is blank when no
        /// request ID was assigned, and it is unsaved but carries the exception message when the
        /// call throws.
        /// </summary>
        private ArisResponse Check_Aris(List<cValidationError> oValErrCol)
        {
            IRepositoryJur repo = RepoJur();

            ArisRequest req = new ArisRequest();
            req.RequestBy = (int)cBusinessApp.Web;
            req.RequestDT = DateTime.Now;

            repo.ArisRequests.Add(req);
            // Saving first lets the database assign RequestID, which is sent below as the criteria
            // reference to tie the reply to this row.
            repo.SaveChanges();

            // Without an ID, nothing is sent and no client field changes.
            if (req.RequestID == 0)
            {
                return new ArisResponse() ;
            }

            cArisProxy aris = new cArisProxy();

            if (aris.UserName == null)
            {
                string pass = cCrypt.Decrypt("");
                aris.Credentials = new NetworkCredential("aris_user", pass);               
            }
            else
                aris.Credentials = new NetworkCredential(aris.UserName, aris.Password);
            // PreAuthenticate sends the credentials with the first request instead of waiting for
            // an authentication challenge.
            aris.PreAuthenticate = true;

            OrderCriteria criteria = new OrderCriteria();
            // Dashes are removed before sending, so "A1234-56789-01234" goes out as
            // "A12345678901234".
            criteria.criteriaString = Convert.ToString(DLNum).Replace("-", "");
            criteria.authorizedUse = "AU15";
            if (aris.Account == null)
            {
                criteria.clientAccountNr = "ACCOUNT_NUMBER_PLACEHOLDER";
            }
            else
                criteria.clientAccountNr = aris.Account;
            criteria.criteriaDate = DateTime.Now;
            criteria.reference = req.RequestID.ToString();

            OrderCriteria[] criteriaSet = new OrderCriteria[] { criteria };

            OrderRequest orderQery = new OrderRequest();
            orderQery.userAccountNr = aris.Account;
            orderQery.productCode = "DSIIN001";
            orderQery.criterias = criteriaSet;

            // The request row is updated with what is sent and saved before the call, so the log
            // survives a call that throws.
            req.AccountNum = criteria.clientAccountNr;
            req.AuthorizeUse = criteria.authorizedUse;
            req.DLNum = criteria.criteriaString;
            req.ProductCode = orderQery.productCode;

            repo.SaveChanges();

            ArisResponse res = new ArisResponse();
            try
            {
                OrderResult orderRes = aris.executeSingleOrder(orderQery);

                if (orderRes.error != null)
                {
                    res.ErrorMsg = orderRes.error.ToString();
                }

                if (orderRes.success)
                {
                    System.Text.Encoding.ASCII.GetString(orderRes.result);

                    
                    // The result bytes are decoded as ASCII and SetResultParse fills the response
                    // fields from that text.
                    res.SetResultParse(System.Text.Encoding.ASCII.GetString(orderRes.result));
                    res.Success = orderRes.success;
                    if (!res.Success.Value)
                    {
                        ValidateFail(oValErrCol, "DLNum", LangResource("USA").GetTextC(ResTextClient.INVALID_DRIVERS_LICENSE_NUMBER));
                    }
                }
                else
                {
                    // A reply with success false adds the invalid-licence error but still falls
                    // through, so the response is stored and the client fields below are still
                    // updated from it.
                    ValidateFail(oValErrCol, "DLNum", LangResource("USA").GetTextC(ResTextClient.INVALID_DRIVERS_LICENSE_NUMBER));                    
                }
            }
            catch (Exception ex)
            {                
                // When the call throws, this returns before any ArisResponse row is added and
                // before any client field is touched.
                ValidateFail(oValErrCol, "DLNum", LangResource("USA").GetTextC(ResTextClient.CANT_CONTACT_FOR_DRIVERS_LICENSE_VALIDATION));
                res.ErrorMsg = ex.Message ;
                return res;
            }

            // The response is linked to its request by ID and saved.
            res.RequestID = req.RequestID;
            repo.ArisResponses.Add(res);
            repo.SaveChanges();

            // Update Client User Entered
            ProgramTypeID = res.GetProgramTypeID((PlusDomain.ProgramTypeID)cNull.ToSysInt32(ProgramTypeID, -1));

            // Only the exact text "+SUSPENDED" sets the suspension date, which is set to the
            // request time. Any other status clears the date.
            if(res.LicenseStatus == "+SUSPENDED" ) 
                ProgSuspendDT = SQLHelper.ToValidSqlSmallDateTime(req.RequestDT);
            else
                ProgSuspendDT = null;

            // The expiry is skipped when it is null or its text form equals the 9999-12-31 value,
            // and ProgEndDate then keeps its previous value. The conviction and install-by dates
            // below are assigned without such a check.
            if(res.ExpiryDT != null && res.ExpiryDT.ToString() != "12/31/9999 12:00:00 AM" )
                ProgEndDate = SQLHelper.ToValidSqlSmallDateTime(res.ExpiryDT);

            ConvictedDT = SQLHelper.ToValidSqlSmallDateTime(res.ConvictionDT);

            // The EOP date wins over the expiry. Expiry is tried only when EopDT is null, so an
            // EopDT holding the 9999-12-31 value leaves ProgEOPEligibleDate unchanged.
            if (res.EopDT != null)
            {
                if (res.EopDT.ToString() != "12/31/9999 12:00:00 AM")
                    ProgEOPEligibleDate = SQLHelper.ToValidSqlSmallDateTime(res.EopDT);
            }
            else if (res.ExpiryDT != null && res.ExpiryDT.ToString() != "12/31/9999 12:00:00 AM")
                ProgEOPEligibleDate = SQLHelper.ToValidSqlSmallDateTimeN(res.ExpiryDT);
            InstByDt = SQLHelper.ToValidSqlSmallDateTime(res.InstallByDT);

            return res ;
        }
        #endregion

        #region Base Method Overrides
        /// <summary>
        /// Gets the driver's license status from the ARIS web service and returns the data.
        /// Used to aid in updating client data.
        /// </summary>
        /// <param name="sDLNum">The client's Driver License Number</param>
        /// <returns>Returns an ArisResponse object.</returns>
        public override ArisResponse GetClientLicenseStatus(string sDLNum)
        {
            // Assigning DLNum here means a lookup also changes the client's licence number in
            // memory. The validation list is discarded, so callers see only the returned response.
            DLNum = sDLNum;

            List<cValidationError> oValErrCol = new List<cValidationError>();

            return Check_Aris(oValErrCol);
        }
        /// <summary>
        /// Updates the client in the database with the (LA) ARIS (driver's license validation) response data.
        /// </summary>
        /// <param name="oArisResponse">The ARIS response data object returned from GetClientLicenseStatus()</param>
        public override List<cValidationError> UpdateClientWithInfoFromAris(WebUserID webUserID, ArisResponse oArisResponse)
        {
            List<cValidationError> valErr = new List<cValidationError>();
            
            long iClientID = 0;
            // ClientID must parse as a positive long. Each check below returns a single-error list
            // before any client field is changed.
            if (ClientID == null || !long.TryParse(this.ClientID.ToString(), out iClientID) || iClientID <= 0)
            {
                cValidationError oVal = new cValidationError();
                oVal.ErrorMessage = "No matching client found.";
                valErr.Add(oVal);
                return valErr;
            }
            
            if (oArisResponse == null)
            {
                cValidationError oVal = new cValidationError();
                oVal.ErrorMessage = "Aris response was not returned.";
                valErr.Add(oVal);
                return valErr;
            }

            if (oArisResponse.Success != true)
            {
                cValidationError oVal = new cValidationError();
                oVal.ErrorMessage = "Aris response was not successful.";
                valErr.Add(oVal);
                return valErr;
            }

            // The comparison is an exact string match, so any formatting difference, such as
            // dashes present on only one side, rejects the response.
            if (oArisResponse.DLNum == null || oArisResponse.DLNum != DLNum)
            {
                cValidationError oVal = new cValidationError();
                oVal.FieldName = "DLNum";
                oVal.ErrorMessage = "Aris response DLNum does not match the client's DLNum.";
                valErr.Add(oVal);
                return valErr;
            }
            
            // Unlike Check_Aris, this stamps the suspension with the current time rather than the
            // request time.
            if (oArisResponse.LicenseStatus == "+SUSPENDED")
                ProgSuspendDT = SQLHelper.ToValidSqlSmallDateTime(DateTime.Now);
            else
                ProgSuspendDT = null;

            // Each date is copied only when the response has one, so null values leave the
            // existing client dates in place.
            if (oArisResponse.ExpiryDT != null)
                ProgEndDate = SQLHelper.ToValidSqlSmallDateTime(oArisResponse.ExpiryDT);

            if (oArisResponse.InstallByDT != null)
                InstByDt = SQLHelper.ToValidSqlSmallDateTime(oArisResponse.InstallByDT);

            if (oArisResponse.ConvictionDT != null)
                ConvictedDT = SQLHelper.ToValidSqlSmallDateTime(oArisResponse.ConvictionDT);

            if (oArisResponse.EopDT != null)
            {
                if (oArisResponse.EopDT.ToString() != "12/31/9999 12:00:00 AM")
                    ProgEOPEligibleDate = SQLHelper.ToValidSqlSmallDateTime(oArisResponse.EopDT);
            }
            else if (oArisResponse.ExpiryDT != null && oArisResponse.ExpiryDT.ToString() != "12/31/9999 12:00:00 AM")
                ProgEOPEligibleDate = SQLHelper.ToValidSqlSmallDateTime(oArisResponse.ExpiryDT);

            // The early reinstatement date is stored as ProgApprovalDate.
            if (oArisResponse.EarlyReinstateDT.HasValue)
                ProgApprovalDate = SQLHelper.ToValidSqlSmallDateTime(oArisResponse.EarlyReinstateDT);


            // Each known SubCategory code selects one program type. A null or unlisted code leaves
            // ProgramTypeID unchanged.
            switch (oArisResponse.SubCategory)
            {
                case "I1":
                    ProgramTypeID = PlusDomain.ProgramTypeID.D14;
                    break;                
                case "I3":
                    ProgramTypeID = PlusDomain.ProgramTypeID.D30;
                    break;
                case "IA":
                    ProgramTypeID = PlusDomain.ProgramTypeID.D6Months;
                    break;
                case "IP":
                    ProgramTypeID = PlusDomain.ProgramTypeID.IIPP;
                    break;
                case "IS":
                    ProgramTypeID = PlusDomain.ProgramTypeID.IIP;
                    break;
                case "IL":
                    ProgramTypeID = PlusDomain.ProgramTypeID.DUILicense;
                    break;
                case "IQ":
                    ProgramTypeID = PlusDomain.ProgramTypeID.D2;
                    break;
                case "I6":
                    ProgramTypeID = PlusDomain.ProgramTypeID.D1;
                    break;
            }

            // Going through the SaveClient override means a status change made elsewhere still
            // updates OntarioClient.
            valErr = SaveClient(webUserID);

            return valErr;
        }
        public override void LoadGetClientFields()
        {
            base.LoadGetClientFields();

            // These two fields are shown in addition to whatever the base method makes visible.
            SetShowField("IndianNum", true);
            SetShowField("Indian", true);
        }
        /// <summary>
        /// Saves the Client.
        /// </summary>
        /// <returns>Returns a List of cValidationErros pertaining to this object.</returns>
        public override List<cValidationError> SaveClient(WebUserID AuditID, bool bFromService = false)
        {
            long iClientID = cNull.ToSysInt64(ClientID);
            // The old status must come from the stored record before base.SaveClient writes the
            // new one, or no change could be detected.
            int oldClientStatusID = GetClient(iClientID).ClientStatusID;

            List<cValidationError> oValErrCol = base.SaveClient(AuditID, bFromService);

            // A null status becomes -1, which counts as a change but matches no case below, so
            // only ModDT is updated.
            int newClientStatusID = cNull.ToSysInt32(ClientStatusID, -1);
            if (oValErrCol.Count == 0 && oldClientStatusID != newClientStatusID)
            {
                IRepositoryJur repo = RepoJur();

                OntarioClient oc = repo.OntarioClients.FirstOrDefault(x => x.ClientID == iClientID);
                // A missing OntarioClient row is created and saved first, then edited and saved
                // again below.
                if (oc == null)
                {
                    oc = new OntarioClient();
                    oc.ClientID = iClientID;
                    repo.OntarioClients.Add(oc);
                    repo.SaveChanges();
                }

                oc.ModDT = DateTime.Now;

                // Only Enrolled and UnenrolledUnacceptable stamp a date. Each also nulls its
                // matching Reported field, so the new date is marked as not yet reported.
                switch (newClientStatusID)
                {
                    case (int)PlusDomain.ClientStatusID.Enrolled:
                        oc.EnrollDate = DateTime.Now ;
                        oc.EnrollReported = null ;
                        break;
                    case (int)PlusDomain.ClientStatusID.UnenrolledUnacceptable:
                        oc.UnenrollDate = DateTime.Now;
                        oc.UnenrollReported = null ;
                        break;
                }

                repo.SaveChanges();

            }

            return oValErrCol;
        }
        #endregion
    }
}
