/*
 * Adds a virtual Client reference to the RandomTestTimeDO fields.
 */
namespace PlusDomain
{
    public partial class RandomTestTime : RandomTestTimeDO
    {
        public virtual Client Client { get; set; }
    }
}
