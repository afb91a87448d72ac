/*
 * Serializable web service type: an id, a name, a region id and a description.
 */
namespace PlusDomain
{
    using System;

    [Serializable]
    public partial class WebServiceTypeDO
    {
        public int WSTypeID { get; set; }
        public string WSName { get; set; }
        public int RegionID { get; set; }
        public string WSDescription { get; set; }
    }
}
