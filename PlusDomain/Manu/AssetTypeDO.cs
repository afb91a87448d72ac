/*
 * Serializable fields of AssetType: a description, a prefix and several flags.
 */
namespace PlusDomain.Manu
{
    using System;
    
    [Serializable]
    public partial class AssetTypeDO
    {
        public int AssetTypeID { get; set; }
        public string Description { get; set; }
        /// <summary>
        /// This bool and the five that follow are independent of each other. Nothing here stops
        /// several of them being true at once.
        /// </summary>
        public bool SerialRequired { get; set; }
        public string AssetPrefix { get; set; }
        public bool DescriptionRequired { get; set; }
        public bool IsSampleHead { get; set; }
        public bool IsRelay { get; set; }
        public bool IsAssembly { get; set; }
        public bool TrackAssemblies { get; set; }
    }
}
