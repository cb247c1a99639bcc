/*
 * Typed file transfer contract: Download returns a stream and the remote file's info, while Upload
 * sends one buffer at a chunk offset with a hash.
 */
using System.IO;
using TelmeVan.Common.DataContracts;

namespace TelmeVan.Common.FileDownload
{
  public interface IDownloadClient
  {
    Stream Download(string sourceFileName, IDFileType fileType, out IDFileInfo remotefile);
    int Upload(IDFileType fileType, string sourceFilename, byte[] hash, long chunkOffset, byte[] buffer);
    bool FileExists(string fileName, IDFileType fileType);
    byte[]GetFileHash(string fileName, IDFileType fileType);
  }
}
