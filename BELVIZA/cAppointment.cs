using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Xml.Serialization;
using System.Net;
using System.Xml;

using PlusCommon;
using PlusDomain;
using PlusRepository;
using PlusBusiCommon;
using PlusResource;
using PlusDataTransfer;

namespace BELVIZA
{
    [Serializable()]
    [XmlType("BELVIZA.cAppointment")]
    public class cAppointment : PlusBusi.cAppointment
    {
        public cAppointment(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo = null) 
            : base(oJurInfo, oConfigInfo)
        { }

        public cAppointment() { }


        #region Lion SaveAppointment method
        public override List<cValidationError> SaveAppointment(WebUserID nAuditID, bool bInInvoiceProcess = false, bool bFirstMonitorAfterVehicleSwap = false, bool isProcessor = false)
        {
            List<cValidationError> oValErrCol = base.SaveAppointment(nAuditID, bInInvoiceProcess, bFirstMonitorAfterVehicleSwap, isProcessor);

            if (oValErrCol.Count == 0)
            {
                var r = RepoBase();

                Service oService = r.Services.FirstOrDefault(s => s.ServiceID == this.ServiceID);
                if (oService != null
                    && !String.IsNullOrEmpty(oService.Description)
                    && oService.Description.ToUpper().Contains("RE-INSTATE"))
                {
                    var oRepoRO = RepoJur();
                    OntarioClient oOntarioClient = oRepoRO.OntarioClients.FirstOrDefault(c => c.ClientID == this.ClientID);
                    // Re-set OntarioClient if re-instate - do not pull back of AC's, only OC's
                    if (oOntarioClient != null
                        && oOntarioClient.ClientID > 0)
                    {
                        oOntarioClient.ModDT = DateTime.Now; // modified
                        oOntarioClient.UnenrollReported = null;
                        oOntarioClient.UnenrollDate = null;
                        oOntarioClient.EnrollDate = null;
                        oOntarioClient.EnrollReported = null;

                        oRepoRO.SaveChanges();
                    }
                }
            }

            return oValErrCol;
        }//SaveAppointment
        #endregion
        #region Lion Aris call method
        private void Check_Aris(List<cValidationError> oValErrCol)
        {
            var r = RepoJur();

            long iClientID = (long)VehicleID / VehicleDO.k_ClientVehicleMagic; // Vehicle id is client id + 01
            Client oClient = r.Clients.FirstOrDefault(c => c.ClientID == iClientID);

            //1) Insert Aris Request recored
            ArisRequest oArisRequest = new ArisRequest()
            {
                RequestBy = (int)WebUserID.Application,
                RequestDT = DateTime.Now,
            };
            r.ArisRequests.Add(oArisRequest);
            r.SaveChanges();
            if (oArisRequest.RequestID <= 0) return;

            //2) Call Aris
            cArisProxy oWS = new cArisProxy();
            oWS.Credentials = new NetworkCredential(oWS.UserName, oWS.Password);
            oWS.PreAuthenticate = true;

            //  --Criteria
            BELVIZA.ArisWSF.OrderCriteria oOrderCriteria = new ArisWSF.OrderCriteria()
            {
                criteriaString = oClient.DLNum.Replace("-", ""),
                authorizedUse = "AU15",
                clientAccountNr = oWS.Account,
                criteriaDate = DateTime.Now, // No use for this call
                reference = oArisRequest.RequestID.ToString(), // Use ARIS Request ID for tracking
            };

            //  --Orders
            BELVIZA.ArisWSF.OrderCriteria[] olOrderCriterias = new ArisWSF.OrderCriteria[] { oOrderCriteria };

            //  --Request
            BELVIZA.ArisWSF.OrderRequest oOrderRequest = new ArisWSF.OrderRequest()
            {
                userAccountNr = oWS.Account,
                productCode = "DSIIN001",
                criterias = olOrderCriterias,
            };

            // Store request info
            oArisRequest.AccountNum = oOrderCriteria.clientAccountNr;
            oArisRequest.AuthorizeUse = oOrderCriteria.authorizedUse;
            oArisRequest.DLNum = oOrderCriteria.criteriaString;
            oArisRequest.ProductCode = oOrderRequest.productCode;
            r.SaveChanges();

            //3) Parse response
            ArisResponse oArisResponse = new ArisResponse(); // Parse from XML string
            try
            {
                var oOrderResult = oWS.executeSingleOrder(oOrderRequest);
                oArisResponse.Success = oOrderResult.success;
                if (oOrderResult.success) // No error
                {
                    oArisResponse.SetResultParse(Encoding.ASCII.GetString(oOrderResult.result));

                    if (oArisResponse.SubCategory.Trim().Length > 0) // NOA
                    {
                        if (oArisResponse.InstallByDT != null)
                        {
                            if (ComparerDate.DateDiff(ComparerDate.DateInterval.Day, DateTime.Now, oArisResponse.InstallByDT.Value) <= 0)
                            {
                                ValidateFail(oValErrCol,
                                            "DLNum",
                                            LangResource("USA").GetTextC(ResTextClient.SAPP_Validate_Aris_NOA_Date_Passed));
                                oArisResponse.Success = false;
                            }
                        }
                    }
                    else // SD
                    {
                        if (oArisResponse.ConvictionDT == null) // SD has ConvictionDT
                        {
                            ValidateFail(oValErrCol,
                                        "DLNum",
                                        LangResource("USA").GetTextC(ResTextClient.SAPP_Validate_Aris_SD_No_Conviction));
                            oArisResponse.Success = false;
                        }
                        else
                        {
                            if (ComparerDate.DateDiff(ComparerDate.DateInterval.Day, BeginDT, oArisResponse.EarlyReinstateDT.Value) >= 0) // Eligible for early re-instate
                            {
                                ValidateFail(oValErrCol,
                                            "DLNum",
                                            LangResource("USA").GetTextC(ResTextClient.SAPP_Validate_Aris_SD_Early_Reinstate));
                                oArisResponse.Success = false;
                            }
                        }
                    }
                }
                else
                {
                    ValidateFail(oValErrCol,
                                "DLNum",
                                LangResource("USA").GetTextC(ResTextClient.SAPP_Validate_Aris_Error));
                }
            }
            catch
            {
                ValidateFail(oValErrCol,
                            "DLNum",
                            LangResource("USA").GetTextC(ResTextClient.SAPP_Validate_Aris_Exception));
                return;
            }

            // --Commit change to DB
            oArisResponse.RequestID = oArisRequest.RequestID;
            r.ArisResponses.Add(oArisResponse);

            // -- Update client opt out date
            int iProgramID = (int)oArisResponse.GetProgramTypeID((ProgramTypeID)oClient.ProgramTypeID);
            DateTime? dOptDT = null;
            if (oArisResponse.EopDT != null)
            {
                if (oArisResponse.EopDT.ToString() != "12/31/9999 12:00:00 AM")
                {
                    dOptDT = SQLHelper.ToValidSqlSmallDateTimeN(oArisResponse.EopDT);
                }
            }
            else
            {
                if (oArisResponse.ExpiryDT != null)
                {
                    if (oArisResponse.ExpiryDT.ToString() != "12/31/9999 12:00:00 AM")
                    {
                        dOptDT = SQLHelper.ToValidSqlSmallDateTimeN(oArisResponse.ExpiryDT);
                    }
                }
            }

            if (oClient.ProgramTypeID != iProgramID || oClient.ProgEOPEligibleDate != dOptDT)
            {
                oClient.ProgramTypeID = iProgramID;
                oClient.ProgEOPEligibleDate = dOptDT;
                oClient.ModBy = (int)WebUserID.Application;
                oClient.ModDT = DateTime.Now;
            }

            r.SaveChanges();
        }
        #endregion

        public override List<cValidationError> ValidateAppointment(List<string> SkipFields, bool bInInvoiceProcess, bool bFirstMonitorAfterVehicleSwap, bool isProcessor = false)
        {
            List<cValidationError> oValErrCol = base.ValidateAppointment(SkipFields, bInInvoiceProcess, bFirstMonitorAfterVehicleSwap, false);

            return oValErrCol;
        }
    }//Class

    class cAppConfig
    {
        public double BracFailLimit { get; private set; }
        public int StartupLockoutTime { get; private set; }
        public int Failure07Hours { get; private set; }
        public int RetestMinuteLimit { get; private set; }
        public int MonthsPerformanceFailureFree { get; set; }
        public int UnenrollDayLimit { get; set; }

        public int UninstallDaysBeforeFinalAppointment { get; set; }

        public string ArisUser { get; set; }
        public string ArisPwd { get; set; }
        public string ArisAcct { get; set; }

        public cAppConfig()
        {
            System.Configuration.Configuration con = cConfigInfo.GetConfigSourceDll(null);
            AppSettingsSection configSource = con.AppSettings;

            foreach (KeyValueConfigurationElement kvp in configSource.Settings)
            {
                switch (kvp.Key)
                {
                    case "BracFailLimit":
                        BracFailLimit = Convert.ToDouble(kvp.Value);
                        break;
                    case "StartupLockoutTime":
                        StartupLockoutTime = Convert.ToInt32(kvp.Value);
                        break;
                    case "Failure07Hours":
                        Failure07Hours = Convert.ToInt32(kvp.Value);
                        break;
                    case "RetestMinuteLimit":
                        RetestMinuteLimit = Convert.ToInt32(kvp.Value);
                        break;
                    case "MonthsPerformanceFailureFree":
                        MonthsPerformanceFailureFree = Convert.ToInt32(kvp.Value);
                        break;
                    case "UnenrollDayLimit":
                        UnenrollDayLimit = Convert.ToInt32(kvp.Value);
                        break;
                    case "UninstallDaysBeforeFinalAppointment":
                        UninstallDaysBeforeFinalAppointment = Convert.ToInt32(kvp.Value);
                        break;
                }//Switch
            }//Foreach
        }//cAppConfig
    }//Class
}//Namespace


namespace BELVIZA.ArisWSF
{
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "https://www.apps.rus.mto.gov.on.ca/edtWS/OrderWebService")]
    public partial class OrderRequest
    {

        private string criteriaTypeField;

        private OrderCriteria[] criteriasField;

        private byte[] fileDataField;

        private string fileFormatField;

        private string productCodeField;

        private string userAccountNrField;

        private string placedByField;

        private string requestApplicationCodeField;

        private bool includeErrorCodeInResponseField;

        private bool includeErrorCodeInResponseFieldSpecified;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public string criteriaType
        {
            get
            {
                return this.criteriaTypeField;
            }
            set
            {
                this.criteriaTypeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute(IsNullable = true)]
        public OrderCriteria[] criterias
        {
            get
            {
                return this.criteriasField;
            }
            set
            {
                this.criteriasField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType = "base64Binary")]
        public byte[] fileData
        {
            get
            {
                return this.fileDataField;
            }
            set
            {
                this.fileDataField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public string fileFormat
        {
            get
            {
                return this.fileFormatField;
            }
            set
            {
                this.fileFormatField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public string productCode
        {
            get
            {
                return this.productCodeField;
            }
            set
            {
                this.productCodeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public string userAccountNr
        {
            get
            {
                return this.userAccountNrField;
            }
            set
            {
                this.userAccountNrField = value;
            }
        }

        /// <remarks/>
        public string placedBy
        {
            get
            {
                return this.placedByField;
            }
            set
            {
                this.placedByField = value;
            }
        }

        /// <remarks/>
        public string requestApplicationCode
        {
            get
            {
                return this.requestApplicationCodeField;
            }
            set
            {
                this.requestApplicationCodeField = value;
            }
        }

        /// <remarks/>
        public bool includeErrorCodeInResponse
        {
            get
            {
                return this.includeErrorCodeInResponseField;
            }
            set
            {
                this.includeErrorCodeInResponseField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool includeErrorCodeInResponseSpecified
        {
            get
            {
                return this.includeErrorCodeInResponseFieldSpecified;
            }
            set
            {
                this.includeErrorCodeInResponseFieldSpecified = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "https://www.apps.rus.mto.gov.on.ca/edtWS/OrderWebService")]
    public partial class OrderCriteria
    {

        private string authorizedUseField;

        private string clientAccountNrField;

        private System.Nullable<System.DateTime> criteriaDateField;

        private string criteriaStringField;

        private string referenceField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public string authorizedUse
        {
            get
            {
                return this.authorizedUseField;
            }
            set
            {
                this.authorizedUseField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public string clientAccountNr
        {
            get
            {
                return this.clientAccountNrField;
            }
            set
            {
                this.clientAccountNrField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public System.Nullable<System.DateTime> criteriaDate
        {
            get
            {
                return this.criteriaDateField;
            }
            set
            {
                this.criteriaDateField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public string criteriaString
        {
            get
            {
                return this.criteriaStringField;
            }
            set
            {
                this.criteriaStringField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public string reference
        {
            get
            {
                return this.referenceField;
            }
            set
            {
                this.referenceField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "https://www.apps.rus.mto.gov.on.ca/edtWS/OrderWebService")]
    public partial class Order
    {

        private string mtoOrderNumberField;

        private string statusField;

        private System.DateTime submittedDateTimeField;

        private string submittedInputField;

        /// <remarks/>
        public string mtoOrderNumber
        {
            get
            {
                return this.mtoOrderNumberField;
            }
            set
            {
                this.mtoOrderNumberField = value;
            }
        }

        /// <remarks/>
        public string status
        {
            get
            {
                return this.statusField;
            }
            set
            {
                this.statusField = value;
            }
        }

        /// <remarks/>
        public System.DateTime submittedDateTime
        {
            get
            {
                return this.submittedDateTimeField;
            }
            set
            {
                this.submittedDateTimeField = value;
            }
        }

        /// <remarks/>
        public string submittedInput
        {
            get
            {
                return this.submittedInputField;
            }
            set
            {
                this.submittedInputField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "https://www.apps.rus.mto.gov.on.ca/edtWS/OrderWebService")]
    public partial class OrdersByAccount
    {

        private string accountNumberField;

        private Order[] ordersField;

        /// <remarks/>
        public string accountNumber
        {
            get
            {
                return this.accountNumberField;
            }
            set
            {
                this.accountNumberField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("orders")]
        public Order[] orders
        {
            get
            {
                return this.ordersField;
            }
            set
            {
                this.ordersField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "https://www.apps.rus.mto.gov.on.ca/edtWS/OrderWebService")]
    public partial class RetrieveOrdersResult
    {

        private OrdersByAccount[] ordersByAccountsField;

        private Error errorField;

        private bool successField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ordersByAccounts")]
        public OrdersByAccount[] ordersByAccounts
        {
            get
            {
                return this.ordersByAccountsField;
            }
            set
            {
                this.ordersByAccountsField = value;
            }
        }

        /// <remarks/>
        public Error error
        {
            get
            {
                return this.errorField;
            }
            set
            {
                this.errorField = value;
            }
        }

        /// <remarks/>
        public bool success
        {
            get
            {
                return this.successField;
            }
            set
            {
                this.successField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "https://www.apps.rus.mto.gov.on.ca/edtWS/OrderWebService")]
    public partial class Error
    {

        private string codeField;

        private string messageField;

        /// <remarks/>
        public string code
        {
            get
            {
                return this.codeField;
            }
            set
            {
                this.codeField = value;
            }
        }

        /// <remarks/>
        public string message
        {
            get
            {
                return this.messageField;
            }
            set
            {
                this.messageField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "https://www.apps.rus.mto.gov.on.ca/edtWS/OrderWebService")]
    public partial class RetrieveOrdersRequest
    {

        private string[] userAccountNrField;

        private string placedByField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("userAccountNr")]
        public string[] userAccountNr
        {
            get
            {
                return this.userAccountNrField;
            }
            set
            {
                this.userAccountNrField = value;
            }
        }

        /// <remarks/>
        public string placedBy
        {
            get
            {
                return this.placedByField;
            }
            set
            {
                this.placedByField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "https://www.apps.rus.mto.gov.on.ca/edtWS/OrderWebService")]
    public partial class Product
    {

        private string codeField;

        private string nameField;

        /// <remarks/>
        public string code
        {
            get
            {
                return this.codeField;
            }
            set
            {
                this.codeField = value;
            }
        }

        /// <remarks/>
        public string name
        {
            get
            {
                return this.nameField;
            }
            set
            {
                this.nameField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "https://www.apps.rus.mto.gov.on.ca/edtWS/OrderWebService")]
    public partial class ProductsByAccount
    {

        private string accountNumberField;

        private Product[] productsField;

        private string[] authorizedUsesField;

        /// <remarks/>
        public string accountNumber
        {
            get
            {
                return this.accountNumberField;
            }
            set
            {
                this.accountNumberField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("products")]
        public Product[] products
        {
            get
            {
                return this.productsField;
            }
            set
            {
                this.productsField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("authorizedUses")]
        public string[] authorizedUses
        {
            get
            {
                return this.authorizedUsesField;
            }
            set
            {
                this.authorizedUsesField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "https://www.apps.rus.mto.gov.on.ca/edtWS/OrderWebService")]
    public partial class RetrieveProductsResult
    {

        private ProductsByAccount[] productsByAccountsField;

        private Error errorField;

        private bool successField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("productsByAccounts")]
        public ProductsByAccount[] productsByAccounts
        {
            get
            {
                return this.productsByAccountsField;
            }
            set
            {
                this.productsByAccountsField = value;
            }
        }

        /// <remarks/>
        public Error error
        {
            get
            {
                return this.errorField;
            }
            set
            {
                this.errorField = value;
            }
        }

        /// <remarks/>
        public bool success
        {
            get
            {
                return this.successField;
            }
            set
            {
                this.successField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "https://www.apps.rus.mto.gov.on.ca/edtWS/OrderWebService")]
    public partial class OrderResult
    {

        private string mtoOrderNumberField;

        private byte[] resultField;

        private bool successField;

        private string resultTypeField;

        private Error errorField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(IsNullable = true)]
        public string mtoOrderNumber
        {
            get
            {
                return this.mtoOrderNumberField;
            }
            set
            {
                this.mtoOrderNumberField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType = "base64Binary")]
        public byte[] result
        {
            get
            {
                return this.resultField;
            }
            set
            {
                this.resultField = value;
            }
        }

        /// <remarks/>
        public bool success
        {
            get
            {
                return this.successField;
            }
            set
            {
                this.successField = value;
            }
        }

        /// <remarks/>
        public string resultType
        {
            get
            {
                return this.resultTypeField;
            }
            set
            {
                this.resultTypeField = value;
            }
        }

        /// <remarks/>
        public Error error
        {
            get
            {
                return this.errorField;
            }
            set
            {
                this.errorField = value;
            }
        }
    }
}
