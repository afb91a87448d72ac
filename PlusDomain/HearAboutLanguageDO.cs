using System;

namespace PlusDomain
{
    /// <summary>
    /// HearAboutLanguage Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class HearAboutLanguageDO
    {
        /// <summary>
        /// HearAboutID together with LanguageID picks one translation of a description.
        /// </summary>
        public int HearAboutID { get; set; }
        public int LanguageID { get; set; }
        public string Description { get; set; }
        /// <summary>
        /// OrderNum may be null, so sorting must allow for rows without it.
        /// </summary>
        public Nullable<int> OrderNum { get; set; }
    }

    /// <summary>
    /// HearAboutLanguage Domain Object, used for data entry.
    /// </summary>
    public class HearAboutLanguage : HearAboutLanguageDO
    {
        public virtual HearAbout HearAbout { get; set; }
        public virtual Language Language { get; set; }
    }
}
