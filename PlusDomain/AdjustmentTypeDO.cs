using System;

namespace PlusDomain
{
    [Serializable]
    public class AdjustmentTypeDO
    {
        public int AdjustmentTypeID { get; set; }
        public string Description { get; set; }
        /// <summary>The sign (+1 or -1) an adjustment of this type counts with (cAdjustment.Factor).</summary>
        public int Factor { get; set; }
    }
}
