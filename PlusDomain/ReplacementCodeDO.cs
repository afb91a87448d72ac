using System;

namespace PlusDomain
{
    /// <summary>
    /// ReplacementCode Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class ReplacementCodeDO
    {
        /// <summary>
        /// Property names kept as constants so string lookups stay in step with the properties
        /// below.
        /// </summary>
        public const string p_ReplacementCodeID = "ReplacementCodeID";
        public const string p_Description = "Description";
        public const string p_ReplacementType = "ReplacementType";

        /// <summary>
        /// Values expected in ReplacementType; the comparison against them is case-sensitive.
        /// </summary>
        public const string k_ReplaceMentType_DeInstall = "Deinstall";
        public const string k_ReplaceMentType_Replacement = "Replacement";

        public int ReplacementCodeID { get; set; }
        public string Description { get; set; }
        public string ReplacementType { get; set; }
    }

    /// <summary>
    /// ReplacementCode Domain Object, used for data entry.
    /// </summary>
    public class ReplacementCode : ReplacementCodeDO
    {
    }
}
