/*
 * Serializable fields of PasswordResetRequest.
 */
namespace PlusDomain
{
    using System;
    
    [Serializable]
    public partial class PasswordResetRequestDO
    {
        public int PWRequestID { get; set; }
        public int WebUserID { get; set; }
        public System.DateTime RequestDate { get; set; }
        /// <summary>
        /// A Guid is a struct, so it is never null, unlike UsedDate, which stays null until set.
        /// </summary>
        public System.Guid LinkId { get; set; }
        public bool Closed { get; set; }
        /// <summary>
        /// RequestIP and UpdateIP are plain strings, with no format check here.
        /// </summary>
        public string RequestIP { get; set; }
        public string UpdateIP { get; set; }
        public string RequestApplication { get; set; }
        public Nullable<System.DateTime> UsedDate { get; set; }
    }
}
