using System;
using System.Collections.Specialized;
using System.Configuration;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;
using PlusDataMgr;
using PlusDataTransfer;

namespace PlusBusi.TaldeToWebService
{
    /// <summary>The payment gateway's answer to a charge: response ("SUCCESS" when paid), authorization code, description.</summary>
    [Serializable]
    public class TransactionReply
    {
        public string response { get; set; }
        public string authcode { get; set; }
        public string description { get; set; }
    }
}

namespace PlusBusi
{
    public partial class cServiceCheck
    {
        /// <summary>
        /// Charges the client's card on file (its gate ID) at the payment gateway's charge page (setting
        /// TaldeToTransURL, merchant account TaldeToUserName/TaldeToPassword); the gateway's reply comes back as is,
        /// an error reply where there is no card or no gateway.
        /// </summary>
        public TaldeToWebService.TransactionReply ProcessTaldeToPayment(long lClientID, decimal nAmount, int iBrandID, int iWebUserID, string sApplication)
        {
            cRecurringPaymentCardObj oCard = new cRecurringPaymentCardMgr(ConfigInfo(), GetConnectionStringJur()).GetClientCards(lClientID).FirstOrDefault(c => c.CreditCardStatusId == 1 || c.CreditCardStatusId == 5);
            string sURL = ConfigurationManager.AppSettings["TaldeToTransURL"];
            if (oCard == null || string.IsNullOrEmpty(sURL))
                return new TaldeToWebService.TransactionReply { response = "ERROR", description = oCard == null ? "No card on file" : "No payment gateway set" };
            using (WebClient oClient = new WebClient())
            {
                XElement oReply = XElement.Parse(Encoding.UTF8.GetString(oClient.UploadValues(sURL.TrimEnd('/') + "/wswebservices/transact.asp", new NameValueCollection
                {
                    { "username", ConfigurationManager.AppSettings["TaldeToUserName"] }, { "password", ConfigurationManager.AppSettings["TaldeToPassword"] }, { "transtype", "SALE" },
                    { "gateid", oCard.GateID }, { "amount", nAmount.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) },
                    { "custid", lClientID.ToString() }, { "brandid", iBrandID.ToString() }, { "webuserid", iWebUserID.ToString() }, { "application", sApplication },
                })));
                return new TaldeToWebService.TransactionReply { response = (string)oReply.Element("response"), authcode = (string)oReply.Element("authcode"), description = (string)oReply.Element("description") };
            }
        }
    }
}
