/*
 * Pairs a destination number with message text, both plain strings that nothing here checks.
 */
using System;

namespace PlusDataTransfer
{
    [Serializable]
    public class cTwilioText
    {
        public string ToNumber { get; set; }
        public string TextMessage { get; set; }
    }
}
