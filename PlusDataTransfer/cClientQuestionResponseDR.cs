/*
 * One client's response text to one question, with the time it was added.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cClientQuestionResponseDR
    {
        public int QuestionID { get; set; }
        public long ClientID { get; set; }
        public string Response { get; set; }
        public DateTime AddDT { get; set; }
    }
}
