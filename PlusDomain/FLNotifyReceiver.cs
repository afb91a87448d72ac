/*
 * Adds a virtual FLNotifyType reference to the FLNotifyReceiverDO fields.
 */
namespace PlusDomain
{
    public partial class FLNotifyReceiver : FLNotifyReceiverDO
    {
        public virtual FLNotifyType FLNotifyType { get; set; }
    }
}
