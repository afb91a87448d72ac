using System;
using System.Configuration;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace PlusCommon
{
    /// <summary>Where cConfigInfo first looks for its settings.</summary>
    public enum ConfigSource
    {
        /// <summary>The given assembly's own config file (name.dll.config) when it has the required setting, else the program's.</summary>
        UseDefault = 0,
        /// <summary>The program's config file.</summary>
        AppCfg = 1,
        /// <summary>The file ConfigurationManager reads for this program.</summary>
        ConfigurationManager = 2,
    }

    /// <summary>The modes a config file's ConfigMode setting names.</summary>
    public enum ConfigMode
    {
        Production,
        ProductionFeatureTesting,
        Beta,
        Development,
        DEV,
        Debug,
        MNDev,
        TEST,
        AUSTest,
        AUSProd,
        EUTest,
        EUProd,
        ASTANA,
        Tajikistan,
    }

    /// <summary>
    /// The program's settings: app settings, connection strings and the config mode, read from the
    /// program's config file (or an assembly's own one, see ConfigSource).
    /// </summary>
    public class cConfigInfo
    {
        public const string k_Config_ConfigMode = "ConfigMode";
        public const string k_Config_PublishName = "PublishName";

        private Assembly m_oAssembly;
        private string m_sConfigModeKey = k_Config_ConfigMode;

        /// <summary>The configuration the settings are read from.</summary>
        public Configuration Config { get; protected set; }

        /// <summary>The connection string named when this was made (PlusBaseDb by default).</summary>
        public string ConnectionStringBase { get; protected set; }

        public cConfigInfo()
        {
        }

        /// <summary>
        /// Reads the settings; the app setting sAppSettingRequired (the config mode) and the connection
        /// string sConnectionStringRequired must be there, else ConfigurationErrorsException.
        /// </summary>
        public cConfigInfo(Assembly oAssemblyExec, string sAppSettingRequired = "ConfigMode", string sConnectionStringRequired = "PlusBaseDb", ConfigSource iConfigSourceMin = ConfigSource.AppCfg)
        {
            m_oAssembly = oAssemblyExec;
            if (!string.IsNullOrEmpty(sAppSettingRequired))
                m_sConfigModeKey = sAppSettingRequired;
            if (iConfigSourceMin != ConfigSource.UseDefault)
                Config = GetConfigSourceApp();
            AttachConfigSourceReq(oAssemblyExec, sAppSettingRequired);
            if (!string.IsNullOrEmpty(sConnectionStringRequired))
            {
                ConnectionStringSettings oConn = Config.ConnectionStrings.ConnectionStrings[sConnectionStringRequired];
                if (oConn == null)
                    throw new ConfigurationErrorsException("The connection string " + sConnectionStringRequired + " is missing from " + Config.FilePath + ".");
                ConnectionStringBase = oConn.ConnectionString;
            }
        }

        /// <summary>
        /// Makes sure the settings hold sAppSettingRequired: keeps the current ones if they do, else takes
        /// oAssembly's own config file or the program's, whichever has it.
        /// </summary>
        public void AttachConfigSourceReq(Assembly oAssembly, string sAppSettingRequired)
        {
            if (m_oAssembly == null) m_oAssembly = oAssembly;
            if (string.IsNullOrEmpty(sAppSettingRequired))
            {
                if (Config == null) Config = GetConfigSourceApp();
                return;
            }
            if (Config != null && Config.AppSettings.Settings[sAppSettingRequired] != null) return;
            foreach (Configuration oConfig in new[] { GetConfigSourceDll(oAssembly), GetConfigSourceApp() })
            {
                if (oConfig.AppSettings.Settings[sAppSettingRequired] != null)
                {
                    Config = oConfig;
                    return;
                }
            }
            throw new ConfigurationErrorsException("The setting " + sAppSettingRequired + " is missing from the config file.");
        }

        /// <summary>The app setting sKey, or null when the settings hold none.</summary>
        public string GetConfigAppSetting(string sKey)
        {
            return Config?.AppSettings.Settings[sKey]?.Value;
        }

        /// <summary>The config mode setting, e.g. Production, TEST, DEV, AUSProd.</summary>
        public string ConfigMode
        {
            get { return GetConfigAppSetting(m_sConfigModeKey) ?? ""; }
        }

        public string GetConfigMode()
        {
            return ConfigMode;
        }

        /// <summary>The folder the mode's files (and updates) go under: empty in production, else the mode.</summary>
        public string GetConfigModeFolder()
        {
            return isConfigModeProd() ? "" : ConfigMode;
        }

        /// <summary>The name the program is published under: the PublishName setting, else the product name.</summary>
        public string GetPublishName()
        {
            string sName = GetConfigAppSetting(k_Config_PublishName);
            if (!string.IsNullOrWhiteSpace(sName)) return sName;
            Assembly oAssembly = Assembly.GetEntryAssembly() ?? m_oAssembly ?? typeof(cConfigInfo).Assembly;
            var oProduct = (AssemblyProductAttribute)Attribute.GetCustomAttribute(oAssembly, typeof(AssemblyProductAttribute));
            return string.IsNullOrWhiteSpace(oProduct?.Product) ? oAssembly.GetName().Name : oProduct.Product;
        }

        public bool isConfigModeProd()
        {
            return ModeStartsWith("PROD");
        }

        public bool isConfigModeTest()
        {
            return ModeStartsWith("TEST");
        }

        public bool isConfigModeDev()
        {
            return ModeStartsWith("DEV");
        }

        public bool isConfigModeAUSTest()
        {
            return IsMode(PlusCommon.ConfigMode.AUSTest);
        }

        public bool isConfigModeAUSProd()
        {
            return IsMode(PlusCommon.ConfigMode.AUSProd);
        }

        public bool isConfigModeEUTest()
        {
            return IsMode(PlusCommon.ConfigMode.EUTest);
        }

        public bool isConfigModeEUProd()
        {
            return IsMode(PlusCommon.ConfigMode.EUProd);
        }

        private bool IsMode(ConfigMode eMode)
        {
            return string.Equals(ConfigMode.Trim(), eMode.ToString(), StringComparison.OrdinalIgnoreCase);
        }

        private bool ModeStartsWith(string sPrefix)
        {
            return ConfigMode.Trim().StartsWith(sPrefix, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>The folder of the calling assembly.</summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetAssemblyDirectory()
        {
            return Path.GetDirectoryName(Assembly.GetCallingAssembly().Location);
        }

        /// <summary>
        /// The assembly's own config file (name.dll.config) when there is one, else the program's
        /// config file. null stands for the calling assembly.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Configuration GetConfigSourceDll(Assembly oAssembly)
        {
            oAssembly = oAssembly ?? Assembly.GetCallingAssembly();
            string sLocation = oAssembly.Location;
            if (!string.IsNullOrEmpty(sLocation) && File.Exists(sLocation + ".config"))
                return ConfigurationManager.OpenExeConfiguration(sLocation);
            return GetConfigSourceApp();
        }

        private static Configuration GetConfigSourceApp()
        {
            return ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None);
        }
    }
}
