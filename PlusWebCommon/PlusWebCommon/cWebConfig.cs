using PlusCommon;
using PlusCommonSecure;

namespace PlusWebCommon
{
    /// <summary>The web site's settings: its config file's secure settings, read when made.</summary>
    public class cWebConfig : cConfigInfoSecure
    {
        public cWebConfig() : base(null, "ConfigMode", "PlusBaseDb", ConfigSource.ConfigurationManager)
        {
            LoadConfigInfoSecure();
        }

        /// <summary>The photo URL of a stored file path ("folder/file.jpg").</summary>
        public string GetPhotoURL(string sFilePath)
        {
            int i = sFilePath.Replace('\\', '/').LastIndexOf('/');
            return i < 0 ? GetPhotoURL("", sFilePath) : GetPhotoURL(sFilePath.Substring(0, i), sFilePath.Substring(i + 1));
        }
    }
}
