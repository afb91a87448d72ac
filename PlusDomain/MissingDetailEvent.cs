namespace PlusDomain
{
	public partial class MissingDetailEvent: MissingDetailEventDO
	{
	}
}
