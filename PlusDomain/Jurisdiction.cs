using System;

namespace PlusDomain
{
    [Serializable]
    public class JurisdictionDO
    {
        public int JurisdictionID { get; set; }
        public int WarningDays { get; set; }
        public int PasswordExpireDays { get; set; }
        public string Name { get; set; }
        public bool CameraRequired { get; set; }
        public bool UseRelays { get; set; }
        /// <summary>Readings below this BrAC are shown as zero in the reports.</summary>
        public decimal BrACFilterLevel { get; set; }
        /// <summary>A new vehicle's engine-run detection and voltage thresholds.</summary>
        public int Engine_Run { get; set; }
        public decimal VoltRunLevel { get; set; }
        public decimal VoltRunRise { get; set; }
    }

    public class Jurisdiction : JurisdictionDO
    {
    }
}
