/*
 * A no-op ICacheProgress for when progress isn't shown: it only stores the values set on it,
 * reports a zero Percentage, and ignores Init, Show, Close and Dispose.
 */
namespace TelmeVan.Common.FileDownload
{
    public class DummyCacheProgress : ICacheProgress
    {
        public string FileName { get; set; }
        public long Filesize { get; set; }
        public float Percentage { get { return 0; } }
        public long ProgressBytes { get; set; }
        public void Close()
        {
        }
        public void Show()
        {
        }
        public void Dispose()
        {
        }

        public void Init(string sourceFileName, long filesize, int curentFileIndex)
        {
        }
    }
}
