/*
 * Adds a navigable Client to the client's warmup schedule.
 */
namespace PlusDomain
{
	public partial class WarmupTime: WarmupTimeDO
	{
        public virtual Client Client { get; set; }
	}
}
