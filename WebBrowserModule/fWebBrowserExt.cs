/*
 * Links the browser's COM events to managed events. When the control creates its event sink, a
 * private BrowserEvents object is hooked to the browser's DWebBrowserEvents2 connection point. Its
 * NavigateError and NewWindow3 callbacks pass through RaiseNavigateError and RaiseNewWindow, which
 * fire the managed events and hand the handlers' Cancel back to the browser. The connection lives
 * from CreateSink to DetachSink. Separately, OnNavigating cancels every navigation while Bstop is
 * true.
 */
using System;
using System.ComponentModel;
using System.Net;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace WebBrowserModule
{
    /// <summary>
    /// A WebBrowser that also reports what the managed control leaves out: navigation errors with their status code,
    /// new-window requests with the URL asked for (both from the browser's DWebBrowserEvents2), and navigations it
    /// cancels while Bstop is set (the host sets it while Backspace is down, so Backspace does not page back).
    /// </summary>
    public class fWebBrowserExt : WebBrowser
    {
        /// <summary>
        /// The connection between BrowserEvents and the browser's event interface. It is null while
        /// no sink is attached, so DetachSink works even when CreateSink connected nothing.
        /// </summary>
        private AxHost.ConnectionPointCookie m_oCookie;

        public bool Bstop { get; set; }

        public event EventHandler<WebBrowserNavigateErrorEventArgs> NavigateError;
        public event EventHandler<WebBrowserNewWindowExtendedEventArgs> NewWindowExtended;
        public event EventHandler NavigationCancelled;

        protected override void CreateSink()
        {
            base.CreateSink();
            // With no ActiveX instance nothing is connected, and NavigateError and
            // NewWindowExtended never fire.
            if (ActiveXInstance != null)
                m_oCookie = new AxHost.ConnectionPointCookie(ActiveXInstance, new BrowserEvents(this), typeof(DWebBrowserEvents2));
        }

        protected override void DetachSink()
        {
            // The cookie is disconnected and cleared before the base sink goes, so a detached
            // control keeps no link to BrowserEvents.
            if (m_oCookie != null)
                m_oCookie.Disconnect();
            m_oCookie = null;
            base.DetachSink();
        }

        protected override void OnNavigating(WebBrowserNavigatingEventArgs e)
        {
            // The base call runs the Navigating handlers first. While Bstop is set, Cancel is then
            // forced true whatever they chose, and NavigationCancelled follows.
            base.OnNavigating(e);
            if (Bstop)
            {
                e.Cancel = true;
                NavigationCancelled?.Invoke(this, EventArgs.Empty);
            }
        }

        internal bool RaiseNewWindow(string sUrl, string sUrlContext)
        {
            var e = new WebBrowserNewWindowExtendedEventArgs(sUrl, sUrlContext);
            // All handlers share one args object, so the last one to set Cancel decides. With no
            // handler, false is returned and the browser opens the window.
            NewWindowExtended?.Invoke(this, e);
            return e.Cancel;
        }

        internal bool RaiseNavigateError(string sUrl, string sFrame, int iStatusCode)
        {
            var e = new WebBrowserNavigateErrorEventArgs(sUrl, sFrame, iStatusCode);
            NavigateError?.Invoke(this, e);
            return e.Cancel;
        }

        /// <summary>
        /// The GUID and the DispIds must match the browser's event interface exactly, or the
        /// callbacks are never delivered. NewWindow3's parameters follow the browser's dispatch
        /// order, with the URL last.
        /// </summary>
        [ComImport, Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
        private interface DWebBrowserEvents2
        {
            [DispId(271)]
            void NavigateError([MarshalAs(UnmanagedType.IDispatch)] object pDisp, [In] ref object URL, [In] ref object Frame, [In] ref object StatusCode, [In, Out] ref bool Cancel);

            [DispId(273)]
            void NewWindow3([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ppDisp, [In, Out] ref bool Cancel, uint dwFlags, [MarshalAs(UnmanagedType.BStr)] string bstrUrlContext, [MarshalAs(UnmanagedType.BStr)] string bstrUrl);
        }

        [ClassInterface(ClassInterfaceType.None)]
        private class BrowserEvents : StandardOleMarshalObject, DWebBrowserEvents2
        {
            private readonly fWebBrowserExt m_oBrowser;

            public BrowserEvents(fWebBrowserExt oBrowser)
            {
                m_oBrowser = oBrowser;
            }

            public void NavigateError(object pDisp, ref object URL, ref object Frame, ref object StatusCode, ref bool Cancel)
            {
                // Convert.ToString gives an empty string for a null URL or frame, and
                // Convert.ToInt32 gives 0 for a null status.
                Cancel = m_oBrowser.RaiseNavigateError(Convert.ToString(URL), Convert.ToString(Frame), Convert.ToInt32(StatusCode));
            }

            public void NewWindow3(ref object ppDisp, ref bool Cancel, uint dwFlags, string bstrUrlContext, string bstrUrl)
            {
                // The browser passes the context before the URL; RaiseNewWindow takes them as
                // (url, context).
                Cancel = m_oBrowser.RaiseNewWindow(bstrUrl, bstrUrlContext);
            }
        }
    }

    public class WebBrowserNewWindowExtendedEventArgs : CancelEventArgs
    {
        public WebBrowserNewWindowExtendedEventArgs(string sUrl, string sUrlContext)
        {
            Url = sUrl;
            UrlContext = sUrlContext;
        }

        public string Url { get; }
        public string UrlContext { get; }
    }

    public class WebBrowserNavigateErrorEventArgs : CancelEventArgs
    {
        public WebBrowserNavigateErrorEventArgs(string sUrl, string sFrame, int iStatusCode)
        {
            Url = sUrl;
            Frame = sFrame;
            StatusCode = iStatusCode;
        }

        public string Url { get; }
        public string Frame { get; }
        public int StatusCode { get; }

        /// <summary>The status as text: an HTTP status with its name ("404 NotFound"), else the error code in hex.</summary>
        public string GetStatusCodeStr()
        {
            // 404 gives "404 NotFound". An in-range code with no enum name, such as 499, prints
            // its number twice ("499 499"). Anything else prints as eight hex digits, so -1 gives
            // "0xFFFFFFFF".
            if (StatusCode >= 100 && StatusCode < 600)
                return StatusCode + " " + (HttpStatusCode)StatusCode;
            return "0x" + StatusCode.ToString("X8");
        }
    }
}
