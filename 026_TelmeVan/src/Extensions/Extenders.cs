/*
 * Writes a byte buffer to a file, replacing any existing file, with an overload that leaves an
 * existing file alone unless asked to overwrite.
 */
using System.IO;
using System.ServiceModel;
using System.Xml.Serialization;
using Leadtools.Codecs;


namespace TelmeVan.Extensions
{
    public static class Extenders
    {
        public static void Save(this byte[] buffer, string filename)
        {
            // The old file is deleted first, so a null or empty buffer leaves no file at all.
            if (File.Exists(filename))
                File.Delete(filename);

            if ((buffer != null) && (buffer.Length > 0))
            {
                using (FileStream fs = new FileStream(filename, FileMode.Create, FileAccess.Write))
                {
                    fs.Write(buffer, 0, buffer.Length);
                    fs.Flush();
                }
            }
        }

        public static void Save(this byte[] buffer, string filename, bool overwrite)
        {
            // With overwrite false and the file present, nothing happens and no error is raised.
            if (overwrite || !File.Exists(filename))
                Save(buffer, filename);
        }
    }
}
