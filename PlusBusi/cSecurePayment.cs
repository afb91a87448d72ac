using System;
using System.Text;
using System.Net;
using System.IO;
using PlusBusiCommon;
using PlusCommon;
using PlusDataMgr;
using PlusDataTransfer;
using PlusDomain;
using PlusResource;
using System.Configuration;

namespace PlusBusi
{
    public class cSecurePayment : cPlusBusiBase
    {

        #region constructors

        public cSecurePayment(cJurisdictionInfo oJurInfo, cConfigInfo oConfigInfo)
            : base(oJurInfo, oConfigInfo) { }

        #endregion

        #region public methods

        public int SaveSecurePayment(cSecurePaymentDR oSecurePayment)
        {
            cSecurePaymentMgr SecurePaymentMgr = new cSecurePaymentMgr(this.ConfigInfo(), this.GetConnectionStringJur());
            int iRecs = SecurePaymentMgr.SaveSecurePayment(oSecurePayment);
            return iRecs;
        }

        /// <summary>
        /// Returns true only when the response body contains "Message Sent". Failures while sending
        /// the request are logged and rethrown, while failures getting or reading the response are
        /// only written to the console and give false.
        /// </summary>
        public bool SendSecurePaymentText(cSecurePaymentDR oSecurePayment, int iWebUserID)
        {
            bool bSuccess = false;

            //format phone number by removing dashes
            string strTxtNumber = oSecurePayment.TextPhoneNumber.Replace("-", "");

            //create string with link to secure payment page
            string spaymentLink = oSecurePayment.SecureLink;
            // The message text always comes from the USA language resource, whatever the
            // jurisdiction.
            string messageBody = this.LangResource("USA").GetTextW(ResTextWeb.SecurePayment) + " " + spaymentLink;
            // A missing Twilio_APIKey setting throws here, before the try block, so it is not
            // logged.
            string twilioKey = ConfigurationManager.AppSettings["Twilio_APIKey"].ToString();

            //Create cTwilioText object which will be used to create a JSON object with just the 
            //two parameters included in the Secure Payment's text document
            cTwilioText twilioText = new cTwilioText();
            twilioText.ToNumber = strTxtNumber;
            twilioText.TextMessage = messageBody;

            try
            {
                //Create Httpwebrequest and point to a Url where Plus REST service is hosted for text messages
                HttpWebRequest textRequest = (HttpWebRequest)WebRequest.Create(ConfigurationManager.AppSettings["Twilio_WebServiceURL"].ToString());

                //Convert twilioText object created above to a JSON formatted string
                string smsJSON = cObject.ToJSON(twilioText);

                //Add twilio key to Headers and also specify various other content explaining JSON object
                textRequest.Headers.Add("ApiKey", twilioKey);
                textRequest.Method = "POST";
                textRequest.ContentType = "application/json";
                // ContentLength is the character count, which equals the byte count only because
                // the body is written as ASCII; a non-ASCII character would be written as '?'.
                textRequest.ContentLength = smsJSON.Length;

                //Write the twilio JSON object into the HttpWebRequest object created above
                using (Stream webStream = textRequest.GetRequestStream())
                using (StreamWriter requestWriter = new StreamWriter(webStream, System.Text.Encoding.ASCII))
                    requestWriter.Write(smsJSON);

                //Get the Response to the HttpWebRequest object and make sure nothing had failed when trying to send the secured payment link to the client
                try
                {
                    WebResponse webResponse = textRequest.GetResponse();
                    // Stream.Null stands in for a null response stream, so ReadToEnd returns an
                    // empty string and the result stays false.
                    using (Stream webStream = webResponse.GetResponseStream() ?? Stream.Null)
                    using (StreamReader responseReader = new StreamReader(webStream))
                    {
                        //confirmation message will be returned in a JSON object. Check for
                        //Message Sent string and return true
                        string response = responseReader.ReadToEnd();
                        if (response.Contains("Message Sent"))
                        {
                            bSuccess = true;
                        }
                        Console.Out.WriteLine(response);
                    }
                }
                catch (Exception e)
                {
                    Console.Out.WriteLine("-----------------");
                    Console.Out.WriteLine(e.Message);
                }
            }
            catch (Exception ex)
            {
                string sInnerException = "";
                cErrorLog oErrorLog = new cErrorLog(this.JurInfo(), this.ConfigInfo());
                if (ex != null && ex.InnerException != null) sInnerException = ex.InnerException.ToString();
                oErrorLog.WriteErrorLog("SendSecurePaymentText failed: Cell Phone = " + oSecurePayment.TextPhoneNumber + " : " + ex.Message.ToString(), sInnerException, LocationID.NA, (WebUserID)iWebUserID, ErrorLogSourceID.PlusBusi, "cSecurePayment.cs");
                // Rethrowing with "throw ex" resets the stack trace to this line.
                throw ex;
            }
            return bSuccess;
        }
        #endregion
    }
}
