using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Net;
using PlusCommon;
using PlusDomain;

namespace PlusClientData {
    /// <summary>One file to send to or fetch from the back end's file area.</summary>
    public class cFileTransferQueueDR {
        public bool Upload { get; set; }
        public FileArea FileArea { get; set; }
        /// <summary>The local folder (as the caller named it) and the file in it.</summary>
        public string LocalDirectory { get; set; }
        public string LocalFile { get; set; }
        /// <summary>Upload: the folder under the file area; download: the file's path there.</summary>
        public string RemotePath { get; set; }
        /// <summary>Upload: remove the local file once sent (into ArchiveDirectory when one is named); download: replace a file already there.</summary>
        public bool Flag { get; set; }
        public string ArchiveDirectory { get; set; }
        public bool Success { get; set; }
        public int Retries { get; set; }
    }

    /// <summary>
    /// Sends files to and fetches files from the back end's file areas over HTTP (app setting
    /// FileTransferURL): upload PUT FileTransferURL/upload/area/folder/name, download GET FileTransferURL/download/area/path.
    /// </summary>
    public class cFileTransferThread : BackgroundWorker {
        public const string k_Cfg_FileTransferURL = "FileTransferURL";
        protected readonly IClientData m_oClientData;

        public cFileTransferThread(IClientData oClientData) {
            m_oClientData = oClientData;
        }

        /// <summary>Sends the file now; true when the back end took it.</summary>
        public virtual bool UploadFile(string sLocalFile, FileArea eArea, string sRemoteDir, bool bRemoveLocal, string sArchiveDir = "") {
            return Transfer(NewUpload(sLocalFile, eArea, sRemoteDir, bRemoveLocal, sArchiveDir));
        }

        /// <summary>Fetches the file now into the local folder; true when it came.</summary>
        public virtual bool DownloadFile(string sLocalDir, FileArea eArea, string sRemotePath, bool bReplace) {
            return Transfer(NewDownload(sLocalDir, eArea, sRemotePath, bReplace));
        }

        protected static cFileTransferQueueDR NewUpload(string sLocalFile, FileArea eArea, string sRemoteDir, bool bRemoveLocal, string sArchiveDir) {
            return new cFileTransferQueueDR { Upload = true, FileArea = eArea, LocalFile = sLocalFile, LocalDirectory = Path.GetDirectoryName(sLocalFile),
                RemotePath = sRemoteDir ?? "", Flag = bRemoveLocal, ArchiveDirectory = sArchiveDir ?? "" };
        }

        protected static cFileTransferQueueDR NewDownload(string sLocalDir, FileArea eArea, string sRemotePath, bool bReplace) {
            string sName = Path.GetFileName(sRemotePath.Replace('\\', '/'));
            return new cFileTransferQueueDR { Upload = false, FileArea = eArea, LocalDirectory = sLocalDir,
                LocalFile = Path.Combine(sLocalDir.Replace('\\', Path.DirectorySeparatorChar), sName), RemotePath = sRemotePath, Flag = bReplace };
        }

        /// <summary>Carries out the transfer; Success tells how it went.</summary>
        protected bool Transfer(cFileTransferQueueDR oDR) {
            try {
                using (var oWeb = new WebClient()) {
                    if (oDR.Upload) {
                        oWeb.UploadData(Url("upload", oDR.FileArea, oDR.RemotePath, Path.GetFileName(oDR.LocalFile)), "PUT", File.ReadAllBytes(oDR.LocalFile));
                        if (oDR.Flag) {
                            if (string.IsNullOrEmpty(oDR.ArchiveDirectory))
                                File.Delete(oDR.LocalFile);
                            else {
                                string sArchive = oDR.ArchiveDirectory.Replace('\\', Path.DirectorySeparatorChar);
                                Directory.CreateDirectory(sArchive);
                                FileUtil.FileReplace(oDR.LocalFile, Path.Combine(sArchive, Path.GetFileName(oDR.LocalFile)), true);
                            }
                        }
                    } else if (oDR.Flag || !File.Exists(oDR.LocalFile)) {
                        Directory.CreateDirectory(Path.GetDirectoryName(oDR.LocalFile));
                        oWeb.DownloadFile(Url("download", oDR.FileArea, oDR.RemotePath, ""), oDR.LocalFile);
                    }
                }
                oDR.Success = true;
            } catch (Exception ex) {
                oDR.Success = false;
                m_oClientData.LogException(ex, true);
            }
            return oDR.Success;
        }

        private string Url(string sVerb, FileArea eArea, string sPath, string sName) {
            string sBase = m_oClientData.m_oAppConfig.GetConfigAppSetting(k_Cfg_FileTransferURL).TrimEnd('/');
            string sRel = string.Join("/", new[] { sVerb, eArea.ToString(), (sPath ?? "").Replace('\\', '/'), sName });
            return sBase + "/" + string.Join("/", sRel.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries).Select(Uri.EscapeDataString));
        }
    }
}
