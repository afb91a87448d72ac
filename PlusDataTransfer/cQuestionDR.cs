/*
 * Serializable question with code, text, type, required flag, language and its option list.
 */
using System;
using System.Collections.Generic;

namespace PlusDataTransfer
{
    [Serializable]
    public class cQuestionDR
    {
        public int QuestionID { get; set; }
        public string QuestionCode { get; set; }
        public string DisplayText { get; set; }
        public int QuestionTypeID { get; set; }
        public bool Required { get; set; }
        public int LanguageID { get; set; }
        /// <summary>
        /// Not initialised, so it is null until a caller assigns a list.
        /// </summary>
        public List<cQuestionOptionDR> oQuestionOptions { get; set; }
    }
}
