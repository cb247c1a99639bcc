using System;
using System.Data;
using System.IO;
using System.Xml;
using TelmeVan.Common.DataContracts;
using TelmeVan.Common.FileDownload;
using TelmeVan.WcfClient;

namespace TelmeVan.BusinessObject.TxMain
{
    /// <summary>
    /// Transaction archive maintenance: brings transaction logs of the earlier release into the
    /// archives the service keeps. An archive is a DataSet written as XML with its schema, as
    /// TransactionHeader.Archive writes it. The earlier release's layout is not in the code base,
    /// so a log's tables are carried over as they stand.
    /// </summary>
    public class TxMaint
    {
        /// <summary>The folder the archives are kept in locally.</summary>
        public string ArchiveAndPurgePath { get; set; }

        /// <summary>
        /// True when every file reads as a DataSet; otherwise false, and result names the first
        /// file that does not and why.
        /// </summary>
        public static bool ValidateXmlFiles(string[] fileNames, out string result)
        {
            foreach (var fileName in fileNames)
            {
                try
                {
                    using (var data = new DataSet())
                    {
                        data.ReadXml(fileName);
                    }
                }
                catch (Exception ex) when (ex is XmlException || ex is IOException || ex is DataException)
                {
                    result = fileName + ": " + ex.Message;
                    return false;
                }
            }

            result = string.Empty;
            return true;
        }

        /// <summary>
        /// Writes the log as an archive of the same name in the local archive folder and uploads
        /// it to the service's archives. The original file is left in place. True when the upload
        /// succeeded.
        /// </summary>
        public static bool ImportDeprecatedArchiveFile(string fileName)
        {
            var archiveFolder = Path.Combine(AppContext.CommonDataPath, "Archive");
            Directory.CreateDirectory(archiveFolder);
            var archiveFile = Path.Combine(archiveFolder, Path.GetFileName(fileName));

            using (var data = new DataSet("ArchiveTransactions"))
            {
                data.ReadXml(fileName);
                data.WriteXml(archiveFile, XmlWriteMode.WriteSchema);
            }

            var service = new WcfCache();
            try
            {
                return FileDownloader.Upload(archiveFile, IDFileType.Archive, service);
            }
            finally
            {
                service.Close();
            }
        }
    }
}
