/*
 * Stores a secret string with Windows DPAPI in machine scope. Sixteen random bytes act as the
 * DPAPI entropy and are returned alongside the ciphertext as the "initialization vector". A
 * SHA-256 hash of the text is prepended before protecting. Decryption checks that hash and yields
 * null on a mismatch or a DPAPI failure. The backup password helpers persist the two base64
 * strings as a pair of configuration values.
 */
namespace TelmeVan.Utilities
{
    using System;
    using System.Linq;
    using System.Security.Cryptography;
    using System.Text;

    using TelmeVan.Premisys;

    public static class MicrosoftDataProtectionAPIHelper
    {
        /// <summary>
        /// The payload is 32 hash bytes followed by the ASCII bytes of the text. LocalMachine scope
        /// lets any account on this machine unprotect it, provided it has the entropy. Returns
        /// (ciphertext, entropy), both base64.
        /// </summary>
        public static Tuple<string, string> EncryptString(string plainText)
        {
            byte[] initializationVector = new byte[16];
            RNGCryptoServiceProvider rngCsp = new RNGCryptoServiceProvider();
            rngCsp.GetBytes(initializationVector);

            SHA256 sha256 = SHA256.Create();

            byte[] refArray = sha256.ComputeHash(Encoding.ASCII.GetBytes(plainText));
            byte[] dataToProtect = Encoding.ASCII.GetBytes(plainText);
            byte[] payload = Enumerable.Concat(refArray, dataToProtect).ToArray();

            byte[] cypherText = ProtectedData.Protect(payload, initializationVector, DataProtectionScope.LocalMachine);

            string cypherTextString = Convert.ToBase64String(cypherText);
            string initializationVectorString = Convert.ToBase64String(initializationVector);

            return new Tuple<string, string>(cypherTextString, initializationVectorString);
        }

        public static string DecryptToString(string cipherText, string initializationVector)
        {
            byte[] decryptedPlainText = DecryptToByteArray(cipherText, initializationVector);

            if (decryptedPlainText != null)
            {
                return Encoding.ASCII.GetString(decryptedPlainText);
            }

            return null;
        }

        /// <summary>
        /// Returns null when either input is empty, when DPAPI throws CryptographicException, or
        /// when the first 32 bytes do not equal the hash of the remainder. Only
        /// CryptographicException is caught, so malformed base64 raises FormatException to the
        /// caller.
        /// </summary>
        private static byte[] DecryptToByteArray(string cipherText, string initializationVector)
        {
            try
            {
                if (string.IsNullOrEmpty(cipherText) || string.IsNullOrEmpty(initializationVector))
                {
                    return null;
                }

                byte[] entropy = Convert.FromBase64String(initializationVector);

                byte[] payloadBytes = Convert.FromBase64String(cipherText);
                byte[] decryptedPlainTextPayload = ProtectedData.Unprotect(payloadBytes, entropy, DataProtectionScope.LocalMachine);
                byte[] refArray = Enumerable.ToArray(Enumerable.Take(decryptedPlainTextPayload, 32));
                byte[] decryptedPlainText = Enumerable.ToArray(Enumerable.Skip(decryptedPlainTextPayload, 32));

                SHA256 sha256 = SHA256.Create();
                return Enumerable.SequenceEqual(refArray, sha256.ComputeHash(decryptedPlainText)) ? decryptedPlainText : null;
            }
            catch (CryptographicException)
            {
                global::TelmeVan.AppContext.One.Logger.Log($"Warning: Unable to decrypt Microsoft DPA cypher.");
                return null;
            }
        }

        /// <summary>
        /// Both configuration values come from one EncryptString call; decryption needs that exact
        /// pair.
        /// </summary>
        public static void SetBackupPassword(string password)
        {
            var cypherPayload = EncryptString(password);
            ConfigValue.WriteValue("BackupPasswordCypher", cypherPayload.Item1);
            ConfigValue.WriteValue("BackupPasswordInitializationVector", cypherPayload.Item2);
        }

        /// <summary>
        /// A missing cipher returns an empty string. A cipher without its entropy value, or one
        /// that fails to decrypt, returns null.
        /// </summary>
        public static string GetBackupPassword()
        {
            string cipherText = ConfigValue.ReadValue("BackupPasswordCypher", string.Empty);

            if (cipherText == string.Empty)
            {
                return cipherText;
            }

            string initializationVector = ConfigValue.ReadValue("BackupPasswordInitializationVector", string.Empty);
            return DecryptToString(cipherText, initializationVector);
        }
    }
}
