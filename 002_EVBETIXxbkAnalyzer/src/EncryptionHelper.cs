using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace EVBETIX_xbk_Analyzer
{
    /// <summary>
    /// Encrypts the load report: AES-256-CBC with a key derived from the configured key (PBKDF2, 10000 rounds,
    /// random 16-byte salt); the result is Base64 of salt + IV + cipher text.
    /// </summary>
    public static class EncryptionHelper
    {
        public static string Encrypt(string text, string key)
        {
            byte[] salt = new byte[16];
            using (RandomNumberGenerator rng = RandomNumberGenerator.Create())
            {
                rng.GetBytes(salt);
            }
            using (Rfc2898DeriveBytes kdf = new Rfc2898DeriveBytes(key ?? "", salt, 10000))
            using (Aes aes = Aes.Create())
            {
                aes.Key = kdf.GetBytes(32);
                aes.GenerateIV();
                using (MemoryStream ms = new MemoryStream())
                {
                    ms.Write(salt, 0, salt.Length);
                    ms.Write(aes.IV, 0, aes.IV.Length);
                    using (CryptoStream cs = new CryptoStream(ms, aes.CreateEncryptor(), CryptoStreamMode.Write))
                    {
                        byte[] plain = Encoding.UTF8.GetBytes(text);
                        cs.Write(plain, 0, plain.Length);
                    }
                    return Convert.ToBase64String(ms.ToArray());
                }
            }
        }
    }
}
