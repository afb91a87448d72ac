using System;
using System.Configuration;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace PlusCommon
{
    /// <summary>
    /// Symmetric encryption of text (AES) with the key phrase of the program's app setting CryptKey.
    /// The encrypted form is Base64 of salt, IV and cipher text; each call takes a new salt and IV.
    /// </summary>
    public class cCrypt
    {
        public const string k_Config_CryptKey = "CryptKey";
        private const int k_SaltLen = 16;
        private const int k_Iterations = 10000;

        public static string Encrypt(string sPlain)
        {
            if (string.IsNullOrEmpty(sPlain)) return "";
            byte[] aSalt = new byte[k_SaltLen];
            using (var oRng = RandomNumberGenerator.Create())
                oRng.GetBytes(aSalt);
            using (Aes oAes = CreateAes(aSalt))
            {
                oAes.GenerateIV();
                using (var oOut = new MemoryStream())
                {
                    oOut.Write(aSalt, 0, aSalt.Length);
                    oOut.Write(oAes.IV, 0, oAes.IV.Length);
                    using (var oCrypto = new CryptoStream(oOut, oAes.CreateEncryptor(), CryptoStreamMode.Write))
                    {
                        byte[] aPlain = Encoding.UTF8.GetBytes(sPlain);
                        oCrypto.Write(aPlain, 0, aPlain.Length);
                    }
                    return Convert.ToBase64String(oOut.ToArray());
                }
            }
        }

        /// <summary>
        /// The plain text of Encrypt's output. Text that is not in that form (not Base64 or too short) is
        /// given back as it is; a wrong key throws CryptographicException.
        /// </summary>
        public static string Decrypt(string sEncrypted)
        {
            if (string.IsNullOrEmpty(sEncrypted)) return "";
            byte[] aAll;
            try
            {
                aAll = Convert.FromBase64String(sEncrypted.Trim());
            }
            catch (FormatException)
            {
                return sEncrypted;
            }
            if (aAll.Length < k_SaltLen + 16 + 16 || (aAll.Length - k_SaltLen) % 16 != 0) return sEncrypted;
            byte[] aSalt = new byte[k_SaltLen];
            Array.Copy(aAll, aSalt, k_SaltLen);
            using (Aes oAes = CreateAes(aSalt))
            {
                byte[] aIV = new byte[16];
                Array.Copy(aAll, k_SaltLen, aIV, 0, 16);
                oAes.IV = aIV;
                using (var oDecryptor = oAes.CreateDecryptor())
                {
                    int iStart = k_SaltLen + 16;
                    byte[] aPlain = oDecryptor.TransformFinalBlock(aAll, iStart, aAll.Length - iStart);
                    return Encoding.UTF8.GetString(aPlain);
                }
            }
        }

        /// <summary>The plain text of an encrypted event log file.</summary>
        public static string DecryptEventlog(string sPath)
        {
            return Decrypt(File.ReadAllText(sPath));
        }

        private static Aes CreateAes(byte[] aSalt)
        {
            string sKey = ConfigurationManager.AppSettings[k_Config_CryptKey];
            if (string.IsNullOrEmpty(sKey))
                throw new ConfigurationErrorsException("The app setting " + k_Config_CryptKey + " (the encryption key) is missing.");
            Aes oAes = Aes.Create();
            using (var oDerive = new Rfc2898DeriveBytes(sKey, aSalt, k_Iterations))
                oAes.Key = oDerive.GetBytes(32);
            oAes.Mode = CipherMode.CBC;
            oAes.Padding = PaddingMode.PKCS7;
            return oAes;
        }
    }
}
