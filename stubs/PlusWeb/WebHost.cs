// Stand-in for IIS and the absent web site (LogonController, ForgotPasswordController): the smallest ASP.NET host
// that gives 037's helpers a request and a session. Mono's ASP.NET runtime runs this folder as the site (web.config,
// bin/); requests come from an HttpListener on 127.0.0.1 or straight from a caller through Bridge.Process, with the
// session cookie kept like a browser's.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using System.Web;
using System.Web.Hosting;

namespace PlusWeb
{
    /// <summary>Lives in the site's ASP.NET domain; runs one request through HttpRuntime.</summary>
    public class Bridge : MarshalByRefObject
    {
        public override object InitializeLifetimeService() { return null; }

        /// <summary>The port the site is reached on (the request's SERVER_PORT).</summary>
        public int Port = 80;

        /// <summary>Makes the ASP.NET domain for the site folder (web.config, bin/ holding this assembly).</summary>
        public static Bridge Create(string sSiteDir)
        {
            var oBridge = (Bridge)ApplicationHost.CreateApplicationHost(typeof(Bridge), "/", Path.GetFullPath(sSiteDir).TrimEnd('/') + "/");
            oBridge.MakeMailFolder();
            return oBridge;
        }

        /// <summary>Makes the pickup folder web.config sends mail to (SmtpClient does not make it).</summary>
        public void MakeMailFolder()
        {
            var oSmtp = System.Configuration.ConfigurationManager.GetSection("system.net/mailSettings/smtp") as System.Net.Configuration.SmtpSection;
            string sDir = oSmtp?.SpecifiedPickupDirectory?.PickupDirectoryLocation;
            if (!string.IsNullOrEmpty(sDir)) Directory.CreateDirectory(sDir);
        }

        /// <summary>Runs "page?query" with the given Cookie header; gives the body, the status and any Set-Cookie.</summary>
        public string Process(string sPage, string sQuery, string sCookie, out int iStatus, out string sSetCookie)
        {
            var oReq = new Request(sPage, sQuery ?? "", sCookie, Port);
            HttpRuntime.ProcessRequest(oReq);
            oReq.Done.WaitOne();
            iStatus = oReq.Status;
            sSetCookie = oReq.SetCookie;
            return oReq.Body.ToString();
        }

        private class Request : SimpleWorkerRequest
        {
            private readonly string m_sCookie;
            private readonly int m_iPort;
            public string SetCookie;
            public int Status = 200;
            public readonly StringBuilder Body = new StringBuilder();
            public readonly ManualResetEvent Done = new ManualResetEvent(false);

            public Request(string sPage, string sQuery, string sCookie, int iPort) : base(sPage, sQuery, new StringWriter()) { m_sCookie = sCookie; m_iPort = iPort; }
            public override int GetLocalPort() { return m_iPort; }
            public override string GetKnownRequestHeader(int i) { return i == HeaderCookie ? m_sCookie : base.GetKnownRequestHeader(i); }
            public override string GetRemoteAddress() { return "127.0.0.1"; }
            public override void SendStatus(int iStatus, string sDescription) { Status = iStatus; }
            public override void SendKnownResponseHeader(int i, string s) { if (i == HeaderSetCookie) SetCookie = s; }
            public override void SendUnknownResponseHeader(string sName, string s) { if (string.Equals(sName, "Set-Cookie", StringComparison.OrdinalIgnoreCase)) SetCookie = s; }
            public override void SendResponseFromMemory(byte[] a, int n) { Body.Append(Encoding.UTF8.GetString(a, 0, n)); }
            public override void EndOfRequest() { base.EndOfRequest(); Done.Set(); }
        }
    }

    /// <summary>A browser-like caller of the site: keeps the session cookie between requests.</summary>
    public class Browser
    {
        private readonly Bridge m_oBridge;
        private string m_sCookie;

        public Browser(Bridge oBridge) { m_oBridge = oBridge; }

        public string Get(string sPage, string sQuery = "")
        {
            string s = m_oBridge.Process(sPage, sQuery, m_sCookie, out int iStatus, out string sSetCookie);
            if (sSetCookie != null) m_sCookie = sSetCookie.Split(';')[0];
            return s;
        }
    }

    public static class Program
    {
        /// <summary>Serves the site on http://127.0.0.1:port/ (default 8095): mono bin/PlusWeb.exe [port]</summary>
        public static void Main(string[] aArgs)
        {
            string sSite = Path.GetDirectoryName(Path.GetDirectoryName(typeof(Program).Assembly.Location));
            int iPort = aArgs.Length > 0 ? int.Parse(aArgs[0]) : 8095;
            Bridge oBridge = Bridge.Create(sSite);
            oBridge.Port = iPort;
            var oListener = new HttpListener();
            oListener.Prefixes.Add("http://127.0.0.1:" + iPort + "/");
            oListener.Start();
            Console.WriteLine("PlusWeb on " + string.Join(" ", oListener.Prefixes));
            while (true)
            {
                HttpListenerContext c = oListener.GetContext();
                string sBody, sSetCookie;
                int iStatus;
                try { sBody = oBridge.Process(c.Request.Url.AbsolutePath.TrimStart('/'), c.Request.Url.Query.TrimStart('?'), c.Request.Headers["Cookie"], out iStatus, out sSetCookie); }
                catch (AppDomainUnloadedException)
                {
                    // ASP.NET restarts the site when its files change: a new domain, as IIS would start
                    oBridge = Bridge.Create(sSite);
                    oBridge.Port = iPort;
                    sBody = oBridge.Process(c.Request.Url.AbsolutePath.TrimStart('/'), c.Request.Url.Query.TrimStart('?'), c.Request.Headers["Cookie"], out iStatus, out sSetCookie);
                }
                c.Response.StatusCode = iStatus;
                if (sSetCookie != null) c.Response.Headers.Add("Set-Cookie", sSetCookie);
                byte[] a = Encoding.UTF8.GetBytes(sBody);
                c.Response.OutputStream.Write(a, 0, a.Length);
                c.Response.Close();
            }
        }
    }
}
