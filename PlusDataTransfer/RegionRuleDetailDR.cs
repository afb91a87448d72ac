/*
 * Serializable record of one region rule detail, holding its rule, region and region type ids. It
 * keeps a value and a default value twice, once as Value and DefaultValue and again as sValue and
 * sDefaultValue.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class RegionRuleDetailDR
    {
        public int RegionRuleDetailID { get; set; }
        public int RegionRuleID { get; set; }
        public int RegionID { get; set; }
        public int RegionTypeID { get; set; }
        public string Value { get; set; }
        public string DefaultValue { get; set; }
        public string sValue { get; set; }
        public string sDefaultValue { get; set; }
    }
}
