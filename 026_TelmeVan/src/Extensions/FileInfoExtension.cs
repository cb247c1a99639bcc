/*
 * Computes the MD5 hash of a file's full contents and returns it as 16 raw bytes.
 */
using System.IO;
using System.Security.Cryptography;

namespace TelmeVan.Extensions
{
    public static class FileInfoExtension
    {
        public static byte[] ComputeMD5Hash(this FileInfo fi)
        {
            MD5CryptoServiceProvider md5 = new MD5CryptoServiceProvider();
            byte[] hash;

            // The file must exist; opening it for read throws otherwise.
            using (FileStream fs = new FileStream(fi.FullName, FileMode.Open, FileAccess.Read))
            {
                hash = md5.ComputeHash(fs);
                fs.Close();
            }

            return hash;
        }
    }
}
