/*
 * Holds one received system message with text, sender ID, sender's full name and viewed flag.
 */
namespace PlusDataTransfer
{
    public class cSystemMessageUserReceiveListDR
    {
        public int SystemMessageID { get; set; }
        public string SystemMessage { get; set; }
        public int AddBy { get; set; }
        public bool Viewed { get; set; }
        public string FromFullName { get; set; }
    }
}
