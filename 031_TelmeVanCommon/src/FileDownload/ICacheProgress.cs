/*
 * Disposable progress display for one file transfer; Init supplies name, size and file index, and
 * Percentage is read-only.
 */
using System;

namespace TelmeVan.Common.FileDownload
{
  public interface ICacheProgress : IDisposable
  {
    string FileName { get; set; }
    long Filesize { get; set; }
    float Percentage { get; }
    long ProgressBytes { get; set; }
    void Close();
    void Show();
    void Init(string sourceFileName, long filesize, int curentFileIndex);
  }
}
