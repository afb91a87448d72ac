/*
 * Wraps one SOAP operation of the ARIS order web service. The constructor reads the endpoint and
 * account settings from this assembly's configuration. executeSingleOrder then posts one
 * OrderRequest and returns the reply as an OrderResult. The shown callers set Credentials and
 * PreAuthenticate themselves after construction.
 */
using System.Configuration;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using BELVIZA.ArisWSF;
using PlusCommon;

namespace BELVIZA
{
    /// <summary>
    /// Client of the licensing ministry's ARIS order web service (driver's licence status). The
    /// address and the account come from the settings ArisURL, ArisUser, ArisPwd and ArisAcct.
    /// </summary>
    [WebServiceBinding(Name = "OrderWebServiceSoapBinding", Namespace = k_sNamespace)]
    public class cArisProxy : SoapHttpClientProtocol
    {
        private const string k_sNamespace = "https://www.apps.rus.mto.gov.on.ca/edtWS/OrderWebService";

        public string UserName { get; set; }
        public string Password { get; set; }
        public string Account { get; set; }

        public cArisProxy()
        {
            KeyValueConfigurationCollection oSettings = cConfigInfo.GetConfigSourceDll(typeof(cArisProxy).Assembly).AppSettings.Settings;
            // A missing ArisURL falls back to a loopback address. The other three settings become
            // null when absent, and cClient checks for that null before it builds credentials and
            // the account number.
            Url = oSettings["ArisURL"] == null ? "http://127.0.0.1/edtWS/OrderWebService" : oSettings["ArisURL"].Value;
            UserName = oSettings["ArisUser"] == null ? null : oSettings["ArisUser"].Value;
            Password = oSettings["ArisPwd"] == null ? null : oSettings["ArisPwd"].Value;
            Account = oSettings["ArisAcct"] == null ? null : oSettings["ArisAcct"].Value;
        }

        /// <summary>
        /// The operation uses an empty SOAPAction and literal, wrapped document style, so the
        /// reply's element named return is read back as the OrderResult.
        /// </summary>
        [SoapDocumentMethod("", RequestNamespace = k_sNamespace, ResponseNamespace = k_sNamespace, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        [return: XmlElement("return")]
        public OrderResult executeSingleOrder(OrderRequest orderRequest)
        {
            // Invoke returns the output values as an array, and index 0 holds the return value.
            return (OrderResult)Invoke("executeSingleOrder", new object[] { orderRequest })[0];
        }
    }
}
