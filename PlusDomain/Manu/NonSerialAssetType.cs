namespace PlusDomain.Manu
{
	public partial class NonSerialAssetType: NonSerialAssetTypeDO
	{
	}
}
