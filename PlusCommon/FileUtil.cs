using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace PlusCommon
{
    /// <summary>File and folder helpers.</summary>
    public class FileUtil
    {
        /// <summary>Creates the folder (and its parents) when it is not there.</summary>
        public static void DirCreate(string sDir)
        {
            if (!Directory.Exists(sDir))
                Directory.CreateDirectory(sDir);
        }

        /// <summary>Deletes the folder with all it holds, when it is there.</summary>
        public static void DirDelete(string sDir)
        {
            if (Directory.Exists(sDir))
                Directory.Delete(sDir, true);
        }

        /// <summary>Deletes the file when it is there.</summary>
        public static void FileDelete(string sFile)
        {
            if (File.Exists(sFile))
                File.Delete(sFile);
        }

        /// <summary>Copies sSource over sDest (replacing it); with bDeleteSource the source is removed, i.e. moved.</summary>
        public static void FileReplace(string sSource, string sDest, bool bDeleteSource)
        {
            if (string.Equals(Path.GetFullPath(sSource), Path.GetFullPath(sDest), StringComparison.Ordinal)) return;
            File.Copy(sSource, sDest, true);
            if (bDeleteSource)
                File.Delete(sSource);
        }

        /// <summary>The file's text, or "" when there is no such file.</summary>
        public static string ReadFileToString(string sFile)
        {
            return File.Exists(sFile) ? File.ReadAllText(sFile) : "";
        }

        /// <summary>The MD5 of the file as 32 upper-case hex characters.</summary>
        public static string GetFileHash(string sFile)
        {
            using (var oMD5 = MD5.Create())
            using (var oStream = new FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.Read, 8192))
            {
                var sb = new StringBuilder();
                foreach (byte b in oMD5.ComputeHash(oStream))
                    sb.Append(b.ToString("X2"));
                return sb.ToString();
            }
        }

        /// <summary>A path in sDir (created if needed) for a new file sPrefix + unique name + sExtension that does not exist yet.</summary>
        public static string GetUniqueFilePath(string sDir, string sPrefix, string sExtension)
        {
            DirCreate(sDir);
            string sPath;
            do
            {
                sPath = Path.Combine(sDir, sPrefix + DateTime.Now.ToString("yyyyMMddHHmmss") + "_" + Guid.NewGuid().ToString("N").Substring(0, 8) + sExtension);
            } while (File.Exists(sPath));
            return sPath;
        }
    }
}
