using System;
using System.Linq;

namespace PlusCommon
{
    /// <summary>Builds web addresses.</summary>
    public class cURL
    {
        /// <summary>The address with one "/" at its end, so relative paths can be appended.</summary>
        public static string MakeProper(string sURL)
        {
            if (string.IsNullOrWhiteSpace(sURL)) return sURL;
            sURL = sURL.Trim();
            return sURL.EndsWith("/") ? sURL : sURL + "/";
        }

        /// <summary>The host and path with the scheme in front: https:// when bSecure, else http://.</summary>
        public static string MakePrefix(string sHostPath, bool bSecure)
        {
            return (bSecure ? "https://" : "http://") + sHostPath;
        }

        /// <summary>A page with its query, e.g. Make("a.aspx", "x=1", "y=2") gives "a.aspx?x=1&amp;y=2".</summary>
        public static string Make(string sPage, params string[] aParams)
        {
            var aParts = (aParams ?? new string[0]).Where(x => !string.IsNullOrEmpty(x)).ToArray();
            return aParts.Length == 0 ? sPage : sPage + "?" + string.Join("&", aParts);
        }

        /// <summary>The two parts joined by one "/".</summary>
        public static string Combine(string sBase, string sPath)
        {
            if (string.IsNullOrEmpty(sBase)) return sPath;
            if (string.IsNullOrEmpty(sPath)) return sBase;
            return sBase.TrimEnd('/') + "/" + sPath.TrimStart('/');
        }

        /// <summary>The last part of an address path, e.g. "/site/print.aspx" gives "print.aspx".</summary>
        public static string GetFileName(string sURLPath)
        {
            if (sURLPath == null) return null;
            string sPath = sURLPath.Split('?')[0];
            return sPath.Substring(sPath.LastIndexOf('/') + 1);
        }
    }
}
