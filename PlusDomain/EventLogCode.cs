/*
 * Per-language description of an event log code, where the code ID and the language ID together
 * pick one text.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class EventLogCodeDO
    {
        public int EventLogCodeID { get; set; }
        public int LanguageID { get; set; }
        public string Description { get; set; }
    }

    public class EventLogCode : EventLogCodeDO
    {
    }
}
