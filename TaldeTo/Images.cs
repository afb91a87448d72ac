/*
 * Wraps nine calls to a remote image and receipt web service. Each call takes a request object
 * whose Serialize method builds a URL-encoded form body, posts it with a timeout to a path under
 * statsURL or transURL, and fills a reply object. URLs and the debug flag live on a TaldeTo Parent
 * that the properties create on first access, so Images objects built on one parent share those
 * settings. The XML-based calls treat any transport status other than SUCCESS as an error and copy
 * its status fields. Otherwise they pull the reply fields from the XML body by tag name.
 */
using System;

namespace TaldeTo
{
    public class Images
    {
        /// <summary>
        /// Both the getter and the setter create a new TaldeTo when Parent is null, so reading or
        /// writing transURL on a fresh Images never meets a null Parent. The value is stored on
        /// Parent, not here, so every Images sharing that Parent sees the same URL. GetReceipt and
        /// SendReceipt build their endpoints from it.
        /// </summary>
        public string transURL { get { if (Parent == null) { Parent = new TaldeTo(); }; return Parent.transURL; } set { if (Parent == null) { Parent = new TaldeTo(); }; Parent.transURL = value; } }
        /// <summary>
        /// Uses the same lazy Parent pattern as transURL. The download, upload and
        /// GetSignatureImage calls all put this value in front of their endpoint paths. If it is
        /// never set, they post to whatever a new TaldeTo holds.
        /// </summary>
        public string statsURL { get { if (Parent == null) { Parent = new TaldeTo(); }; return Parent.statsURL; } set { if (Parent == null) { Parent = new TaldeTo(); }; Parent.statsURL = value; } }
        /// <summary>
        /// Read after every HTTP post to decide whether the raw senddata and recvdata are copied
        /// into the reply. Like the URLs, it is stored on Parent.
        /// </summary>
        public bool debug { get { if (Parent == null) { Parent = new TaldeTo(); }; return Parent.debug; } set { if (Parent == null) { Parent = new TaldeTo(); }; Parent.debug = value; } }

        /// <summary>
        /// Holds the shared settings. The parameterless and settings constructors leave it null
        /// until the first property access creates one. Setting it back to null makes the next
        /// property access create a fresh TaldeTo, which drops the earlier URLs and debug flag.
        /// </summary>
        public TaldeTo Parent = null;

        public Images() { }

        /// <summary>
        /// Assigning through the debug property is what creates the Parent holder here.
        /// </summary>
        public Images(bool Debug)
        {
            debug = Debug;
        }

        /// <summary>
        /// The transURL assignment creates Parent, and statsURL then lands on that same object.
        /// </summary>
        public Images(string transurl, string statsurl)
        {
            transURL = transurl;
            statsURL = statsurl;
        }

        /// <summary>
        /// The first assignment creates Parent, and all three values end up on that one object.
        /// </summary>
        public Images(string transurl, string statsurl, bool Debug)
        {
            transURL = transurl;
            statsURL = statsurl;
            debug = Debug;
        }

        /// <summary>
        /// Shares the caller's TaldeTo, so URL or debug changes made through either object are
        /// visible to the other. Passing null leaves Parent null and defers its creation to the
        /// first property access.
        /// </summary>
        public Images(TaldeTo parent)
        {
            Parent = parent;
        }        

        #region TaldeTo 2 API request/reply classes

         /// <summary>
         /// Carries the credentials and gateid that DownloadCheck serializes into its form body.
         /// </summary>
         public class DownloadCheckRequest
        {
            public string username;
            public string password;
            public int gateid;

            public DownloadCheckRequest()
            {
                // Clear sets empty strings and zero, so no field is null after this constructor.
                Clear();
            }

            public DownloadCheckRequest(string Username, string Password, int Gateid)
            {
                // Clear runs first so every field starts from its reset value. Here each field is
                // then overwritten by the arguments as given, including null strings.
                Clear();

                username = Username;
                password = Password;
                gateid = Gateid;
            }

            public void Clear()
            {
                // These empty strings, not null, are what Serialize encodes when the caller sets
                // nothing.
                username = "";
                password = "";
                gateid = 0;
            }

            public string Serialize()
            {
                // Builds key=value fragments in a fixed order. username comes first and is not
                // wrapped in Utility.and, while each later fragment is. password goes through
                // defaulted with an empty fallback and the rest go through required. gateid is
                // turned into its decimal string before encoding, so 42 becomes "42".
                string b =
                        Utility.required("username", Utility.UrlEncode(username)) +
                        Utility.and(Utility.defaulted("password", Utility.UrlEncode(password), "")) +
                        Utility.and(Utility.required("gateid", Utility.UrlEncode(gateid.ToString())));

                // The whole joined string goes to Utility.parameters, and its result is what the
                // API method posts.
                return Utility.parameters(b);
            }
        }

        /// <summary>
        /// Has the same fields and body layout as DownloadCheckRequest. Only the endpoint
        /// DownloadReceipt posts it to differs.
        /// </summary>
        public class DownloadReceiptRequest
        {
            public string username;
            public string password;
            public int gateid;

            public DownloadReceiptRequest()
            {
                Clear();
            }

            public DownloadReceiptRequest(string Username, string Password, int Gateid)
            {
                Clear();

                username = Username;
                password = Password;
                gateid = Gateid;
            }

            public void Clear()
            {
                username = "";
                password = "";
                gateid = 0;
            }

            public string Serialize()
            {
                // Matches DownloadCheckRequest.Serialize field for field, so the three download
                // request classes produce identical bodies for identical values.
                string b =
                        Utility.required("username", Utility.UrlEncode(username)) +
                        Utility.and(Utility.defaulted("password", Utility.UrlEncode(password), "")) +
                        Utility.and(Utility.required("gateid", Utility.UrlEncode(gateid.ToString())));

                return Utility.parameters(b);
            }
        }

        /// <summary>
        /// Has the same fields and body layout as DownloadCheckRequest and is posted by
        /// DownloadSignature.
        /// </summary>
        public class DownloadSignatureRequest
        {
            public string username;
            public string password;
            public int gateid;

            public DownloadSignatureRequest()
            {
                Clear();
            }

            public DownloadSignatureRequest(string Username, string Password, int Gateid)
            {
                Clear();

                username = Username;
                password = Password;
                gateid = Gateid;
            }

            public void Clear()
            {
                username = "";
                password = "";
                gateid = 0;
            }

            public string Serialize()
            {
                string b =
                        Utility.required("username", Utility.UrlEncode(username)) +
                        Utility.and(Utility.defaulted("password", Utility.UrlEncode(password), "")) +
                        Utility.and(Utility.required("gateid", Utility.UrlEncode(gateid.ToString())));

                return Utility.parameters(b);
            }
        }

        /// <summary>
        /// Adds siteid, filetype and imagedata to the download fields. The image travels as a
        /// string in imagedata, so the caller must supply it already in text form.
        /// </summary>
        public class UploadCheckRequest
        {
            public string username;
            public string password;
            public int siteid;
            public int gateid;
            public string filetype;
            public string imagedata;

            public UploadCheckRequest()
            {
                Clear();
            }

            /// <summary>
            /// The arguments map one-to-one onto the fields with no validation, so a null Filetype
            /// or Imagedata is stored as null.
            /// </summary>
            public UploadCheckRequest(string Username, string Password, int Siteid, int Gateid, string Filetype, string Imagedata)
            {
                Clear();

                username = Username;
                password = Password;
                siteid = Siteid;
                gateid = Gateid;
                filetype = Filetype;
                imagedata = Imagedata;
            }

            public void Clear()
            {
                username = "";
                password = "";
                siteid = 0;
                gateid = 0;
                filetype = "";
                imagedata = "";
            }

            public string Serialize()
            {
                // siteid is placed before gateid in the body. filetype and imagedata go through
                // required rather than defaulted, unlike password.
                string b =
                        Utility.required("username", Utility.UrlEncode(username)) +
                        Utility.and(Utility.defaulted("password", Utility.UrlEncode(password), "")) +
                        Utility.and(Utility.required("siteid", Utility.UrlEncode(siteid.ToString()))) +
                        Utility.and(Utility.required("gateid", Utility.UrlEncode(gateid.ToString()))) +
                        Utility.and(Utility.required("filetype", Utility.UrlEncode(filetype))) +
                        Utility.and(Utility.required("imagedata", Utility.UrlEncode(imagedata)));

                return Utility.parameters(b);
            }
        }

         /// <summary>
         /// Has the same fields and body layout as UploadCheckRequest and is posted by
         /// UploadReceipt.
         /// </summary>
         public class UploadReceiptRequest
        {
            public string username;
            public string password;
            public int siteid;
            public int gateid;
            public string filetype;
            public string imagedata;

            public UploadReceiptRequest()
            {
                Clear();
            }

            public UploadReceiptRequest(string Username, string Password, int Siteid, int Gateid, string Filetype, string Imagedata)
            {
                Clear();

                username = Username;
                password = Password;
                siteid = Siteid;
                gateid = Gateid;
                filetype = Filetype;
                imagedata = Imagedata;
            }

            public void Clear()
            {
                username = "";
                password = "";
                siteid = 0;
                gateid = 0;
                filetype = "";
                imagedata = "";
            }

            public string Serialize()
            {
                // Sends the same order as UploadCheckRequest.Serialize: username, password,
                // siteid, gateid, filetype, imagedata.
                string b =
                        Utility.required("username", Utility.UrlEncode(username)) +
                        Utility.and(Utility.defaulted("password", Utility.UrlEncode(password), "")) +
                        Utility.and(Utility.required("siteid", Utility.UrlEncode(siteid.ToString()))) +
                        Utility.and(Utility.required("gateid", Utility.UrlEncode(gateid.ToString()))) +
                        Utility.and(Utility.required("filetype", Utility.UrlEncode(filetype))) +
                        Utility.and(Utility.required("imagedata", Utility.UrlEncode(imagedata)));
                return Utility.parameters(b);
            }
        }

        /// <summary>
        /// Has the same fields and body layout as UploadCheckRequest and is posted by
        /// UploadSignature.
        /// </summary>
        public class UploadSignatureRequest
        {
            public string username;
            public string password;
            public int siteid;
            public int gateid;
            public string filetype;
            public string imagedata;

            public UploadSignatureRequest()
            {
                Clear();
            }

            public UploadSignatureRequest(string Username, string Password, int Siteid, int Gateid, string Filetype, string Imagedata)
            {
                Clear();

                username = Username;
                password = Password;
                siteid = Siteid;
                gateid = Gateid;
                filetype = Filetype;
                imagedata = Imagedata;
            }

            public void Clear()
            {
                username = "";
                password = "";
                siteid = 0;
                gateid = 0;
                filetype = "";
                imagedata = "";
            }

            public string Serialize()
            {
                string b =
                        Utility.required("username", Utility.UrlEncode(username)) +
                        Utility.and(Utility.defaulted("password", Utility.UrlEncode(password), "")) +
                        Utility.and(Utility.required("siteid", Utility.UrlEncode(siteid.ToString()))) +
                        Utility.and(Utility.required("gateid", Utility.UrlEncode(gateid.ToString()))) +
                        Utility.and(Utility.required("filetype", Utility.UrlEncode(filetype))) +
                        Utility.and(Utility.required("imagedata", Utility.UrlEncode(imagedata)));

                return Utility.parameters(b);
            }
        }

        /// <summary>
        /// Holds the credentials, gateid and rendering options that GetSignatureImage sends to the
        /// image handler.
        /// </summary>
        public class GetSignatureImageRequest
        {
            public string username;
            public string password;
            public int gateid;
            public string filetype;
            public int width;
            public int height;
            public int penwidth;
            public bool transparent;
            public int edge;
            public bool border;
            public bool testmode;

            public GetSignatureImageRequest()
            {
                // This constructor is the only path that keeps Clear's non-empty defaults,
                // filetype "JPG" and penwidth 1.
                Clear();
            }

            public GetSignatureImageRequest(string Username, string Password, int Gateid, string FileType, int Width, int Height, int PenWidth, bool Transparent, int Edge, bool Border, bool TestMode)
            {
                // Every field is overwritten below, so the "JPG" and pen width defaults from Clear
                // do not survive. Passing null for FileType stores null.
                Clear();

                username = Username;
                password = Password;
                gateid = Gateid;
                filetype = FileType;
                width = Width;
                height = Height;
                penwidth = PenWidth;
                transparent = Transparent;
                edge = Edge;
                border = Border;
                testmode = TestMode;
            }

            public void Clear()
            {
                username = "";
                password = "";
                gateid = 0;
                // "JPG" is the only string default in these request classes that is not empty, and
                // penwidth starts at 1 rather than 0.
                filetype = "JPG";
                width = 0;
                height = 0;
                penwidth = 1;
                transparent = false;
                edge = 0;
                border = false;
                testmode = false;
            }

            public string Serialize()
            {
                // The three booleans become "Yes" or "No" before encoding. For example,
                // transparent=true, border=false and testmode=false give transparent=Yes,
                // border=No and testmode=No. Every field except password goes through required,
                // and numbers are sent as decimal strings, so width 0 is sent as "0".
                string b =
                        Utility.required("username", Utility.UrlEncode(username)) +
                        Utility.and(Utility.defaulted("password", Utility.UrlEncode(password), "")) +
                        Utility.and(Utility.required("gateid", Utility.UrlEncode(gateid.ToString()))) +
                        Utility.and(Utility.required("filetype", Utility.UrlEncode(filetype))) +
                        Utility.and(Utility.required("width", Utility.UrlEncode(width.ToString()))) +
                        Utility.and(Utility.required("height", Utility.UrlEncode(height.ToString()))) +
                        Utility.and(Utility.required("penwidth", Utility.UrlEncode(penwidth.ToString()))) +
                        Utility.and(Utility.required("transparent", Utility.UrlEncode(transparent == true ? "Yes" : "No"))) +
                        Utility.and(Utility.required("edge", Utility.UrlEncode(edge.ToString()))) +
                        Utility.and(Utility.required("border", Utility.UrlEncode(border ? "Yes" : "No"))) +
                        Utility.and(Utility.required("testmode", Utility.UrlEncode(testmode == true ? "Yes" : "No")));

                return Utility.parameters(b);
            }
        }

        /// <summary>
        /// Requests receipt text. Unlike the other requests, it carries a clientid alongside
        /// username.
        /// </summary>
        public class GetReceiptRequest
        {
            public string username;
            public string clientid;
            public string password;
            public int gateid;

            public GetReceiptRequest()
            {
                Clear();
            }

            public GetReceiptRequest(string Username, string ClientId, string Password, int GateId)
            {
                Clear();

                username = Username;
                clientid = ClientId;
                password = Password;
                gateid = GateId;
            }

            public void Clear()
            {
                username = "";
                clientid = "";
                password = "";
                gateid = 0;
            }

            public string Serialize()
            {
                // clientid is sent third, after password, although it is declared second. Its
                // fallback is computed from username: for username "abc" it is the encoded "abc",
                // and for an empty or null username it is "0". The fallback is encoded separately
                // from clientid itself.
                string b =
                        Utility.required("username", Utility.UrlEncode(username)) +
                        Utility.and(Utility.defaulted("password", Utility.UrlEncode(password), "")) +
                        Utility.and(Utility.defaulted("clientid", Utility.UrlEncode(clientid), String.IsNullOrEmpty(username) ? "0" : Utility.UrlEncode(username))) +
                        Utility.and(Utility.required("gateid", Utility.UrlEncode(gateid.ToString())));

                return Utility.parameters(b);
            }
        }

        /// <summary>
        /// Asks the server to deliver a receipt by SMS, email and a CC address. The three send_
        /// flags are strings, not bools.
        /// </summary>
        public class SendReceiptRequest
        {
            public string username;
            public string password;
            public int gateid;
            public string send_sms;
            public string phone;
            public string send_email;
            public string email;
            public string send_cc;
            public string ccemail;

            public SendReceiptRequest()
            {
                Clear();
            }

            public SendReceiptRequest(string Username, string Password, int GateId, string Send_SMS, string Phone, string Send_Email, string Email, string Send_CC, string CCEmail)
            {
                Clear();

                username = Username;
                password = Password;
                gateid = GateId;
                send_sms = Send_SMS;
                phone = Phone;
                send_email = Send_Email;
                email = Email;
                send_cc = Send_CC;
                ccemail = CCEmail;
            }

            public void Clear()
            {
                username = "";
                password = "";
                gateid = 0;
                send_sms = "";
                phone = "";
                send_email = "";
                email = "";
                send_cc = "";
                ccemail = "";
            }

            public string Serialize()
            {
                // The send_ flags pass through Utility.yesno before encoding, so the body carries
                // yesno's output rather than the raw field. The body order differs from the field
                // order, with send_email before send_sms. The ccemail field is sent under the name
                // cc_email. email, phone and cc_email use defaulted with an empty fallback.
                string b =
                        Utility.required("username", Utility.UrlEncode(username)) +
                        Utility.and(Utility.defaulted("password", Utility.UrlEncode(password), "")) +
                        Utility.and(Utility.required("send_email", Utility.UrlEncode(Utility.yesno(send_email)))) +
                        Utility.and(Utility.required("send_sms", Utility.UrlEncode(Utility.yesno(send_sms)))) +
                        Utility.and(Utility.required("send_cc", Utility.UrlEncode(Utility.yesno(send_cc)))) +
                        Utility.and(Utility.required("gateid", Utility.UrlEncode(gateid.ToString()))) +
                        Utility.and(Utility.defaulted("email", Utility.UrlEncode(email), "")) +
                        Utility.and(Utility.defaulted("phone", Utility.UrlEncode(phone), "")) +
                        Utility.and(Utility.defaulted("cc_email", Utility.UrlEncode(ccemail), ""));

                return Utility.parameters(b);
            }
        }
       
        /// <summary>
        /// Filled by DownloadCheck. senddata and recvdata stay empty unless debug is on. After a
        /// transport failure, only the four status fields are set and filetype, fileformat and
        /// imagedata stay empty.
        /// </summary>
        public class DownloadCheckReply
        {
            public string response;
            public string responsecode;
            public string description;
            public string responseurl;
            public string filetype;
            public string fileformat;
            public string imagedata;
            public string senddata;
            public string recvdata;

            public DownloadCheckReply()
            {
                // Every field here is a string, and Clear makes each one empty, so callers can
                // read any field without a null check.
                Clear();
            }
            public void Clear()
            {
                response = "";
                responsecode = "";
                description = "";
                responseurl = "";
                filetype = "";
                fileformat = "";
                imagedata = "";
                senddata = "";
                recvdata = "";
            }
        }

        /// <summary>
        /// Has the same shape as DownloadCheckReply and is filled by DownloadReceipt.
        /// </summary>
        public class DownloadReceiptReply
        {
            public string response;
            public string responsecode;
            public string description;
            public string responseurl;
            public string filetype;
            public string fileformat;
            public string imagedata;
            public string senddata;
            public string recvdata;

            public DownloadReceiptReply()
            {
                Clear();
            }
            public void Clear()
            {
                response = "";
                responsecode = "";
                description = "";
                responseurl = "";
                filetype = "";
                fileformat = "";
                imagedata = "";
                senddata = "";
                recvdata = "";
            }
        }

        /// <summary>
        /// Has the same shape as DownloadCheckReply and is filled by DownloadSignature.
        /// </summary>
        public class DownloadSignatureReply
        {
            public string response;
            public string responsecode;
            public string description;
            public string responseurl;
            public string filetype;
            public string fileformat;
            public string imagedata;
            public string senddata;
            public string recvdata;

            public DownloadSignatureReply()
            {
                Clear();
            }
            public void Clear()
            {
                response = "";
                responsecode = "";
                description = "";
                responseurl = "";
                filetype = "";
                fileformat = "";
                imagedata = "";
                senddata = "";
                recvdata = "";
            }
        }

        /// <summary>
        /// Filled by UploadCheck. Besides the status fields, only datablock is read from the
        /// server's XML.
        /// </summary>
        public class UploadCheckReply
        {
            public string response;
            public string responsecode;
            public string description;
            public string responseurl;
            public string datablock;
            public string senddata;
            public string recvdata;

            public UploadCheckReply()
            {
                Clear();
            }
            public void Clear()
            {
                response = "";
                responsecode = "";
                description = "";
                responseurl = "";
                datablock = "";
                senddata = "";
                recvdata = "";
            }
        }

        /// <summary>
        /// Has the same shape as UploadCheckReply and is filled by UploadReceipt.
        /// </summary>
        public class UploadReceiptReply
        {
            public string response;
            public string responsecode;
            public string description;
            public string responseurl;
            public string datablock;
            public string senddata;
            public string recvdata;

            public UploadReceiptReply()
            {
                Clear();
            }
            public void Clear()
            {
                response = "";
                responsecode = "";
                description = "";
                responseurl = "";
                datablock = "";
                senddata = "";
                recvdata = "";
            }
        }

        /// <summary>
        /// Has the same shape as UploadCheckReply and is filled by UploadSignature.
        /// </summary>
        public class UploadSignatureReply
        {
            public string response;
            public string responsecode;
            public string description;
            public string responseurl;
            public string datablock;
            public string senddata;
            public string recvdata;

            public UploadSignatureReply()
            {
                Clear();
            }
            public void Clear()
            {
                response = "";
                responsecode = "";
                description = "";
                responseurl = "";
                datablock = "";
                senddata = "";
                recvdata = "";
            }
        }

        /// <summary>
        /// image is taken straight from the image transport reply. It is null after Clear and stays
        /// null if the transport's datablock is null.
        /// </summary>
        public class GetSignatureImageReply
        {
            public string response;
            public string responsecode;
            public string description;
            public string responseurl;
            public System.Drawing.Image image;
            public string senddata;
            public string recvdata;

            public GetSignatureImageReply()
            {
                Clear();
            }
            public void Clear()
            {
                response = "";
                responsecode = "";
                description = "";
                responseurl = "";
                // Null is the reset value for an Image reference, so callers must check it before
                // drawing.
                image = null;
                senddata = "";
                recvdata = "";
            }
        }


        /// <summary>
        /// Filled by GetReceipt. receipttext comes from the text transport's datablock, not from
        /// XML parsing.
        /// </summary>
        public class GetReceiptReply
        {
            public string response;
            public string responsecode;
            public string responseurl;
            public string description;
            public string receipttext;
            public string senddata;
            public string recvdata;

            public GetReceiptReply()
            {
                Clear();
            }
            public void Clear()
            {
                response = "";
                responsecode = "";
                responseurl = "";
                description = "";
                receipttext = "";
                senddata = "";
                recvdata = "";
            }
        }

        /// <summary>
        /// Holds the status and info pair for one delivery channel, read from a nested XML block in
        /// SendReceipt.
        /// </summary>
        public class SendReceiptResult
        {
            public string status;
            public string info;

            public SendReceiptResult()
            {
                Clear();
            }
            public void Clear()
            {
                status = "";
                info = "";
            }
        }

        /// <summary>
        /// The three result objects are null after Clear. SendReceipt creates them only when the
        /// transport status is SUCCESS, so they remain null after a failure.
        /// </summary>
        public class SendReceiptReply
        {
            public string response;
            public string responsecode;
            public string responseurl;
            public string description;
            public SendReceiptResult email_result;
            public SendReceiptResult cc_result;
            public SendReceiptResult sms_result;
            public string senddata;
            public string recvdata;

            public SendReceiptReply()
            {
                Clear();
            }
            public void Clear()
            {
                response = "";
                responsecode = "";
                responseurl = "";
                description = "";
                // Clear drops any previous result objects instead of emptying them, so a reused
                // reply carries no stale channel results.
                email_result = null;
                cc_result = null;
                sms_result = null;
                senddata = "";
                recvdata = "";
            }
        }

    #endregion

    #region TaldeTo 2 API methods

        /// <summary>
        /// Posts the serialized request to the DownloadCheck path and maps the reply in two stages:
        /// first the transport status, then the XML fields. request must be non-null because
        /// Serialize is called on it.
        /// </summary>
        public DownloadCheckReply DownloadCheck(DownloadCheckRequest request, int timeout = 60)
        {
            DownloadCheckReply reply = new DownloadCheckReply();

            // The path is appended directly to statsURL, so a trailing slash on statsURL produces
            // a double slash in the URL.
            String post_url = statsURL + "/wswebservices/images.asmx/DownloadCheck";
            String postdata = request.Serialize();

            // Only zero is replaced. A negative timeout reaches HttpPost unchanged.
            if (timeout==0)
                timeout= 60; //default timeout of 1 mins

            HttpPostReply response = Utility.HttpPost(post_url, postdata, timeout);

            // The raw traffic is copied before the status check, so it is available even when the
            // call fails.
            if (debug)
            {
                reply.senddata = response.senddata;
                reply.recvdata = response.recvdata;
            }

            // Trim and ToUpper let " success " or "Success" pass. Any other value returns early
            // with the transport's own status fields.
            if (response.response.Trim().ToUpper() != "SUCCESS")
            {
                //comms error processing server response
                reply.response = response.response;
                reply.responsecode = response.responsecode;
                reply.description = response.description;
                reply.responseurl = response.responseurl;
                return reply;
            }

            //parse response data
            String xmlinput = response.recvdata;
            // On this path response is overwritten by the server's own response tag, so
            // reply.response reports the service result rather than the transport's SUCCESS.
            reply.response = Utility.XMLExtract(xmlinput, "response");
            reply.responsecode = Utility.XMLExtract(xmlinput, "responsecode");
            reply.description = Utility.XMLExtract(xmlinput, "description");
            reply.responseurl = Utility.XMLExtract(xmlinput, "responseurl");
            reply.filetype = Utility.XMLExtract(xmlinput, "filetype");
            reply.fileformat = Utility.XMLExtract(xmlinput, "fileformat");
            // imagedata is returned as the extracted string and is not decoded here.
            reply.imagedata = Utility.XMLExtract(xmlinput, "imagedata");

            return reply;
        }

        //Download the signature stored for a transaction.
        public DownloadSignatureReply DownloadSignature(DownloadSignatureRequest request,int timeout = 60)
        {
            // Runs the same two-stage flow as DownloadCheck, against the DownloadSignature path.
            DownloadSignatureReply reply = new DownloadSignatureReply();

            String post_url = statsURL + "/wswebservices/images.asmx/DownloadSignature";
            String postdata = request.Serialize();

            if (timeout == 0)
                timeout = 60; //default timeout of 1 mins

            // timeout is already normalized, so zero never reaches HttpPost.
            HttpPostReply response = Utility.HttpPost(post_url, postdata, timeout);

            if (debug)
            {
                reply.senddata = response.senddata;
                reply.recvdata = response.recvdata;
            }

            if (response.response.Trim().ToUpper() != "SUCCESS")
            {
                //comms error processing server response
                reply.response = response.response;
                reply.responsecode = response.responsecode;
                reply.description = response.description;
                reply.responseurl = response.responseurl;
                return reply;
            }

            //parse response data
            String xmlinput = response.recvdata;
            reply.response = Utility.XMLExtract(xmlinput, "response");
            reply.responsecode = Utility.XMLExtract(xmlinput, "responsecode");
            reply.description = Utility.XMLExtract(xmlinput, "description");
            reply.responseurl = Utility.XMLExtract(xmlinput, "responseurl");
            reply.filetype = Utility.XMLExtract(xmlinput, "filetype");
            reply.fileformat = Utility.XMLExtract(xmlinput, "fileformat");
            reply.imagedata = Utility.XMLExtract(xmlinput, "imagedata");

            return reply;
        }
        
         //Download the receipt created after a attempting a transaciton.
        public DownloadReceiptReply DownloadReceipt(DownloadReceiptRequest request, int timeout = 60)
        {
            // Runs the same two-stage flow as DownloadCheck, against the DownloadReceipt path.
            DownloadReceiptReply reply = new DownloadReceiptReply();

            String post_url = statsURL + "/wswebservices/images.asmx/DownloadReceipt";
            String postdata = request.Serialize();

            if (timeout == 0)
                timeout = 60; //default timeout of 1 mins

            HttpPostReply response = Utility.HttpPost(post_url, postdata, timeout);

            if (debug)
            {
                reply.senddata = response.senddata;
                reply.recvdata = response.recvdata;
            }

            if (response.response.Trim().ToUpper() != "SUCCESS")
            {
                //comms error processing server response
                reply.response = response.response;
                reply.responsecode = response.responsecode;
                reply.description = response.description;
                reply.responseurl = response.responseurl;
                return reply;
            }

            //parse response data
            String xmlinput = response.recvdata;
            reply.response = Utility.XMLExtract(xmlinput, "response");
            reply.responsecode = Utility.XMLExtract(xmlinput, "responsecode");
            reply.description = Utility.XMLExtract(xmlinput, "description");
            reply.responseurl = Utility.XMLExtract(xmlinput, "responseurl");
            reply.filetype = Utility.XMLExtract(xmlinput, "filetype");
            reply.fileformat = Utility.XMLExtract(xmlinput, "fileformat");
            reply.imagedata = Utility.XMLExtract(xmlinput, "imagedata");

            return reply;
        }

        //Upload a check image for a transaction.
        public UploadCheckReply UploadCheck(UploadCheckRequest request, int timeout = 60)
        {
            // The body carries the image text, and the reply exposes only the status fields and
            // datablock.
            UploadCheckReply reply = new UploadCheckReply();

            String post_url = statsURL + "/wswebservices/images.asmx/UploadCheck";
            String postdata = request.Serialize();

            if (timeout == 0)
                timeout = 60; //default timeout of 1 mins

            // The image string is part of postdata, so a large image makes a large body that must
            // be sent within the same timeout.
            HttpPostReply response = Utility.HttpPost(post_url, postdata, timeout);

            if (debug)
            {
                reply.senddata = response.senddata;
                reply.recvdata = response.recvdata;
            }

            if (response.response.Trim().ToUpper() != "SUCCESS")
            {
                //comms error processing server response
                reply.response = response.response;
                reply.responsecode = response.responsecode;
                reply.description = response.description;
                reply.responseurl = response.responseurl;
                return reply;
            }

            //parse response data
            String xmlinput = response.recvdata;
            reply.response = Utility.XMLExtract(xmlinput, "response");
            reply.responsecode = Utility.XMLExtract(xmlinput, "responsecode");
            reply.description = Utility.XMLExtract(xmlinput, "description");
            reply.responseurl = Utility.XMLExtract(xmlinput, "responseurl");
            // datablock is the only upload-specific field read from the XML.
            reply.datablock = Utility.XMLExtract(xmlinput, "datablock");

            return reply;
        }

        //Upload a signature image for a transaction.
        public UploadSignatureReply UploadSignature(UploadSignatureRequest request, int timeout = 60)
        {
            // Runs the same flow as UploadCheck, against the UploadSignature path.
            UploadSignatureReply reply = new UploadSignatureReply();

            String post_url = statsURL + "/wswebservices/images.asmx/UploadSignature";
            String postdata = request.Serialize();

            if (timeout == 0)
                timeout = 60; //default timeout of 1 mins

            HttpPostReply response = Utility.HttpPost(post_url, postdata, timeout);

            if (debug)
            {
                reply.senddata = response.senddata;
                reply.recvdata = response.recvdata;
            }

            if (response.response.Trim().ToUpper() != "SUCCESS")
            {
                //comms error processing server response
                reply.response = response.response;
                reply.responsecode = response.responsecode;
                reply.description = response.description;
                reply.responseurl = response.responseurl;
                return reply;
            }

            //parse response data
            String xmlinput = response.recvdata;
            reply.response = Utility.XMLExtract(xmlinput, "response");
            reply.responsecode = Utility.XMLExtract(xmlinput, "responsecode");
            reply.description = Utility.XMLExtract(xmlinput, "description");
            reply.responseurl = Utility.XMLExtract(xmlinput, "responseurl");
            reply.datablock = Utility.XMLExtract(xmlinput, "datablock");

            return reply;
        }

        //Upload a receipt image for a transaction.
        public UploadReceiptReply UploadReceipt(UploadReceiptRequest request, int timeout = 60)
        {
            // Runs the same flow as UploadCheck, against the UploadReceipt path.
            UploadReceiptReply reply = new UploadReceiptReply();

            String post_url = statsURL + "/wswebservices/images.asmx/UploadReceipt";
            String postdata = request.Serialize();

            if (timeout == 0)
                timeout = 60; //default timeout of 1 mins

            HttpPostReply response = Utility.HttpPost(post_url, postdata, timeout);

            if (debug)
            {
                reply.senddata = response.senddata;
                reply.recvdata = response.recvdata;
            }

            if (response.response.Trim().ToUpper() != "SUCCESS")
            {
                //comms error processing server response
                reply.response = response.response;
                reply.responsecode = response.responsecode;
                reply.description = response.description;
                reply.responseurl = response.responseurl;
                return reply;
            }

            //parse response data
            String xmlinput = response.recvdata;
            reply.response = Utility.XMLExtract(xmlinput, "response");
            reply.responsecode = Utility.XMLExtract(xmlinput, "responsecode");
            reply.description = Utility.XMLExtract(xmlinput, "description");
            reply.responseurl = Utility.XMLExtract(xmlinput, "responseurl");
            reply.datablock = Utility.XMLExtract(xmlinput, "datablock");

            return reply;
        }

        //Download the signature created after a attempting a transaciton.  Returned as System.Drawing.Image object
        public GetSignatureImageReply GetSignatureImage(GetSignatureImageRequest request, int timeout = 60)
        {
            // Unlike the XML endpoints, this posts to an ashx handler through HttpPostImage and
            // has no SUCCESS check. The status fields are copied as given, so callers must inspect
            // response before using image.
            GetSignatureImageReply reply = new GetSignatureImageReply();

            String post_url = statsURL + "/wswebservices/GetSignatureImage.ashx";
            String postdata = request.Serialize();

            if (timeout == 0)
                timeout = 60; //default timeout of 1 mins

            HttpPostReplyImage response = Utility.HttpPostImage(post_url, postdata, timeout);

            if (debug)
            {
                reply.senddata = response.senddata;
                reply.recvdata = response.recvdata;
            }

            reply.response = response.response;
            // responsecode is converted with ToString here, whereas the XML methods receive it
            // already as a string.
            reply.responsecode = response.responsecode.ToString();
            reply.description = response.description;
            reply.responseurl = response.responseurl;

            // A null image means no image came back, and the status fields above tell why.
            reply.image = response.datablock;

            return reply;
        }

        //Get the receipt text
        public GetReceiptReply GetReceipt(GetReceiptRequest request, int timeout = 60)
        {
            // Uses transURL rather than statsURL, together with the text transport. Like
            // GetSignatureImage it has no SUCCESS check, so receipttext is whatever datablock
            // holds even on failure.
            GetReceiptReply reply = new GetReceiptReply();

            String post_url = transURL + "/wswebservices/getreceipt.asp";
            String postdata = request.Serialize();

            if (timeout == 0)
                timeout = 60; //default timeout of 1 mins

            HttpPostReplyText response = Utility.HttpPostText(post_url, postdata, timeout);

            if (debug)
            {
                reply.senddata = response.senddata;
                reply.recvdata = response.recvdata;
            }

            reply.response = response.response;
            reply.responsecode = response.responsecode.ToString();
            reply.description = response.description;
            reply.responseurl = response.responseurl;
            reply.receipttext = response.datablock;

            return reply;
        }

        //Send the receipt
        public SendReceiptReply SendReceipt(SendReceiptRequest request, int timeout = 60)
        {
            // Uses transURL with the XML transport and the same SUCCESS check as the download
            // methods.
            SendReceiptReply reply = new SendReceiptReply();

            String post_url = transURL + "/wswebservices/sendreceipt.asp";
            String postdata = request.Serialize();

            if (timeout == 0)
                timeout = 60; //default timeout of 1 mins

            HttpPostReply response = Utility.HttpPost(post_url, postdata, timeout);

            if (debug)
            {
                reply.senddata = response.senddata;
                reply.recvdata = response.recvdata;
            }

            // After a transport failure, the three channel result fields keep Clear's null.
            if (response.response.Trim().ToUpper() != "SUCCESS")
            {
                //comms error processing server response
                reply.response = response.response;
                reply.responsecode = response.responsecode;
                reply.description = response.description;
                reply.responseurl = response.responseurl;
                return reply;
            }

            //parse response data
            String xmlinput = response.recvdata;
            reply.response = Utility.XMLExtract(xmlinput, "response");
            reply.responsecode = Utility.XMLExtract(xmlinput, "responsecode");
            reply.description = Utility.XMLExtract(xmlinput, "description");
            reply.responseurl = Utility.XMLExtract(xmlinput, "responseurl");
            // Each channel block is extracted whole first, so the status and info reads below
            // search only inside it. This keeps the three channels' identical inner tag names
            // apart.
            String email_result = Utility.XMLExtract(xmlinput, "email_result");
            String cc_result = Utility.XMLExtract(xmlinput, "cc_result");
            String sms_result = Utility.XMLExtract(xmlinput, "sms_result");

            // All three result objects are created on this path even for a channel that was not
            // requested, so a non-null result does not mean a message was sent.
            reply.email_result = new SendReceiptResult();
            reply.email_result.status = Utility.XMLExtract(email_result, "status");
            reply.email_result.info = Utility.XMLExtract(email_result, "info");

            reply.cc_result = new SendReceiptResult();
            reply.cc_result.status = Utility.XMLExtract(cc_result, "status");
            reply.cc_result.info = Utility.XMLExtract(cc_result, "info");

            reply.sms_result = new SendReceiptResult();
            reply.sms_result.status = Utility.XMLExtract(sms_result, "status");
            reply.sms_result.info = Utility.XMLExtract(sms_result, "info");

            return reply;
        }

        #endregion
    }
}
