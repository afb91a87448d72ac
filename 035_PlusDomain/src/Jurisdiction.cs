using System;

namespace PlusDomain
{
    [Serializable]
    public class JurisdictionDO
    {
        public int JurisdictionID { get; set; }
        public int WarningDays { get; set; }
        public int PasswordExpireDays { get; set; }
    }

    public class Jurisdiction : JurisdictionDO
    {
    }
}
