using System;

namespace PlusDomain
{
    [Serializable]
    public class AdjustmentTypeDO
    {
        public int AdjustmentTypeID { get; set; }
        public string Description { get; set; }
    }
}
