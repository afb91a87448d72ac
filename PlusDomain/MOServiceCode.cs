namespace PlusDomain
{
    public partial class MOServiceCode : MOServiceCodeDO
    {
    }
}
