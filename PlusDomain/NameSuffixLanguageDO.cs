/*
 * Serializable text for a name suffix in one language, keyed by the suffix ID and the language ID.
 */
using System;

namespace PlusDomain
{
    [Serializable]
    public class NameSuffixLanguageDO
    {
        public int NameSuffixID { get; set; }
        public int LanguageID { get; set; }
        public string Description { get; set; }
    }
}
