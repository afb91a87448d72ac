// Stand-in for the TaldeTo payment gateway (038 TaldeTo.Transact and TaldeTo.Images): the charge page transact.asp,
// images.asmx/*, GetSignatureImage.ashx, getreceipt.asp and sendreceipt.asp over HTTP on 127.0.0.1. Every charge it
// records is answered unpaid (declined).
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using Newtonsoft.Json;

namespace BackEnd.Payment
{
    public class PaymentGateway : IDisposable
    {
        /// <summary>A transaction of the gateway: its status and the images stored for it (Base64, by kind).</summary>
        public class Transaction
        {
            public int GateId;
            public string ClientId;
            public decimal Amount;
            public bool Approved;
            public DateTime Date;
            public Dictionary<string, string> Images = new Dictionary<string, string>();
            public Dictionary<string, string> ImageTypes = new Dictionary<string, string>();
            public List<string> ReceiptsSent = new List<string>();
        }

        private class State
        {
            public int NextGateId = 1;
            public Dictionary<int, Transaction> Transactions = new Dictionary<int, Transaction>();
        }

        private readonly HttpListener m_oListener = new HttpListener();
        private readonly string m_sUser, m_sPassword, m_sStatePath;
        private readonly State m_oState;
        private readonly object m_oLock = new object();

        /// <summary>Listens on sPrefix (e.g. http://127.0.0.1:8092/); the merchant account is sUser/sPassword.</summary>
        public PaymentGateway(string sPrefix, string sUser, string sPassword, string sStatePath)
        {
            m_sUser = sUser;
            m_sPassword = sPassword;
            m_sStatePath = sStatePath;
            m_oState = sStatePath != null && File.Exists(sStatePath) ? JsonConvert.DeserializeObject<State>(File.ReadAllText(sStatePath)) : new State();
            m_oListener.Prefixes.Add(sPrefix);
            m_oListener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        /// <summary>Records a charge; the gateway answers every charge unpaid. Gives the transaction's gate id.</summary>
        public int Charge(string sClientId, decimal dAmount)
        {
            lock (m_oLock)
            {
                var t = new Transaction { GateId = m_oState.NextGateId++, ClientId = sClientId, Amount = dAmount, Date = DateTime.Now };
                m_oState.Transactions[t.GateId] = t;
                Save();
                return t.GateId;
            }
        }


        private void Serve()
        {
            while (m_oListener.IsListening)
            {
                HttpListenerContext c;
                try { c = m_oListener.GetContext(); }
                catch (HttpListenerException) { return; }
                catch (ObjectDisposedException) { return; }
                try
                {
                    string sBody = new StreamReader(c.Request.InputStream, Encoding.UTF8).ReadToEnd();
                    string sPage = c.Request.Url.AbsolutePath.ToLowerInvariant();
                    byte[] aOut;
                    string sType;
                    lock (m_oLock)
                        aOut = Answer(sPage, ParseForm(sBody), out sType);
                    c.Response.ContentType = sType;
                    c.Response.OutputStream.Write(aOut, 0, aOut.Length);
                }
                catch (Exception ex)
                {
                    c.Response.StatusCode = 500;
                    byte[] a = Encoding.UTF8.GetBytes(ex.Message);
                    c.Response.OutputStream.Write(a, 0, a.Length);
                }
                c.Response.Close();
            }
        }

        private byte[] Answer(string sPage, Dictionary<string, string> f, out string sType)
        {
            sType = "text/xml";
            if (Get(f, "username") != m_sUser || Get(f, "password") != m_sPassword)
                return Xml("ERROR", "10", "Invalid username or password", null);
            if (sPage.EndsWith("transact.asp"))
            {
                decimal.TryParse(Get(f, "amount"), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, out decimal dAmount);
                string sCard = Get(f, "cc");
                string sCardType = sCard.StartsWith("4") ? "VISA" : sCard.StartsWith("5") ? "MASTERCARD" : sCard.StartsWith("3") ? "AMEX" : sCard.StartsWith("6") ? "DISCOVER" : "";
                int iCharge = Charge(Get(f, "custid"), dAmount);
                // Unlike a live payment gateway, which approves or declines a charge according to
                // the card, this stub records the charge and then always replies DECLINED with
                // code 05 and an empty authorization code. The card type is guessed only from the
                // first digit of the card number, and the last four digits are echoed back.
                return Xml("DECLINED", "05", "Declined: the charge was not paid", "<gateid>" + iCharge + "</gateid><authcode></authcode><cardtype>" + sCardType
                    + "</cardtype><last4>" + (sCard.Length > 4 ? sCard.Substring(sCard.Length - 4) : sCard) + "</last4>");
            }
            int.TryParse(Get(f, "gateid"), out int iGateId);
            m_oState.Transactions.TryGetValue(iGateId, out Transaction t);
            if (t == null)
                return sPage.EndsWith(".asp") && sPage.Contains("getreceipt") ? Text("Transaction " + iGateId + " not found", out sType)
                    : Xml("ERROR", "20", "Transaction " + iGateId + " not found", null);

            if (sPage.Contains("/images.asmx/upload"))
            {
                string sKind = sPage.Substring(sPage.LastIndexOf("upload") + 6);
                t.Images[sKind] = Get(f, "imagedata");
                t.ImageTypes[sKind] = Get(f, "filetype");
                Save();
                return Xml("SUCCESS", "00", sKind + " stored", "<datablock>" + t.Images[sKind].Length + "</datablock>");
            }
            if (sPage.Contains("/images.asmx/download"))
            {
                string sKind = sPage.Substring(sPage.LastIndexOf("download") + 8);
                if (!t.Images.ContainsKey(sKind))
                    return Xml("ERROR", "30", "No " + sKind + " stored for transaction " + iGateId, null);
                return Xml("SUCCESS", "00", sKind, "<filetype>" + t.ImageTypes[sKind] + "</filetype><fileformat>base64</fileformat><imagedata>" + t.Images[sKind] + "</imagedata>");
            }
            if (sPage.EndsWith("getsignatureimage.ashx"))
            {
                if (!t.Images.ContainsKey("signature"))
                    return Text("No signature stored for transaction " + iGateId, out sType);
                sType = "image/" + t.ImageTypes["signature"].ToLowerInvariant();
                return Convert.FromBase64String(t.Images["signature"]);
            }
            if (sPage.EndsWith("getreceipt.asp"))
                return Text(ReceiptText(t), out sType);
            if (sPage.EndsWith("sendreceipt.asp"))
            {
                if (!t.Approved)
                    return Xml("DECLINED", "05", "Transaction " + iGateId + " is not paid: no receipt sent", null);
                string sResults = "";
                foreach (var s in new[] { "email", "cc", "sms" })
                {
                    bool bSend = Get(f, "send_" + s) == "Yes";
                    string sTo = Get(f, s == "cc" ? "cc_email" : s == "sms" ? "phone" : "email");
                    // Unlike a gateway that delivers receipts, this stub sends no email or text
                    // message. It only records each requested channel and its address in
                    // ReceiptsSent and reports it as SENT. Because every charge is declined, this
                    // point is reached only for a transaction whose Approved flag was set in the
                    // state file.
                    if (bSend) t.ReceiptsSent.Add(s + ":" + sTo);
                    sResults += "<" + s + "_result><status>" + (bSend ? "SENT" : "NOT REQUESTED") + "</status><info>" + sTo + "</info></" + s + "_result>";
                }
                Save();
                return Xml("SUCCESS", "00", "Receipt sent", sResults);
            }
            return Xml("ERROR", "99", "Unknown page " + sPage, null);
        }

        private static string ReceiptText(Transaction t)
        {
            return "Transaction " + t.GateId + "\r\nDate " + t.Date.ToString("yyyy-MM-dd HH:mm") + "\r\nClient " + t.ClientId
                + "\r\nAmount " + t.Amount.ToString("0.00") + "\r\nStatus " + (t.Approved ? "APPROVED" : "DECLINED - NOT PAID");
        }

        private static byte[] Xml(string sResponse, string sCode, string sDescription, string sMore)
        {
            return Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?><reply><response>" + sResponse + "</response><responsecode>" + sCode
                + "</responsecode><description>" + WebUtility.HtmlEncode(sDescription) + "</description><responseurl></responseurl>" + sMore + "</reply>");
        }

        private static byte[] Text(string s, out string sType)
        {
            sType = "text/plain";
            return Encoding.UTF8.GetBytes(s);
        }

        private static string Get(Dictionary<string, string> f, string sKey)
        {
            return f.TryGetValue(sKey, out string s) ? s : "";
        }

        private static Dictionary<string, string> ParseForm(string sBody)
        {
            var f = new Dictionary<string, string>();
            foreach (string sPair in sBody.Split('&'))
            {
                int i = sPair.IndexOf('=');
                if (i > 0) f[sPair.Substring(0, i)] = Uri.UnescapeDataString(sPair.Substring(i + 1).Replace('+', ' '));
            }
            return f;
        }

        private void Save()
        {
            if (m_sStatePath != null) File.WriteAllText(m_sStatePath, JsonConvert.SerializeObject(m_oState, Formatting.Indented));
        }

        public void Dispose()
        {
            m_oListener.Close();
        }
    }
}
