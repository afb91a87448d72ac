/*
 * Serializable receiver entry: a name and an email tied to an FLNotifyTypeID.
 */
namespace PlusDomain
{
    [System.Serializable]
    public partial class FLNotifyReceiverDO
    {
        public int FLNotifyReceiverID { get; set; }
        public int FLNotifyTypeID { get; set; }
        public string Name { get; set; }
        public string Email { get; set; }
    }
}
