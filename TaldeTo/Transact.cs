/*
 * Posts a card charge to the gateway and maps the reply into a flat result. Transact reads
 * transURL and debug through a TaldeTo parent, and the property accessors create a default parent
 * from app settings if none was given. ProcessTransaction serializes the request into a form body
 * and posts it with Utility.HttpPost. It then either copies the transport's error fields or
 * extracts the gateway's fields from the returned XML.
 */
using System;

namespace TaldeTo
{
    /// <summary>The gateway's charge call (TaldeTo 2 API), beside Images: posts a card transaction to transURL.</summary>
    public class Transact
    {
        /// <summary>
        /// Both accessors create the parent on first access, so setting either property writes into
        /// that parent. Transact objects that share one parent see each other's changes.
        /// </summary>
        public string transURL { get { if (Parent == null) { Parent = new TaldeTo(); }; return Parent.transURL; } set { if (Parent == null) { Parent = new TaldeTo(); }; Parent.transURL = value; } }
        public bool debug { get { if (Parent == null) { Parent = new TaldeTo(); }; return Parent.debug; } set { if (Parent == null) { Parent = new TaldeTo(); }; Parent.debug = value; } }

        /// <summary>
        /// Stays null until a parent is passed in or the first property access creates one.
        /// </summary>
        public TaldeTo Parent = null;

        public Transact() { }

        public Transact(TaldeTo parent)
        {
            Parent = parent;
        }

        public class ProcessTransactionRequest
        {
            public string username = "";
            public string password = "";
            public string transtype = "";
            public string amount = "";
            public string cc = "";
            public string expdate = "";
            public string name = "";
            public string custid = "";

            /// <summary>
            /// Each value is URL-encoded first. Username starts the body, and every later pair is
            /// joined through Utility.and. Password, name and custid go through defaulted with an
            /// empty default, while the others go through required.
            /// </summary>
            public string Serialize()
            {
                string b =
                        Utility.required("username", Utility.UrlEncode(username)) +
                        Utility.and(Utility.defaulted("password", Utility.UrlEncode(password), "")) +
                        Utility.and(Utility.required("transtype", Utility.UrlEncode(transtype))) +
                        Utility.and(Utility.required("amount", Utility.UrlEncode(amount))) +
                        Utility.and(Utility.required("cc", Utility.UrlEncode(cc))) +
                        Utility.and(Utility.required("expdate", Utility.UrlEncode(expdate))) +
                        Utility.and(Utility.defaulted("name", Utility.UrlEncode(name), "")) +
                        Utility.and(Utility.defaulted("custid", Utility.UrlEncode(custid), ""));

                return Utility.parameters(b);
            }
        }

        public class ProcessTransactionReply
        {
            public string response = "";
            public string responsecode = "";
            public string description = "";
            public string gateid = "";
            public string authcode = "";
            public string cardtype = "";
            public string last4 = "";
            public string senddata = "";
            public string recvdata = "";
        }

        /// <summary>Sends the charge; response is SUCCESS only when the gateway approved it.</summary>
        public ProcessTransactionReply ProcessTransaction(ProcessTransactionRequest request, int timeout = 60)
        {
            ProcessTransactionReply reply = new ProcessTransactionReply();

            // Only zero is replaced: a timeout of 0 becomes 60, and 30 stays 30.
            if (timeout == 0)
                timeout = 60; //default timeout of 1 mins

            // No separator is added, because the path supplies its own leading slash: a base of A
            // gives A/wswebservices/transact.asp.
            HttpPostReply response = Utility.HttpPost(transURL + "/wswebservices/transact.asp", request.Serialize(), timeout);

            // Without debug, senddata and recvdata stay empty strings.
            if (debug)
            {
                reply.senddata = response.senddata;
                reply.recvdata = response.recvdata;
            }

            // Trim and ToUpper make the check ignore case and surrounding spaces, so " success "
            // passes. On this path gateid, authcode, cardtype and last4 stay empty.
            if (response.response.Trim().ToUpper() != "SUCCESS")
            {
                //comms error processing server response
                reply.response = response.response;
                reply.responsecode = response.responsecode;
                reply.description = response.description;
                return reply;
            }

            // A successful transport only means a body arrived. The reply's response now comes
            // from the gateway's own response element, which decides whether the charge was
            // approved.
            String xmlinput = response.recvdata;
            reply.response = Utility.XMLExtract(xmlinput, "response");
            reply.responsecode = Utility.XMLExtract(xmlinput, "responsecode");
            reply.description = Utility.XMLExtract(xmlinput, "description");
            reply.gateid = Utility.XMLExtract(xmlinput, "gateid");
            reply.authcode = Utility.XMLExtract(xmlinput, "authcode");
            reply.cardtype = Utility.XMLExtract(xmlinput, "cardtype");
            reply.last4 = Utility.XMLExtract(xmlinput, "last4");

            return reply;
        }
    }
}
