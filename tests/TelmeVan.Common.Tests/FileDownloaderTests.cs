using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Threading.Tasks;
using TelmeVan.Common.DataContracts;
using TelmeVan.Common.FileDownload;
using Xunit;

// Mono's test host crashed now and then when this test's HTTP server ran beside the other classes: they run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace TelmeVan.Common.Tests
{
    /// <summary>
    /// An IDownloadClient over HTTP: the file comes from a server on 127.0.0.1, its date, size and
    /// hash from the reply's headers.
    /// </summary>
    internal class HttpDownloadClient : IDownloadClient
    {
        private readonly string _baseUrl;
        public HttpDownloadClient(string baseUrl) { _baseUrl = baseUrl; }

        public Stream Download(string sourceFileName, IDFileType fileType, out IDFileInfo remotefile)
        {
            var response = (HttpWebResponse)WebRequest.Create(_baseUrl + sourceFileName).GetResponse();
            remotefile = new IDFileInfo
            {
                Filesize = response.ContentLength,
                Filedate = response.LastModified,
                Hash = Convert.FromBase64String(response.Headers["Content-MD5"]),
            };
            return response.GetResponseStream();
        }

        public int Upload(IDFileType fileType, string sourceFilename, byte[] hash, long chunkOffset, byte[] buffer) { throw new NotSupportedException(); }
        public bool FileExists(string fileName, IDFileType fileType) { throw new NotSupportedException(); }
        public byte[] GetFileHash(string fileName, IDFileType fileType) { throw new NotSupportedException(); }
    }

    public class FileDownloaderTests
    {
        /// <summary>Serves one request: the content with a date and the MD5 that the server claims for it.</summary>
        private static string Serve(byte[] content, byte[] claimedHash)
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            var prefix = "http://127.0.0.1:" + port + "/";
            var listener = new HttpListener();
            listener.Prefixes.Add(prefix);
            listener.Start();
            Task.Run(() =>
            {
                var context = listener.GetContext();
                context.Response.Headers["Last-Modified"] = new DateTime(2024, 3, 4, 5, 6, 7, DateTimeKind.Utc).ToString("R");
                context.Response.Headers["Content-MD5"] = Convert.ToBase64String(claimedHash);
                context.Response.ContentLength64 = content.Length;
                context.Response.OutputStream.Write(content, 0, content.Length);
                context.Response.Close();
                listener.Stop();
            });
            return prefix;
        }

        private static bool Download(byte[] content, byte[] claimedHash, out string destination)
        {
            destination = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "sounds", "door.wav");
            var client = new HttpDownloadClient(Serve(content, claimedHash));
            return FileDownloader.Download(new List<DownloadFileInfo> { new DownloadFileInfo("door.wav", destination) }, IDFileType.Sound, client, false);
        }

        [Fact]
        public void ADownloadedFileIsWrittenWithTheServersDateAndChecked()
        {
            var content = new byte[70000];
            new Random(7).NextBytes(content);
            string destination;

            Assert.True(Download(content, MD5.Create().ComputeHash(content), out destination));
            Assert.Equal(content, File.ReadAllBytes(destination));
            Assert.Equal(new DateTime(2024, 3, 4, 5, 6, 7, DateTimeKind.Utc), File.GetLastWriteTimeUtc(destination));

            // A file that does not match the hash the server gives is reported as failed.
            Assert.False(Download(content, new byte[16], out destination));
        }
    }
}
