/*
 * Holds the secure configuration: base URLs, photo and report directories, SMTP settings and FTP
 * task settings. It also turns client IDs, serial numbers and file names into photo URLs by
 * checking which folder under the web server root actually holds the file. LoadConfigInfoSecure
 * sets defaults and then overrides them from the appSettings section, so the URL, directory and
 * SMTP getters only return configured values after it has run. Photo lookups all go through
 * GetWebServerRootFileDir, which computes and caches the root on first use. GetEmailGateway builds
 * its gateway from the SMTP fields on its first call and keeps it. TaskState is a separate set of
 * status codes for background tasks.
 */
using System;
using System.Linq;
using System.IO;
using System.Reflection;
using System.Configuration;
using System.Web;
using System.Web.Caching;

using PlusCommon;





namespace PlusCommonSecure
{
    /// <summary>
    /// Extends cConfigInfo with fields that LoadConfigInfoSecure fills from appSettings and getters
    /// that build URLs and paths from them.
    /// </summary>
    public class cConfigInfoSecure : cConfigInfo
    {
        public const string k_Config_ClientPortalBaseURL = "ClientPortalBaseURL";
        public const string k_Config_GARNORENAppBaseURL = "GARNORENAppBaseURL";
        public const string k_Config_PlusBaseURL = "PlusBaseURL";
        public const string k_Config_BasePhotoURL = "BasePhotoURL";
        public const string k_Config_LogPhotosFileDir = "LogPhotosFileDir";
        public const string k_Config_LogPhotosFileDir2 = "LogPhotosFileDir2";
        public const string k_Config_PhotoRealTimeDir2 = "PhotoRealTimeDir2";
        public const string k_Config_LocalRealTimePhotoDir = "LocalRealTimePhotoDir";        
        public const string k_Config_WebServerRootFileDir = "WebServerRootFileDir";
        public const string k_Config_ClientPhotoDir = "ClientPhotoDir";
        public const string k_Config_ClientPhotoDir2 = "ClientPhotoDir2";
        /// <summary>
        /// These default folder names end in the platform separator. A value from appSettings
        /// replaces the default as written, with no separator added, and Path.Combine joins it with
        /// the web root later.
        /// </summary>
        protected string m_sClientPhotosDir = @"clientphotos" + Path.DirectorySeparatorChar; // Directory that client photos come from.
        protected string m_sClientPhotosDir2 = @"clientphotos2" + Path.DirectorySeparatorChar; // Directory that client photos come from.
        protected string m_sLogPhotosDir = @"logphotos" + Path.DirectorySeparatorChar; // Directory that log photos come from.
        protected string m_sLogPhotosDir2 = @"logphotos2" + Path.DirectorySeparatorChar; // Directory that log photos come from.
        protected string m_sPhotoRealTimeDir2 = @"realtime" + Path.DirectorySeparatorChar; // Directory that real time photos come from.
        public const string k_Config_DocumentsDir = "DocumentsDir";
        
        protected string m_sClientPortalBaseURL;
        protected string m_sGARNORENAppBaseURL;
        protected string m_sPlusBaseURL;
        protected string m_sBasePhotoURL;
        
        public const string k_URL_ClientPhotos = @"clientphotos/";
        public const string k_URL_Photos = @"photos/";
        public const string k_URL_ClientPhotos2 = @"clientphotos2/";
        public const string k_URL_Photos2 = @"photos2/";        
        public const string k_URL_RealTimePhotos = @"realtimephotos/";
        public const string k_URL_MMURefPhotos = @"MMUREFPHOTOS/";        // PhotoURL + MMUREFPHOTOS/ClientIDhere.jpg
        public const string k_URL_MMUEventPhotos = @"MMUEVENTPHOTOS/";
        protected string m_sLocalRealTimePhotoDir;        
        


        // Dynamic variables, only stores value at run time, not config.xml, only appSettings section.       
        protected string m_sWebServerRootFileDir;
        /// <summary>
        /// The SMTP fields get their defaults in LoadConfigInfoSecure, not here. GetEmailGateway
        /// reads them once, on its first call.
        /// </summary>
        protected string m_sSmtpServer;
        protected int m_nSmtpPort;
        protected string m_sSmtpUser;
        protected string m_sSmtpPassword;
        /// <summary>
        /// Set only by the loading constructor. LoadConfigInfoSecure reads it to decide whether to
        /// also pass k_Config_PlusBaseURL to AttachConfigSourceReq.
        /// </summary>
        private bool ConfigLoaded = false;
        public string BCCForResetEmail { get; set; }

        // Back ground FTP task:
        public string FTPHost { get; set; }
        public int FTPPort { get; set; }
        public string FTPUser { get; set; }
        public string FTPPass { get; set; }
        public string ReportingDir { get; set; }
        public string JurInitials { get; set; }
        /// <summary>
        /// Example: ReportingDir "C:\rep" and JurInitials "TEST" give "C:\rep\TEST\down\" on
        /// Windows. Path.Combine throws if ReportingDir or JurInitials is null, so set them before
        /// reading this property.
        /// </summary>
        public string DownloadDir { get { return Path.Combine(ReportingDir, JurInitials+Path.DirectorySeparatorChar , "down" + Path.DirectorySeparatorChar); } }
        public string CreationDir { get { return Path.Combine(ReportingDir, JurInitials+Path.DirectorySeparatorChar, "up" + Path.DirectorySeparatorChar); } }
        public string RemoteOutgoingDir { get; set; }
        public string RemoteIncomingDir { get; set; }
        public string MailFromName { get; set; }
        public string MailFromAddr { get; set; }
        public string ToName { get; set; }
        public string ToAddress { get; set; }
        public int Timeout { get; set; }
        
        public const string ArchiveFolder = @"archive\"; // Files goes into the archive with Syslog while downloaded and the process are in success.
        public const string TempFolder = @"temp\";        // Temporary folder in local disk, we may not create files in upload or download folder, since it might cause a problem.
        public const string FailFolder = @"fail\";        // If FTP task fails, downloaded files goes into this folder.
        public const string NoMatchFolder = @"nomatch\";  // Files that we could not match with any translator or exception rule goes here to be revied by administrator.

        /// <summary>
        /// Leaves ConfigLoaded false, so a later LoadConfigInfoSecure call also attaches the
        /// PlusBaseURL requirement.
        /// </summary>
        public cConfigInfoSecure()
        {
        }

        /// <summary>
        /// Passes the required setting names and the minimum config source to the base constructor.
        /// It then marks the config as loaded so LoadConfigInfoSecure skips the PlusBaseURL attach.
        /// </summary>
        public cConfigInfoSecure(Assembly oAssemblyExec, string sAppSettingRequired = "ConfigMode", string sConnectionStringRequired = "PlusBaseDb", ConfigSource iConfigSourceMin = ConfigSource.AppCfg)
            : base(oAssemblyExec,sAppSettingRequired, sConnectionStringRequired, iConfigSourceMin)
        {
            ConfigLoaded = true;            
        }

        /// <summary>
        /// Works in a fixed order: attach the required URL settings, set hard-coded defaults, then
        /// let matching appSettings keys override them. Keys it does not recognise are ignored.
        /// FTPPort, SmtpPort and Timeout go through int.Parse, so a non-numeric value throws
        /// FormatException and stops the load partway.
        /// </summary>
        public void LoadConfigInfoSecure()
        {
            if(!ConfigLoaded)
            {
                AttachConfigSourceReq(Assembly.GetExecutingAssembly(), k_Config_PlusBaseURL);
            }
            AttachConfigSourceReq(Assembly.GetExecutingAssembly(), k_Config_GARNORENAppBaseURL);
            AttachConfigSourceReq(Assembly.GetExecutingAssembly(), k_Config_ClientPortalBaseURL);
            

            // User can override from appSetting section
            m_sSmtpServer = "mail.smtp2go.com";
            m_nSmtpPort = 587;
            m_sSmtpUser = "";
            m_sSmtpPassword = "";            
            MailFromAddr = "admin@plusportal.example";
            JurInitials = "TEST";
            FTPPort = 21;
            Timeout = 600;
            
            // Config comes from the base class. The loop walks every appSettings entry once, and a
            // key seen later overwrites an earlier assignment to the same field.
            AppSettingsSection appSection = Config.AppSettings;
            foreach (KeyValueConfigurationElement setting in appSection.Settings)
            {                
                switch (setting.Key)
                {
                    case "FTPHost":
                        FTPHost = setting.Value; break;
                    case "FTPPort":
                        FTPPort = int.Parse(setting.Value); break;
                    case "FTPUser":
                        FTPUser = setting.Value; break;
                    case "FTPPass":
                        // FTPPass is stored in appSettings in encrypted form and is decrypted
                        // through cCrypt.Decrypt as it is read.
                        FTPPass = cCrypt.Decrypt(setting.Value); break;

                    case k_Config_PlusBaseURL:
                        // URL settings are passed through cURL.MakeProper. Directory settings are
                        // stored exactly as given.
                        m_sPlusBaseURL = cURL.MakeProper(setting.Value); break;
                    case k_Config_BasePhotoURL:
                        m_sBasePhotoURL = cURL.MakeProper(setting.Value); break;
                    case k_Config_LocalRealTimePhotoDir:
                        m_sLocalRealTimePhotoDir = setting.Value;
                        break;

                    case k_Config_ClientPortalBaseURL:
                        m_sClientPortalBaseURL = cURL.MakeProper(setting.Value);
                        break;
                    case k_Config_GARNORENAppBaseURL:
                        m_sGARNORENAppBaseURL = cURL.MakeProper(setting.Value);
                        break;
                    case k_Config_ClientPhotoDir:
                        m_sClientPhotosDir = setting.Value;
                        break;
                    case k_Config_ClientPhotoDir2:
                        m_sClientPhotosDir2 = setting.Value;
                        break;
                    case k_Config_WebServerRootFileDir:
                        m_sWebServerRootFileDir = setting.Value;
                        break;
                    case "BCCForResetEmail":
                        BCCForResetEmail = setting.Value; break;
                    case "SmtpServer":
                        m_sSmtpServer = setting.Value; break;
                    case "SmtpPort":
                        m_nSmtpPort = int.Parse(setting.Value); break;
                    case "SmtpUser":
                        m_sSmtpUser = setting.Value; break;
                    case "SmtpPassword":
                        m_sSmtpPassword = setting.Value; break;
                    case "ReportingDir":
                        ReportingDir = setting.Value; break;
                    case "JurInitials":
                        JurInitials = setting.Value; break;
                    case "MailFromName":
                        MailFromName = setting.Value; break;
                    case "MailFromAddr":
                        MailFromAddr = setting.Value; break;
                    case "ToName":
                        ToName = setting.Value; break;
                    case "ToAddress":
                        ToAddress = setting.Value; break;
                    case "Timeout":
                        Timeout = int.Parse(setting.Value); break;
                    case "RemoteOutgoingDir":
                        RemoteOutgoingDir = setting.Value; break;
                    case "RemoteIncomingDir":
                        RemoteIncomingDir = setting.Value; break;
                    case k_Config_LogPhotosFileDir:
                        m_sLogPhotosDir = setting.Value; break;
                    case k_Config_LogPhotosFileDir2:
                        m_sLogPhotosDir2 = setting.Value; break;
                    case k_Config_PhotoRealTimeDir2:
                        m_sPhotoRealTimeDir2 = setting.Value; break;

                }
            }

            // Runs after the loop, so it always replaces any MailFromName set from appSettings.
            // Example: if GetPublishName returns "Plus" and JurInitials is "tst", the result is
            // "Plus TST".
            MailFromName = GetPublishName() + " " + JurInitials.ToUpper();
        }
                

        public virtual string GetBaseURL()
        {
            return m_sPlusBaseURL;
        }

        public virtual string GetBasePhotoURL()
        {
            return m_sBasePhotoURL;
        }

        public virtual string GetClientPortalBaseURL()
        {
            return m_sClientPortalBaseURL;
        }

        public virtual string GetGARNORENAppBaseURL()
        {
            return m_sGARNORENAppBaseURL;
        }
        

        /// <summary>
        /// A blank appSettings value makes it use the parent of the assembly directory; for
        /// example, an assembly directory of C:\site\bin gives C:\site. The result is cached in the
        /// field, so later calls skip the calculation.
        /// </summary>
        public virtual string GetWebServerRootFileDir()
        {
            // See if it is specified in appSettings
            if (string.IsNullOrWhiteSpace(m_sWebServerRootFileDir))
            {
                // Not specified, calculate dynamically
                m_sWebServerRootFileDir = System.IO.Path.GetDirectoryName(cConfigInfo.GetAssemblyDirectory());
            }
            return m_sWebServerRootFileDir;
        }

       

        /// <summary>
        /// Tries up to four candidates in order and returns the URL of the first one whose file
        /// exists. The order is the realtime folder, the photos2 folder with a "realtime/" prefix,
        /// the photos2 folder without it, and finally the photos folder. The last candidate is
        /// returned without an existence check. If sURLPath ends in .bmp or .jpg it is treated as
        /// the full file path and sFile is ignored.
        /// </summary>
        public string GetPhotoURL(string sURLPath, string sFile)
        {
            string sPhotoURL = "";
            string sBaseUrl = GetBaseURL();
            // URL segments use forward slashes, while the disk path is built with backslashes.
            string sDir = sURLPath.Replace("/", "\\");
            string sPhotoPath = "";
            bool bRealtimePhoto = false;

            if (sURLPath.EndsWith(".bmp") || sURLPath.EndsWith(".jpg"))
                bRealtimePhoto = true;

            // Example with a base URL ending in "/", sURLPath "SN1" and sFile "a.jpg": the first
            // candidate is base + "realtimephotos/SN1/a.jpg", checked on disk at
            // root\realtime\SN1\a.jpg.
            sPhotoURL = sBaseUrl + k_URL_RealTimePhotos + sURLPath;
            sPhotoPath = Path.Combine(GetWebServerRootFileDir(), m_sPhotoRealTimeDir2, sDir);
            if (!bRealtimePhoto)
            {
                if (!sURLPath.EndsWith("/")) sPhotoURL += "/";
                sPhotoURL += sFile;
                sPhotoPath = Path.Combine(sPhotoPath, sFile);
            }

            if (!File.Exists(sPhotoPath))
            {

                // Second candidate: the same name under m_sLogPhotosDir2 with a "realtime/"
                // prefix, giving base + "photos2/realtime/SN1/a.jpg" in the example above.
                string sWorkPath = @"realtime/" + sURLPath;

                if (!bRealtimePhoto)
                {
                    if (!sWorkPath.EndsWith("/")) sWorkPath += "/";
                    sWorkPath += sFile;
                }

                sDir = sWorkPath.Replace("/", "\\");

                sPhotoURL = sBaseUrl + k_URL_Photos2 + sWorkPath;
                sPhotoPath = Path.Combine(GetWebServerRootFileDir(), m_sLogPhotosDir2, sDir);

                if (!File.Exists(sPhotoPath))
                {
                    // Third candidate: photos2 again, this time without the realtime prefix.
                    sWorkPath = sURLPath;
                    if (!bRealtimePhoto)
                    {
                        if (!sWorkPath.EndsWith("/")) sWorkPath += "/";
                        sWorkPath += sFile;
                    }

                    sDir = sWorkPath.Replace("/", "\\");
                    sPhotoURL = sBaseUrl + k_URL_Photos2 + sWorkPath;
                    sPhotoPath = Path.Combine(GetWebServerRootFileDir(), m_sLogPhotosDir2, sDir);

                    if (!File.Exists(sPhotoPath))
                    {
                        if (!bRealtimePhoto)
                        {
                            // The last fallback appends the file to the sURLPath parameter itself.
                            // Whatever it builds is returned even if no file exists at that path.
                            if (!sURLPath.EndsWith("/")) sURLPath += "/";
                            sURLPath += sFile;
                        }

                        sDir = sURLPath.Replace("/", "\\");
                        sPhotoURL = sBaseUrl + k_URL_Photos + sURLPath;
                        sPhotoPath = Path.Combine(GetWebServerRootFileDir(), m_sLogPhotosDir, sDir);
                    }

                }
            }


            return (sPhotoURL);
        }

        /// <summary>
        /// Appends the client ID as the clientid query value to the base URL, with no file or range
        /// check.
        /// </summary>
        public string GetClientTrackingURL(long iClientID)
        {
            return GetBaseURL() + "/Tracking.aspx?clientid=" + iClientID.ToString();
        }


        /// <summary>
        /// IDs outside 10000000000 to 29999999999 return an empty string. In range, clientphotos2
        /// is preferred. The method switches to the clientphotos URL only when the file is missing
        /// from clientphotos2 and present in clientphotos. If neither has the file, it still
        /// returns the clientphotos2 URL.
        /// </summary>
        public string GetPhotoClientURL(long iClientID)
        {
            string sClientPhotoURL = "";
            string sClientPhotoPath = "";
            string sBaseUrl = GetBaseURL();
            string sFilePath = iClientID.ToString() + ".bmp";

            if (iClientID >= 10000000000 && iClientID <= 29999999999)
            {
               sClientPhotoURL = sBaseUrl + k_URL_ClientPhotos2 + sFilePath;
                sClientPhotoPath = Path.Combine(GetWebServerRootFileDir(), m_sClientPhotosDir2, sFilePath);

                if (!File.Exists(sClientPhotoPath))
                {
                    sClientPhotoPath = Path.Combine(GetWebServerRootFileDir(), m_sClientPhotosDir, sFilePath);
                    if (File.Exists(sClientPhotoPath))
                    {
                        sClientPhotoURL = sBaseUrl + k_URL_ClientPhotos + sFilePath;
                    }
                }
            }
            return (sClientPhotoURL);
        }

        /// <summary>
        /// Unlike the one-argument overload, this returns a URL only for a file that exists, with a
        /// version query added. If neither client folder has the file, it looks for "ClientID.bmp"
        /// in sEventLogDir through GetPhotoURL. It returns an empty string when sEventLogDir is
        /// blank.
        /// </summary>
        public string GetPhotoClientURL(long iClientID, string sEventLogDir)
        {
            
            string sClientPhotoURL = "";
            string sClientPhotoPath = "";
            string sBaseUrl = GetBaseURL();
            string sFilePath = iClientID.ToString() + ".bmp";

            string sVersion = "?";

            if (iClientID >= 10000000000 || iClientID <= 29999999999)
            {
                sClientPhotoPath = Path.Combine(GetWebServerRootFileDir(), m_sClientPhotosDir2, sFilePath);
                if (File.Exists(sClientPhotoPath))
                {
                    // Adds the file's last write time in ticks, so the URL changes when the photo
                    // is replaced. Example: ID 12345678901 gives "12345678901.bmp?" followed by
                    // the tick count.
                    sVersion += File.GetLastWriteTime(sClientPhotoPath).Ticks.ToString();
                    sClientPhotoURL = sBaseUrl + k_URL_ClientPhotos2 + sFilePath + sVersion;
                }
                else
                {
                    sClientPhotoPath = Path.Combine(GetWebServerRootFileDir(), m_sClientPhotosDir, sFilePath);
                    if (File.Exists(sClientPhotoPath))
                    {
                        sVersion += File.GetLastWriteTime(sClientPhotoPath).Ticks.ToString();
                        sClientPhotoURL = sBaseUrl + k_URL_ClientPhotos + sFilePath + sVersion;
                    }
                    else if (!string.IsNullOrWhiteSpace(sEventLogDir))
                    {
                        sClientPhotoURL = GetPhotoURL(sEventLogDir, "ClientID.bmp");                        
                    }
                }
            }
            return (sClientPhotoURL);
        }


        /// <summary>
        /// Treats the serial number as the URL sub-path, so realtime photos follow the same
        /// four-step lookup as GetPhotoURL.
        /// </summary>
        public virtual string GetPhotoRealtimeURL(string sSerialNumber, string sPhotoFileName)
        {
            return GetPhotoURL(sSerialNumber, sPhotoFileName);            
        }

        // Add MMU Event photos
        public virtual string GetMMUEventPhotoURL(string sSerialNumber, string sPhotoFileName)
        {
            // Builds the URL from strings only, with no disk check. For serial "SN1" and file
            // "p.jpg" the result is base + "MMUEVENTPHOTOS//SN1/p.jpg".
            String sPhotoURL = "";
            string sBaseUrl = GetBaseURL();

            string sWorkPath = @"MMUEVENTPHOTOS//" + sSerialNumber + "/" + sPhotoFileName;

            sPhotoURL = sBaseUrl + sWorkPath;

            return (sPhotoURL);
        }

        /// <summary>
        /// As with event photos, there is no existence check; the client ID plus ".jpg" is appended
        /// to base + "MMUREFPHOTOS//".
        /// </summary>
        public virtual string GetMMURefPhotoURL(long iClientID)
        {
            String sPhotoURL = "";
            string sBaseUrl = GetBaseURL();

            string sWorkPath = @"MMUREFPHOTOS//"  + iClientID + ".jpg" ;

            sPhotoURL = sBaseUrl + sWorkPath;

            return (sPhotoURL);
        }


        /// <summary>
        /// Gives the "reports" folder under the web server root, with a trailing separator, so a
        /// file name can be appended directly.
        /// </summary>
        public string GetReportsDir()
        {
            return (System.IO.Path.Combine( GetWebServerRootFileDir(), "reports" + Path.DirectorySeparatorChar));
        }

        // SMTP account of the web site's mails (appSettings SmtpUser / SmtpPassword)
        public string GetSMTPUserPlusWeb() { return m_sSmtpUser; }
        public string GetSMTPPswdPlusWeb() { return m_sSmtpPassword; }

        /// <summary>
        /// Created on the first GetEmailGateway call from the SMTP fields and config mode at that
        /// moment. Later changes to those fields do not reach it, so call LoadConfigInfoSecure
        /// first.
        /// </summary>
        cEmailGateway m_oEmailGateway;
        public cEmailGateway GetEmailGateway()
        {
            return m_oEmailGateway ?? (m_oEmailGateway = new cEmailGateway(isConfigModeProd(), m_sSmtpServer, m_nSmtpPort, m_sSmtpUser, m_sSmtpPassword));
        }
    }

    /// <summary>
    /// The negative members (Aborting, Scheduling, Running) name states still in progress. Zero is
    /// Success, and the positive members name the other end states.
    /// </summary>
    public enum TaskState
    {
        Aborting = -3,
        Scheduling = -2,
        Running = -1,
        Success = 0,
        Error = 1,
        Abort = 2,
        Exception = 3,
        FailStart = 4,
        Ghost = 5
    }
}
