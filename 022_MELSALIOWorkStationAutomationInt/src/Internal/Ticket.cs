/*
 * Builds and reads license tickets. CreateTicketFromLicenseKey stores the encryption of
 * 'hash:random'. GetTransportFormat prefixes that with the current UTC ticks and encrypts again,
 * and CreateTicketFromTransportFormat with GetHashedLicenseKey peel the two layers off again.
 * ExecuteCrypto tries a fixed chain of symmetric algorithms and then a reversed-text step, tagging
 * each output with a one-letter code so that decryption picks the matching step. Failures in the
 * chain return null rather than throwing; only ExecuteHash throws.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Text;
using System.Security.Cryptography;

namespace MELSALIO.WorkStation.Automation.Interface.Internal
{
    /// <summary>
    /// Encapsulates the information about the encrypted license key.
    /// When created a ticket the key (potential wrong) and a random is
    /// used to design a string that can be transported on the wire and 
    /// decrypted on the server. The transport string is the encrypted
    /// string of "[time]:[encrypted_key]", where the encrypted key is the
    /// encrypted string of "[hashed_key]:[random_string]".
    /// </summary>
    internal class Ticket
    {
        /// <summary>
        /// Holds the inner layer, the encrypted 'hash:random' text, which is decrypted only inside
        /// GetHashedLicenseKey.
        /// </summary>
        private readonly string encryptedKey;

        private Ticket(string encrypted)
        {
            encryptedKey = encrypted;
        }

        /// <summary>
        /// The hash is Base64 and the 'n'-format GUID is 32 hex digits, so the inner text holds
        /// exactly one ':'. A fresh GUID makes each ticket for the same key differ.
        /// </summary>
        public static Ticket CreateTicketFromLicenseKey(string licenseKey)
        {
            return new Ticket(ExecuteCrypto(Operations.Encrypt,
                string.Format(CultureInfo.InvariantCulture, "{0}:{1}", ExecuteHash(licenseKey), Guid.NewGuid().ToString("n"))));
        }

        /// <summary>
        /// Encrypts 'ticks:innerLayer' anew on each call, using the current UtcNow ticks.
        /// </summary>
        public string GetTransportFormat()
        {
            return ExecuteCrypto(Operations.Encrypt,
                string.Format(CultureInfo.InvariantCulture, "{0}:{1}", DateTime.UtcNow.Ticks, encryptedKey));
        }

        /// <summary>
        /// Returns null, with time left at 0, when decryption fails, when the text does not split
        /// into exactly two ':'-separated sections, or when the first section is not a valid Int64.
        /// Otherwise time receives the sender's UTC ticks.
        /// </summary>
        public static Ticket CreateTicketFromTransportFormat(string transportFormat, out long time)
        {
            var s = ExecuteCrypto(Operations.Decrypt, transportFormat);
            time = 0;
            if (s != null)
            {
                var sections = s.Split(new[] { ':' }, StringSplitOptions.None);
                if (sections.Length == 2)
                {
                    try
                    {
                        time = Convert.ToInt64(sections[0], CultureInfo.InvariantCulture);
                        return new Ticket(sections[1]);
                    }
                    catch (FormatException) { }
                    catch (OverflowException) { }
                }
            }
            return null;
        }

        /// <summary>
        /// Decrypts the inner layer and returns the part before ':', the Base64 SHA-512 of the
        /// license key. It returns null when decryption or the split fails.
        /// </summary>
        public string GetHashedLicenseKey()
        {
            var s = ExecuteCrypto(Operations.Decrypt, encryptedKey);
            if (s != null)
            {
                var sections = s.Split(new[] { ':' }, StringSplitOptions.None);
                if (sections.Length == 2)
                {
                    return sections[0];
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the Base64 of the SHA-512 digest of the UTF-8 bytes; the digest is 64 bytes, so
        /// the text is always 88 characters. If the provider-based implementation throws, the
        /// managed one is tried. If that also throws, for example on null input,
        /// InvalidOperationException is raised.
        /// </summary>
        internal static string ExecuteHash(string input)
        {
            try
            {
                using (var shaProvider = new SHA512CryptoServiceProvider())
                    return Convert.ToBase64String(shaProvider.ComputeHash(Encoding.UTF8.GetBytes(input)));
            }
            catch { }
            try
            {
#pragma warning disable CA5350
                using (var shaManaged = new SHA512Managed()) // Never use weak cryptographic algorithms! // https://rules.sonarsource.com/csharp/RSPEC-5350
#pragma warning restore CA5350
                    return Convert.ToBase64String(shaManaged.ComputeHash(Encoding.UTF8.GetBytes(input)));
            }
            catch
            {
                throw new InvalidOperationException("Hash failed.");
            }
        }


        private static string ExecuteCrypto(Operations op, string input)
        {
            return ExecuteCrypto(op, input, out var _);
        }

        /// <summary>
        /// Walks AES, Rijndael, DES, RC2 and then reversed clear text, stopping at the first
        /// non-null output. Without forcing bits every step may run; with any ForcingMask bit set,
        /// only the forced steps run. For example, Encrypt|ForceDes yields only output starting
        /// with 'K', or null. message ends as the name or error of the last step tried.
        /// </summary>
        internal static string ExecuteCrypto(Operations op, string input, out string message)
        {
            string output = null;
            message = String.Empty;
            var forcesSymmetricAlgorithm = (op & Operations.ForcingMask) != 0;
            if (!forcesSymmetricAlgorithm || (op & Operations.ForceAes) != 0)
                output = ExecuteCrypto(op, new AesCryptoServiceProvider(), input, "AES",
                             "F",
                             "AES_KEY_PLACEHOLDER",
                             "AES_IV_PLACEHOLDER",
                             out message);
            if (output == null)
            {
                if (!forcesSymmetricAlgorithm || (op & Operations.ForceRijndael) != 0)
                    output = ExecuteCrypto(op, new RijndaelManaged(), input, "Rijndael",
                             "H",
                             "RIJNDAEL_KEY_PLACEHOLDER",
                             "RIJNDAEL_IV_PLACEHOLDER",
                             out message);
            }
            if (output == null)
            {
                if (!forcesSymmetricAlgorithm || (op & Operations.ForceDes) != 0)
                    output = ExecuteCrypto(op, new DESCryptoServiceProvider(), input, "DES",
                             "K",
                             "DES_KEY_PLACEHOLDER",
                             "DES_IV_PLACEHOLDER",
                             out message);
            }
            if (output == null)
            {
                if (!forcesSymmetricAlgorithm || (op & Operations.ForceRc2) != 0)
                    output = ExecuteCrypto(op, new RC2CryptoServiceProvider(), input, "RC2",
                             "G",
                             "RC2_KEY_PLACEHOLDER",
                             "RC2_IV_PLACEHOLDER",
                             out message);
            }
            if (output == null)
            {
                if (!forcesSymmetricAlgorithm || (op & Operations.ForceClearText) != 0)
                    output = ExecuteCrypto(op, null, input, "clear text",
                             "L", null, null,
                             out message);
            }
            return output;
        }
        /// <summary>
        /// Returns null on any exception and puts the error in message. GenerateKey returns a new
        /// Base64 key and passes the new IV back through message. Encrypt prefixes the result with
        /// code. Decrypt works only when the first character of input equals code, so output from
        /// other steps is skipped and the chain moves on. Empty input on Decrypt throws inside and
        /// yields null.
        /// </summary>
        private static string ExecuteCrypto(Operations op, SymmetricAlgorithm algorithm, string input, string name, string code, string key, string iv, out string message)
        {
            string ret = null;
            try
            {
                message = name;
                if ((op & Operations.GenerateKey) != 0)
                {
                    algorithm.GenerateIV();
                    message = Convert.ToBase64String(algorithm.IV);
                    algorithm.GenerateKey();
                    ret = Convert.ToBase64String(algorithm.Key);
                }
                else if ((op & Operations.Encrypt) != 0)
                {
                    // The clear-text step only reverses the characters, so 'ab:cd' becomes
                    // 'Ldc:ba'; Decrypt strips the 'L' and reverses the rest back.
                    if (algorithm == null)
                    {
                        var chars = input.ToCharArray();
                        Array.Reverse(chars);
                        ret = code + new string(chars);
                    }
                    else
                    {
                        var inputBytes = Encoding.UTF8.GetBytes(input);
                        algorithm.Key = Convert.FromBase64String(key);
                        algorithm.IV = Convert.FromBase64String(iv);
                        ret = code + Convert.ToBase64String(algorithm.CreateEncryptor().TransformFinalBlock(inputBytes, 0, inputBytes.Length));
                    }
                }
                else if ((op & Operations.Decrypt) != 0)
                {
                    if (input[0] == code[0])
                    {
                        if (algorithm == null)
                        {
                            var chars = input.Substring(1).ToCharArray();
                            Array.Reverse(chars);
                            ret = new string(chars);
                        }
                        else
                        {
                            var cipherText = input.Substring(1);
                            var inputBytes = Convert.FromBase64String(cipherText);
                            algorithm.Key = Convert.FromBase64String(key);
                            algorithm.IV = Convert.FromBase64String(iv);
                            ret = Encoding.UTF8.GetString(algorithm.CreateDecryptor().TransformFinalBlock(inputBytes, 0, inputBytes.Length));
                        }
                    }
                }
                algorithm?.Clear();
            }
            catch (Exception e)
            {
                message = name + " failed. " + e.Message;
            }
            return ret;
        }
    }
}
