using System;
using System.Collections.Generic;
using System.Linq;

namespace PlusCommon
{
    /// <summary>One failed check: the field it concerns and the message shown for it.</summary>
    [Serializable]
    public class cValidationError
    {
        public string FieldName { get; set; }
        public string ErrorMessage { get; set; }

        public cValidationError()
        {
        }

        public cValidationError(string sFieldName, string sErrorMessage)
        {
            FieldName = sFieldName;
            ErrorMessage = sErrorMessage;
        }

        /// <summary>Adds the errors of oFrom to oTo.</summary>
        public static void JoinCollections(ICollection<cValidationError> oTo, IEnumerable<cValidationError> oFrom)
        {
            if (oFrom == null) return;
            foreach (cValidationError oError in oFrom)
                oTo.Add(oError);
        }

        /// <summary>The messages, one after the other, split by sSeparator.</summary>
        public static string ToStringCollection(IEnumerable<cValidationError> oErrors, string sSeparator = "\r\n")
        {
            if (oErrors == null) return "";
            return string.Join(sSeparator, oErrors.Select(x => x.ErrorMessage));
        }

        public override string ToString()
        {
            return ErrorMessage;
        }

        /// <summary>The field and its message.</summary>
        public string ToString2()
        {
            return FieldName + ": " + ErrorMessage;
        }
    }

    /// <summary>A validation error with a level and a second text (e.g. what the user can do about it).</summary>
    [Serializable]
    public class cValidationErrorMulti : cValidationError
    {
        public int ErrorLevel { get; set; }
        public string ErrorMessage2 { get; set; }

        public cValidationErrorMulti()
        {
        }

        public cValidationErrorMulti(string sFieldName, string sErrorMessage, int iErrorLevel, string sErrorMessage2)
            : base(sFieldName, sErrorMessage)
        {
            ErrorLevel = iErrorLevel;
            ErrorMessage2 = sErrorMessage2;
        }
    }
}
