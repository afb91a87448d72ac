/*
 * Sends UTF-8 form-urlencoded POST requests and wraps each answer as raw text, an image or text.
 * The string helpers build the body: required and defaulted make name=value pairs, and puts an
 * ampersand in front of each non-empty pair, and parameters strips the leading ampersands from the
 * joined result. All three HttpPost methods share the private Post, which returns the answer's
 * bytes, or null along with the error text. Each method then sets response to SUCCESS or ERROR,
 * and XMLExtract can read single tags out of the received text.
 */
using System;
using System.Drawing;
using System.IO;
using System.Net;
using System.Text;

namespace TaldeTo
{
    /// <summary>Result of a form post: SUCCESS when the server answered, else the transport error.</summary>
    public class HttpPostReply
    {
        public string response = "";
        /// <summary>
        /// Holds the status code as text; it is "0" when no HTTP response arrived.
        /// </summary>
        public string responsecode = "";
        public string description = "";
        public string responseurl = "";
        public string senddata = "";
        public string recvdata = "";
    }

    /// <summary>Result of a form post whose answer is an image.</summary>
    public class HttpPostReplyImage
    {
        public string response = "";
        /// <summary>
        /// Zero when no HTTP response came back, as with a timeout or a malformed URL.
        /// </summary>
        public int responsecode;
        public string description = "";
        public string responseurl = "";
        public string senddata = "";
        public string recvdata = "";
        public Image datablock;
    }

    /// <summary>Result of a form post whose answer is plain text.</summary>
    public class HttpPostReplyText
    {
        public string response = "";
        public int responsecode;
        public string description = "";
        public string responseurl = "";
        public string senddata = "";
        public string recvdata = "";
        public string datablock = "";
    }

    /// <summary>Builds the form-urlencoded requests, posts them and reads the XML replies.</summary>
    public static class Utility
    {
        public static string required(string name, string value)
        {
            return name + "=" + value;
        }

        /// <summary>The field with its value, else with the default; nothing when both are empty.</summary>
        public static string defaulted(string name, string value, string def)
        {
            // An empty value falls back to def, so defaulted("a", "", "5") gives "a=5", while
            // defaulted("a", null, "") gives an empty string.
            string v = string.IsNullOrEmpty(value) ? def : value;
            return string.IsNullOrEmpty(v) ? "" : name + "=" + v;
        }

        public static string and(string field)
        {
            // Empty fields add nothing, so skipped optional fields leave no stray ampersand in the
            // body.
            return string.IsNullOrEmpty(field) ? "" : "&" + field;
        }

        public static string parameters(string body)
        {
            // Removes every leading ampersand, so "&a=1&b=2" becomes "a=1&b=2".
            return body.TrimStart('&');
        }

        public static string yesno(string value)
        {
            string v = (value ?? "").Trim().ToUpper();
            // Case and surrounding spaces are ignored; null and any text other than YES, Y, TRUE
            // or 1 map to "No".
            return v == "YES" || v == "Y" || v == "TRUE" || v == "1" ? "Yes" : "No";
        }

        public static string UrlEncode(string value)
        {
            // Null becomes an empty string; reserved characters such as & and = are
            // percent-encoded.
            return Uri.EscapeDataString(value ?? "");
        }

        /// <summary>The text between &lt;tag&gt; and &lt;/tag&gt;; empty when the tag is absent.</summary>
        public static string XMLExtract(string xml, string tag)
        {
            if (string.IsNullOrEmpty(xml)) return "";
            // Only a bare opening tag matches, so a tag carrying attributes is not found; the
            // first occurrence wins.
            int start = xml.IndexOf("<" + tag + ">", StringComparison.OrdinalIgnoreCase);
            if (start < 0) return "";
            // Skips the tag name plus its two angle brackets, so for "code" start moves 6
            // characters past the match.
            start += tag.Length + 2;
            int end = xml.IndexOf("</" + tag + ">", start, StringComparison.OrdinalIgnoreCase);
            return end < 0 ? "" : xml.Substring(start, end - start);
        }

        public static HttpPostReply HttpPost(string url, string data, int timeout)
        {
            HttpPostReply reply = new HttpPostReply { senddata = data, responseurl = url };
            byte[] body = Post(url, data, timeout, out int code, out string error);
            reply.responsecode = code.ToString();
            // A null body means Post failed, and description takes the exception message.
            if (body == null) { reply.response = "ERROR"; reply.description = error; return reply; }
            reply.response = "SUCCESS";
            reply.recvdata = Encoding.UTF8.GetString(body);
            return reply;
        }

        public static HttpPostReplyImage HttpPostImage(string url, string data, int timeout)
        {
            HttpPostReplyImage reply = new HttpPostReplyImage { senddata = data, responseurl = url };
            byte[] body = Post(url, data, timeout, out reply.responsecode, out string error);
            if (body == null) { reply.response = "ERROR"; reply.description = error; return reply; }
            try
            {
                // The stream is left undisposed because GDI+ needs it open for as long as the
                // image is used.
                reply.datablock = Image.FromStream(new MemoryStream(body));
                reply.response = "SUCCESS";
            }
            catch (ArgumentException)
            {
                // not an image: the server's answer is its error text
                reply.response = "ERROR";
                reply.description = Encoding.UTF8.GetString(body);
            }
            return reply;
        }

        public static HttpPostReplyText HttpPostText(string url, string data, int timeout)
        {
            HttpPostReplyText reply = new HttpPostReplyText { senddata = data, responseurl = url };
            byte[] body = Post(url, data, timeout, out reply.responsecode, out string error);
            if (body == null) { reply.response = "ERROR"; reply.description = error; return reply; }
            reply.response = "SUCCESS";
            // Both fields get the same decoded text.
            reply.datablock = reply.recvdata = Encoding.UTF8.GetString(body);
            return reply;
        }

        /// <summary>Posts the form; the answer's bytes, or null with the HTTP code and error text.</summary>
        private static byte[] Post(string url, string data, int timeout, out int code, out string error)
        {
            code = 0;
            error = "";
            try
            {
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
                request.Method = "POST";
                request.ContentType = "application/x-www-form-urlencoded";
                // timeout is given in seconds, so 30 becomes 30000 milliseconds.
                request.Timeout = timeout * 1000;
                byte[] send = Encoding.UTF8.GetBytes(data);
                using (Stream s = request.GetRequestStream())
                    s.Write(send, 0, send.Length);
                using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
                using (MemoryStream m = new MemoryStream())
                {
                    // Only a success status reaches here, because HttpWebRequest throws
                    // WebException for error statuses, which is handled below.
                    code = (int)response.StatusCode;
                    response.GetResponseStream().CopyTo(m);
                    return m.ToArray();
                }
            }
            catch (WebException ex)
            {
                // An error status such as 404 still records its code, while timeouts and
                // connection failures carry no response and leave code at 0.
                if (ex.Response is HttpWebResponse r) code = (int)r.StatusCode;
                error = ex.Message;
                return null;
            }
            catch (UriFormatException ex)
            {
                // A malformed URL also becomes an error result; other exception types are not
                // caught here and propagate to the caller.
                error = ex.Message;
                return null;
            }
        }
    }
}
