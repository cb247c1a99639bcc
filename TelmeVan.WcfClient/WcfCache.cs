using System.Collections.Generic;
using System.IO;
using System.ServiceModel;
using TelmeVan.Common.DataContracts;
using TelmeVan.Common.FileDownload;

namespace TelmeVan.WcfClient
{
    /// <summary>The server's cached file manager service: the sound, archive and other files that clients fetch.</summary>
    [ServiceContract]
    public interface IWcfCacheService
    {
        /// <summary>The files of a type that the server holds.</summary>
        [OperationContract]
        List<IDFileInfo> Files(IDFileType fileType);

        /// <summary>A file's content, with its date, size and hash.</summary>
        [OperationContract]
        byte[] Download(string sourceFileName, IDFileType fileType, out IDFileInfo remotefile);

        [OperationContract]
        int Upload(IDFileType fileType, string sourceFilename, byte[] hash, long chunkOffset, byte[] buffer);

        [OperationContract]
        bool FileExists(string fileName, IDFileType fileType);

        [OperationContract]
        byte[] GetFileHash(string fileName, IDFileType fileType);
    }

    /// <summary>The client of the cached file manager service, on the FileCacheServiceURL setting; FileDownloader fetches through it.</summary>
    public class WcfCache : ClientBase<IWcfCacheService>, IDownloadClient
    {
        public WcfCache()
            : base(ServiceClientHelper.CreateNetTcpBinding(), new EndpointAddress(AppContext.One.Settings.FileCacheServiceURL))
        {
        }

        public List<IDFileInfo> Files(IDFileType fileType)
        {
            return Channel.Files(fileType);
        }

        public Stream Download(string sourceFileName, IDFileType fileType, out IDFileInfo remotefile)
        {
            return new MemoryStream(Channel.Download(sourceFileName, fileType, out remotefile));
        }

        public int Upload(IDFileType fileType, string sourceFilename, byte[] hash, long chunkOffset, byte[] buffer)
        {
            return Channel.Upload(fileType, sourceFilename, hash, chunkOffset, buffer);
        }

        public bool FileExists(string fileName, IDFileType fileType)
        {
            return Channel.FileExists(fileName, fileType);
        }

        public byte[] GetFileHash(string fileName, IDFileType fileType)
        {
            return Channel.GetFileHash(fileName, fileType);
        }
    }
}
