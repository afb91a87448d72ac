/*
 * Serializable record carrying only the mail install status key.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class MailInstallStatuDO
    {
        public int MailInstallStatusID { get; set; }
    }
}
