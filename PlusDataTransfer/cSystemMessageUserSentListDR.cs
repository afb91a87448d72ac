/*
 * Holds one sent system message with its recipient, recipient's full name and viewed flag, and can
 * be built empty or filled in one call.
 */
namespace PlusDataTransfer
{
    public class cSystemMessageUserSentListDR
    {
        public int SystemMessageID { get; set; }
        public string SystemMessage { get; set; }
        public long RecipientID { get; set; }
        public bool Viewed { get; set; }
        public string ToFullName { get; set; }

        /// <summary>
        /// Leaves every property at its default, for callers that fill them through the setters.
        /// </summary>
        public cSystemMessageUserSentListDR() { }
        /// <summary>
        /// Copies each argument into its matching property.
        /// </summary>
        public cSystemMessageUserSentListDR(int iSystemMessageID, string sSystemMessage, long iRecipientID,
            bool bViewed, string sToFullName)
        {
            SystemMessageID = iSystemMessageID;
            SystemMessage = sSystemMessage;
            RecipientID = iRecipientID;
            Viewed = bViewed;
            ToFullName = sToFullName;
        }

    }
}
