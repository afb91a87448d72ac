using System;
using System.Configuration;
using System.Linq;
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
            string sForm = string.Join("&", new[]
            {
                "username=" + global::TaldeTo.Utility.UrlEncode(ConfigurationManager.AppSettings["TaldeToUserName"]), "password=" + global::TaldeTo.Utility.UrlEncode(ConfigurationManager.AppSettings["TaldeToPassword"]),
                "transtype=SALE", "gateid=" + global::TaldeTo.Utility.UrlEncode(oCard.GateID), "amount=" + nAmount.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture),
                "custid=" + lClientID, "brandid=" + iBrandID, "webuserid=" + iWebUserID, "application=" + global::TaldeTo.Utility.UrlEncode(sApplication),
            });
            global::TaldeTo.HttpPostReply oPost = global::TaldeTo.Utility.HttpPost(sURL.TrimEnd('/') + "/wswebservices/transact.asp", sForm, 60);
            if (oPost.response != "SUCCESS")
                return new TaldeToWebService.TransactionReply { response = oPost.response, description = oPost.description };
            return new TaldeToWebService.TransactionReply { response = global::TaldeTo.Utility.XMLExtract(oPost.recvdata, "response"),
                authcode = global::TaldeTo.Utility.XMLExtract(oPost.recvdata, "authcode"), description = global::TaldeTo.Utility.XMLExtract(oPost.recvdata, "description") };
        }
    }
}
