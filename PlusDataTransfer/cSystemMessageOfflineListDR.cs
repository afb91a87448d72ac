/*
 * Carries one system message for a recipient, with its text, viewed flag, type and sender, as
 * settable properties without logic.
 */
namespace PlusDataTransfer
{
    public class cSystemMessageOfflineListDR
    {
        #region cSystemMessageOfflineList data model
        /// <summary>
        /// These constants hold the RecipientID and SystemMessageID property names as strings.
        /// </summary>
        public const string p_RecipientID = "RecipientID";
        public const string p_SystemMessageID = "SystemMessageID";
        public long RecipientID { get; set; }
        public int SystemMessageID { get; set; }
        public string SystemMessage { get; set; }
        public bool Viewed { get; set; }
        public int SystemMessageTypeID { get; set; }
        public int FromWebUserID { get; set; }
        public string FromName { get; set; }

        #endregion
    }
}
