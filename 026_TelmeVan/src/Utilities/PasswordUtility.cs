/*
 * Creates and checks stored password values in three layouts: a value starting with the delimiter
 * goes to PasswordHash, a 24-character Base64 string decoding to 16 bytes is treated as an MD5
 * digest of password plus salt, and anything else is compared as literal text. New values are
 * always made in the PasswordHash layout, and ChangePassword checks the stored row through
 * VerifyPassword before writing one.
 */
using System;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using TelmeVan.Premisys;

namespace TelmeVan.Utilities
{
    public class PasswordUtility
    {
        public const char Delimiter = ':';

        /// <summary>
        /// Number of Bytes in our Salt.
        /// </summary>
        private const int SALT_SIZE = 6;
        /// <summary>
        /// Six random bytes encode to 8 Base64 characters; in this class the salt is read only by
        /// the MD5 layout.
        /// </summary>
        public static string CreateSalt()
        {
            var crypto = new RNGCryptoServiceProvider();
            var bytes = new byte[SALT_SIZE];
            crypto.GetBytes(bytes);

            return Convert.ToBase64String(bytes);
        }

        private static string CreateOldPasswordHash(string pwd, string salt)
        {
            var passwordAndSalt = pwd + salt;
            
            var hashProvider = new MD5CryptoServiceProvider();
            var hashBytes = System.Text.Encoding.UTF8.GetBytes(passwordAndSalt);
            var hash = hashProvider.ComputeHash(hashBytes);

            return Convert.ToBase64String(hash);
        }

        public static string CreatePasswordHash(string pwd)
        {
            var hash = PasswordHash.HashPassword(pwd);

            return hash;
        }

        public static bool VerifyPassword(string password, string salt, string hash)
        {

            // The length check guards the index; an empty stored value falls through to the
            // literal comparison, which matches only an empty password.
            if (hash.Length > 0 && hash[0] == Delimiter)
            {
                return PasswordHash.ValidatePassword(password, hash);
            } 

            if (IsOldPasswordHash(hash))
            {
                // This is an old userinfo row.  Check the password with the old hash.
                return VerifyOldPassword(password, salt, hash);
            }

            // If the stored value is a plain-text password, compare it directly.
            return hash.Equals(password);
        }

        private static bool IsOldPasswordHash(string hash)
        {
            // An MD5 digest is 16 bytes, which Base64 writes as 24 characters ending in two
            // padding signs.
            if (hash.Length != 24)
            {
                return false;
            }

            try
            {
                return Convert.FromBase64String(hash).Length == 16;
            }
            catch (FormatException)
            {
                return false;
            }
        }

        public static bool VerifyOldPassword(string password, string salt, string hash)
        {
            return (hash.Equals(CreateOldPasswordHash(password, salt)));
        }

        public static bool ChangePassword(string username, string existingPassword, string newPassword)
        {
            bool retVal = false;
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var results = db.SysUsers.Where(u => u.Name == username);
                // A missing name or a name shared by several rows returns false without changes.
                if (results.Count() == 1)
                {
                    var user = results.Single();
                    if (VerifyPassword(existingPassword, user.Salt, user.Password))
                    {
                        // The new value replaces any layout with PasswordHash's, leaving the Salt
                        // column as it was.
                        user.Password = CreatePasswordHash(newPassword);
                        db.SubmitChanges();
                        retVal = true;
                    }
                }
            }

            return retVal;

        }
    }
}
