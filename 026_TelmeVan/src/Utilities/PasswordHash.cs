using System;
using System.Security.Cryptography;

namespace TelmeVan.Utilities
{
    internal static class PasswordHash
    {
        internal const char Delimiter = ':';

        private const int SaltByteSize = 20;
        private const int HashByteSize = 20;
        private const int Pbkdf2Difficulty = 1;

        private const int IterationIndex = 2;
        private const int SaltIndex = 3;
        private const int Pbkdf2Index = 4;

        public static string HashPassword(string password)
        {
            // Generate a random salt
            var csprng = new RNGCryptoServiceProvider();
            var salt = new byte[SaltByteSize];
            csprng.GetBytes(salt);

            // Compute the hash
            var hash = GetPbkdf2Bytes(password, salt, Pbkdf2Difficulty, HashByteSize);
            // Format hash with extra information
            return Delimiter + "1" + Delimiter + Pbkdf2Difficulty + Delimiter + Convert.ToBase64String(salt) + Delimiter + Convert.ToBase64String(hash);
        }

        public static bool ValidatePassword(string password, string correctHash)
        {
            // Extract the parameters from the hash
            char[] delimiter = { Delimiter };
            var split = correctHash.Split(delimiter);
            var iterations = int.Parse(split[IterationIndex]);
            var salt = Convert.FromBase64String(split[SaltIndex]);
            var hash = Convert.FromBase64String(split[Pbkdf2Index]);

            var testHash = GetPbkdf2Bytes(password, salt, iterations, hash.Length);
            return SlowEquals(hash, testHash);
        }

        /// <summary>
        /// Compares two byte arrays in length-constant time. This comparison
        /// method is used so that password hashes cannot be extracted from
        /// on-line systems using a timing attack and then attacked off-line.
        /// </summary>
        /// <param name="a">The first byte array.</param>
        /// <param name="b">The second byte array.</param>
        /// <returns>True if both byte arrays are equal. False otherwise.</returns>
        private static bool SlowEquals(byte[] a, byte[] b)
        {
            var diff = (uint) (a.Length ^ b.Length);
            for (var i = 0; i < a.Length && i < b.Length; i++)
            {
                diff |= (uint) (a[i] ^ b[i]);
            }
            return diff == 0;
        }

        private static byte[] GetPbkdf2Bytes(string password, byte[] salt, int difficulty, int outputBytes)
        {
            var iterations = (1 << (difficulty)) * 10000;
            var pbkdf2 = new Rfc2898DeriveBytes(password, salt, iterations);
            return pbkdf2.GetBytes(outputBytes);
        }
    }
}
