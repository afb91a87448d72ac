/*
 * Serializable system message with ID, text, subject and sender ID and name.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cSystemMessageListDR
    {
        public int SystemMessageID { get; set; }
        public string SystemMessage { get; set; }
        public string Subject { get; set; }
        public int FromWebUserID { get; set; }
        public string FromName { get; set; }

        /// <summary>
        /// Declared because adding the two-argument constructor drops the implicit parameterless
        /// one.
        /// </summary>
        public cSystemMessageListDR() { }

        /// <summary>
        /// Sets only ID and text; Subject and FromName stay null, FromWebUserID 0.
        /// </summary>
        public cSystemMessageListDR(int iSystemMessageID, string sSystemMessage)
        {
            SystemMessageID = iSystemMessageID;
            SystemMessage = sSystemMessage;
        }
    }
}
