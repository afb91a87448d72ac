using System;
using System.Security.Cryptography;
using System.Text;

namespace PlusWebCommon
{
    /// <summary>The signed-link parts the web site checks: a timestamp and the hash of user, timestamp and shared secret.</summary>
    public class OAuth
    {
        /// <summary>Seconds since 1970-01-01 UTC, as text.</summary>
        public string GenerateTimeStamp()
        {
            return Convert.ToInt64((DateTime.UtcNow - new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds).ToString();
        }

        /// <summary>The SHA-256 of the text (UTF-8) as lower-case hex.</summary>
        public static string GetHashString(string sText)
        {
            using (SHA256 oSha = SHA256.Create())
            {
                StringBuilder sb = new StringBuilder();
                foreach (byte b in oSha.ComputeHash(Encoding.UTF8.GetBytes(sText)))
                    sb.Append(b.ToString("x2"));
                return sb.ToString();
            }
        }
    }
}
