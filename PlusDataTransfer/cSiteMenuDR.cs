using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cSiteMenuDR
    {
        public int SiteMenuID { get; set; }
        public int? ParentID { get; set; }
        public string Text { get; set; }
        public string NavigateURL { get; set; }
        public string LinkTarget { get; set; }
        public int OrderNum { get; set; }
        public int FunctionID { get; set; }
        public int GARNORENApplicationID { get; set; }

        /// <summary>
        /// An absolute NavigateURL is used as it stands; a relative one ("~/page" or "page") is put
        /// after sBaseURL.
        /// </summary>
        public string GetNavigationURL(string sBaseURL)
        {
            if (string.IsNullOrEmpty(NavigateURL) || Uri.IsWellFormedUriString(NavigateURL, UriKind.Absolute))
                return NavigateURL;
            return sBaseURL.TrimEnd('/') + "/" + NavigateURL.TrimStart('~', '/');
        }
    }
}
