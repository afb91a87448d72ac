/*
 * Wraps the ASP.NET session of the current request in static get and set helpers, and adds
 * utilities that read the current or a supplied HttpContext. Every session access goes through the
 * private Session property, so these members throw when called outside a request. Values are
 * stored by string key, or by the simple type name in the parameterless overloads. The integer
 * readers turn the stored value into a string and parse it, falling back to a caller default. The
 * remaining methods build an error text, find the web application's assembly, read the client IP
 * and build the base URL.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Web;
using System.Web.SessionState;
using PlusCommon;


namespace PlusWebCommon
{
    public class cSessionHelper
    {
        /// <summary>
        /// Throws ApplicationException when there is no current HttpContext, so every session
        /// helper below fails outside a request instead of returning a default.
        /// </summary>
        private static HttpSessionState Session
        {
            get
            {
                if (HttpContext.Current == null)
                    throw new System.ApplicationException("No Http Context, No Session to Get!");
                return HttpContext.Current.Session;
            }
        }

        public static void ClearAll()
        {
            Session.Clear();
        }

        public static void ClearKey(string key)
        {
            // Clearing writes null rather than removing the entry, which is enough because HasKey
            // treats a null value as absent.
            Session[key] = null;
        }

        public static bool HasKey(string key)
        {
            // A key counts as present only when its value is non-null, so a key that was set to
            // null reads as missing.
            return Session[key] != null;
        }

        public static T Get<T>(string key)
        {
            // A missing key gives default(T): null for reference types, 0 or false for value
            // types. The cast unboxes, so the stored type must match T exactly; an int stored
            // under the key and read as long throws InvalidCastException.
            if (HasKey(key))
                return (T)Session[key];
            else
                return default(T);
        }

        public static T Get<T>()
        {
            // The key is the simple type name, so Get<cJurisdictionInfo>() reads the slot written
            // by Set(someJurisdictionInfo).
            return Get<T>(typeof(T).Name);
        }

        protected static string GetString(string key)
        {
            // A missing key yields String.Empty, which fails the TryParse calls in GetInt32 and
            // GetInt64 and so returns their default.
            if (HasKey(key))
                return Session[key].ToString();
            else
                return String.Empty;
        }

        public static bool GetBool(string key)
        {
            return Get<bool>(key);
        }

        protected static object GetObject(string key)
        {
            if (HasKey(key))
                return Session[key];
            else
                return null;
        }

        public static int GetInt32(string key, int iDef = 0)
        {
            // The value round-trips through ToString, so both a stored int 42 and a stored string
            // "42" return 42. A missing key, a non-numeric text or a long above int range all
            // return iDef.
            string s = GetString(key);
            int z;

            if (int.TryParse(s, out z))
                return z;
            else
                return iDef;
        }

        public static long GetInt64(string key, long iDef = 0)
        {
            string s = GetString(key);
            long z;

            if (Int64.TryParse(s, out z))
                return z;
            else
                return iDef;
        }

        public static void Set<T>(string key, T value)
        {
            Session[key] = value;
        }

        public static void Set<T>(T value)
        {
            // Pairs with Get<T>(): the key is typeof(T).Name.
            Set<T>(typeof(T).Name, value);
        }

        protected static void SetString(string key, string value)
        {
            Set<string>(key, value);
        }

        public static string BuildExceptionMessage(Exception x)
        {
            // Only one level of InnerException is used; when one exists, the outer exception's
            // message and stack are not in the result.
            Exception logException = x;

            if (x.InnerException != null)
                logException = x.InnerException;

            string strErrorMsg = "";

            HttpContext ctx = HttpContext.Current;

            // Path and raw URL are added only inside a request, so the method also works from code
            // with no HttpContext.
            if (ctx != null)
            {
                strErrorMsg += Environment.NewLine + "Error in Path :" + ctx.Request.Path;
                strErrorMsg += Environment.NewLine + "Raw Url :" + ctx.Request.RawUrl;
            }
            strErrorMsg += Environment.NewLine + "Message :" + logException.Message;
            strErrorMsg += Environment.NewLine + "Source :" + logException.Source;
            strErrorMsg += Environment.NewLine + "Stack Trace :" + logException.StackTrace;
            strErrorMsg += Environment.NewLine + "TargetSite :" + logException.TargetSite;
            return strErrorMsg;
        }

        /// <summary>
        /// https://stackoverflow.com/questions/6719231/get-dll-assembly-version-for-web-application-c-sharp
        /// 
        /// Gets the web application assembly.
        /// </summary>
        /// <param name="hc">The context for HTTP request.</param>
        /// <returns>The Web Application assembly.</returns>
        public static Assembly GetWebApplicationAssembly(HttpContext hc)
        {
            // A null argument falls back to HttpContext.Current; when both are null, the result is
            // null.
            if (hc == null)
            {
                hc = System.Web.HttpContext.Current;

                if (hc == null)
                    return null;
            }

            object o = hc.ApplicationInstance;

            if (o == null)
                return null;

            Type type = o.GetType();

            // Walks up from the dynamically compiled types in the "ASP" namespace to the first
            // base type outside it, whose assembly is the web application's own.
            while (type != null && type != typeof(object) && type.Namespace == "ASP")
            {
                type = type.BaseType;
            }

            return type.Assembly;
        }


        public static string GetPublicIP(HttpContext hc)
        {
            if (hc == null)
            {
                hc = System.Web.HttpContext.Current;

                if (hc == null)
                    return null;
            }

            if (hc.Request == null)
                return null;

            // Prefers the X-Forwarded-For header, returned as-is (it can hold a comma-separated
            // chain), and uses REMOTE_ADDR only when the header is empty.
            string ip = hc.Request.ServerVariables["HTTP_X_FORWARDED_FOR"];

            if (String.IsNullOrEmpty(ip))
                ip = hc.Request.ServerVariables["REMOTE_ADDR"];

            return ip;
        }

        public static string GetBaseURLFromContext(HttpContext hc)
        {
            if (hc == null)
            {
                hc = System.Web.HttpContext.Current;

                if (hc == null)
                    return null;
            }

            if (hc.Request == null)
                return null;

            bool bSecure = hc.Request.IsSecureConnection;

            var sPort = hc.Request.ServerVariables["SERVER_PORT"];

            // The port is left out when it is the scheme default (80 for http, 443 for https) or
            // missing. For example, http on 8080 gives ":8080".
            if (sPort == null || 
                (bSecure == false && sPort == "80") || 
                (bSecure == true && sPort == "443"))
                sPort = "";
            else
                sPort = ":" + sPort;

            var sAppPath = hc.Request.ApplicationPath;

            // A root application path "/" adds nothing, so host plus port plus app path becomes
            // e.g. "server:8080/app" or just "server".
            if (sAppPath == @"/")
                sAppPath = "";

            // bSecure picks the scheme prefix built by cURL.MakePrefix, and the result is then
            // passed through cURL.MakeProper.
            string sBaseURL = PlusCommon.cURL.MakePrefix(hc.Request.ServerVariables["SERVER_NAME"] + sPort + sAppPath, bSecure);

            return PlusCommon.cURL.MakeProper(sBaseURL);  
        }

    }

}
