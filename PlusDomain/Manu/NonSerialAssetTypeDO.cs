/*
 * Flat record describing a kind of non-serialised asset, with its asset prefix and nullable flags
 * for required serial and description entry and for sample head and relay.
 */
using System;

namespace PlusDomain.Manu
{
	[Serializable]
	public partial class NonSerialAssetTypeDO
	{
		public int NonSerialAssetTypeID { get; set; }
		public string Description { get; set; }
		public int? Language { get; set; }
		public bool? SerialRequired { get; set; }
		public string AssetPrefix { get; set; }
		public bool? DescriptionRequired { get; set; }
		public bool? IsSampleHead { get; set; }
		public bool? IsRelay { get; set; }
	}
}
