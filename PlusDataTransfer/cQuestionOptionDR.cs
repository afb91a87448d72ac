/*
 * Serializable option of a question: shown text, stored value, display position and a default
 * flag.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cQuestionOptionDR
    {
        public int QuestionOptionID { get; set; }
        public string DisplayText { get; set; }
        public string Value { get; set; }
        public int DisplayOrderPosition { get; set; }
        public bool IsDefault { get; set; }
    }
}
