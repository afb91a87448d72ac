using System;

namespace PlusCommon
{
    /// <summary>Language ids as stored with clients and settings (2 is Spanish: the invoice report picks the ES layout for it).</summary>
    public enum LanguageID
    {
        English = 1,
        Spanish = 2,
        French = 3,
        German = 4,
        Russian = 5,
        en = English,
    }

    public static class cLanguage
    {
        /// <summary>The language of a saved setting, by number ("3") or name ("French"); English when it names none.</summary>
        public static LanguageID GetLanguageID(string sLanguage)
        {
            LanguageID eLanguage;
            if (Enum.TryParse((sLanguage ?? "").Trim(), true, out eLanguage) && Enum.IsDefined(typeof(LanguageID), eLanguage))
                return eLanguage;
            return LanguageID.English;
        }
    }
}
