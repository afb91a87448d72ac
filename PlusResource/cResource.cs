using System.Resources;
using PlusCommon;

namespace PlusResource
{
    /// <summary>
    /// Texts of one language: GetTextC/GetTextW look the id's name up in that language's resources
    /// (lang_eng, lang_fr, lang_sp) and give the id's name where no text is held.
    /// </summary>
    public class cResource
    {
        private readonly ResourceManager m_oResources;

        /// <param name="sCountryIso3">USA or AUS; the first commit holds no texts per country.</param>
        public cResource(LanguageID eLanguage, string sCountryIso3)
        {
            switch (eLanguage)
            {
                case LanguageID.French: m_oResources = lang_fr.ResourceManager; break;
                case LanguageID.Spanish: m_oResources = lang_sp.ResourceManager; break;
                default: m_oResources = lang_eng.ResourceManager; break;
            }
        }

        public string GetTextC(ResTextClient eText)
        {
            return GetText(eText.ToString());
        }

        public string GetTextW(ResTextWeb eText)
        {
            return GetText(eText.ToString());
        }

        private string GetText(string sName)
        {
            return m_oResources.GetString(sName) ?? sName;
        }
    }
}
