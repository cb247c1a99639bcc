/*
 * Pairs the name passed to the download client with the local path that the downloaded bytes are
 * written to.
 */
namespace TelmeVan.Common.FileDownload
{
    public class DownloadFileInfo
    {
        public DownloadFileInfo([System.ComponentModel.Localizable(false)] string sourseFileName, string destFileName)
        {
            SourseFileName = sourseFileName;
            DestFileName = destFileName;
        }
        public string SourseFileName { get; set; }
        public string DestFileName { get; set; }
    }
}
