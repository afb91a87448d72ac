namespace PlusDomain.Manu
{
    public partial class AssetType : AssetTypeDO
    {
    }
}
