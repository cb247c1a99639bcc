/*
 * Moves files between local disk and an IDownloadClient, with an optional progress window. A
 * download streams each remote file into a freshly created local file, stamps it with the remote
 * date, and compares its MD5 with the hash the server reports. An upload sends the local file in
 * 16 KB chunks at the offsets the server acknowledges, then compares hashes the same way. One
 * progress object from CreateProgress is shown once per batch and re-initialised for each file
 * through Init. A failed hash check or a missing remote file gives false; other errors are logged
 * and either rethrown or, in the batch download, turned into false.
 */
using TelmeVan.Common.DataContracts;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.ServiceModel;
using System.Windows.Forms;
using TelmeVan.Extensions;

namespace TelmeVan.Common.FileDownload
{
    public static class FileDownloader
    {
        /// <summary>
        /// Downloads read up to 16,777,216 bytes per stream read, while uploads send 16,384 bytes
        /// per client call.
        /// </summary>
        const int DOWNLOAD_BUFFER_SIZE = 0x1000000;
        const int DEFAULT_CHUNK_SIZE = 16384; //16 KB

        public static bool Download(DownloadFileInfo file, IDFileType fileType, IDownloadClient client)
        {
            return Download(new List<DownloadFileInfo> { file }, fileType, client, true);
        }

        public static bool Download(List<DownloadFileInfo> downloadedFiles, IDFileType fileType, IDownloadClient client)
        {
            return Download(downloadedFiles, fileType, client, true);
        }

        /// <summary>
        /// Every file is processed even after one fails, because the results are combined with
        /// &amp;=. An exception, including one rethrown by the per-file Download, ends the loop and
        /// makes the whole call return false.
        /// </summary>
        public static bool Download(List<DownloadFileInfo> downloadedFiles, IDFileType fileType, IDownloadClient client, bool showProgress)
        {
            bool result = true;
            try
            {
                using (ICacheProgress progress = CreateProgress(downloadedFiles.Count, showProgress))
                {
                    progress.Show();
                    int curFileIndex = 0;
                    foreach (DownloadFileInfo file in downloadedFiles)
                    {
                        // The index counts from 1, so the caption reads as 1 of 3 for the first
                        // file of three.
                        curFileIndex++;
                        result &= Download(file, fileType, curFileIndex, client, progress);
                    }
                    progress.Close();
                }
            }
            catch (Exception)
            {
                result = false;
            }
            return result;
        }

        public static bool Upload(string sourceFilename, IDFileType fileType, IDownloadClient client)
        {
            return Upload(sourceFilename, fileType, client, true, true);
        }

        public static bool Upload(string sourceFilename, IDFileType fileType, IDownloadClient client, bool overwriteFile, bool showProgress)
        {
            bool result = false;
            try
            {
                // The upload is skipped, and false returned, when the server already has a file of
                // that name and type and overwriting is off.
                if (!client.FileExists(new FileInfo(sourceFilename).Name, fileType) || overwriteFile)
                {
                    FileInfo fileInfo = new FileInfo(sourceFilename);
                    // The hash is taken before sending, passed with every chunk, and compared with
                    // the server's hash at the end.
                    byte[] fileHash = fileInfo.ComputeMD5Hash();
                    long progress = 0;
                    
                    using (ICacheProgress prgr = CreateProgress(1, showProgress))
                    {
                        prgr.Init(fileInfo.Name, fileInfo.Length, 1);
                        prgr.Show();
                        FileStream sourceFile = new FileStream(fileInfo.FullName, FileMode.Open, FileAccess.Read);
                        BinaryReader binary = new BinaryReader(sourceFile);
                        while (progress < fileInfo.Length)
                        {
                            // Each read restarts at the offset the server has acknowledged, so any
                            // bytes a call didn't accept are sent again. For a 40000-byte file
                            // that is fully accepted, chunks start at 0, 16384 and 32768, and the
                            // last one holds 7232 bytes.
                            sourceFile.Seek(progress, SeekOrigin.Begin);
                            var buffer = binary.ReadBytes(DEFAULT_CHUNK_SIZE);
                            progress += client.Upload(fileType, fileInfo.Name, fileHash, progress, buffer);
                            prgr.ProgressBytes = progress;
                        }
                        binary.Close();
                        sourceFile.Close();
                        prgr.Close();
                    }
                    //Verify result
                    result = fileHash.SequenceEqual(client.GetFileHash(fileInfo.Name, fileType));
                }
            }
            catch (Exception ex)
            {
                // Errors are logged with the method name, then rethrown to the caller.
                AppContext.One.Logger.Log("FileDownloader.Upload:" + ex.Message);
                throw;
            }
            return result;
        }

        /// <summary>
        /// Returns the real window only when progress is to be shown; otherwise it returns a no-op
        /// object, so callers need no null checks.
        /// </summary>
        static ICacheProgress CreateProgress(int count, bool showProgress)
        {
            if (showProgress)
            {
                return new CacheProgress(count);
            }
            return new DummyCacheProgress();
        }

        static bool Download(DownloadFileInfo file, IDFileType fileType, int curFileIndex, IDownloadClient client, ICacheProgress progress)
        {
            bool result = true;
            try
            {
                if (CreateParentFolder(new FileInfo(file.DestFileName)))
                {
                    // Any existing file is deleted first, because DownloadProgress opens the
                    // target with FileMode.CreateNew, which fails when the file already exists.
                    if (System.IO.File.Exists(file.DestFileName))
                        System.IO.File.Delete(file.DestFileName);

                    IDFileInfo inf = null;

                    using (Stream resultStream = client.Download(file.SourseFileName, fileType, out inf))
                    {
                        // The size shown in the caption comes from the server's file info, not
                        // from the stream.
                        progress.Init(file.SourseFileName, inf.Filesize, curFileIndex);
                        DownloadProgress(file.DestFileName, resultStream, progress);
                        
                        // The local file gets the remote modification time only after all bytes
                        // have been written and the stream closed.
                        System.IO.File.SetLastWriteTime(file.DestFileName, inf.Filedate);

                        //Verify result Hash
                        FileInfo fi = new FileInfo(file.DestFileName);
                        result = inf.Hash.SequenceEqual(fi.ComputeMD5Hash());
                    }
                }
                else
                {
                    result = false;
                }
            }
            catch (FaultException<FileNotFoundFault>)
            {
                // A missing remote file only marks this file as failed; any other error is logged
                // and rethrown.
                result = false;
            }
            catch (Exception ex)
            {
                AppContext.One.Logger.Log("FileDownloader.Download:" + ex.Message);
                throw;
            }
            return result;
        }

        static void DownloadProgress(string destFilename, Stream inputStream, ICacheProgress progress)
        {
            using (FileStream fs = new FileStream(destFilename, FileMode.CreateNew, FileAccess.Write))
            {
                byte[] buffer = new byte[DOWNLOAD_BUFFER_SIZE];
                int readed = 0;
                while ((readed = inputStream.Read(buffer, 0, DOWNLOAD_BUFFER_SIZE)) > 0)
                {
                    fs.Write(buffer, 0, readed);
                    // With the real window, each addition redraws it through the ProgressBytes
                    // setter.
                    progress.ProgressBytes += readed;
                }
                fs.Close();
            }
        }

        /// <summary>
        /// Walks up until it reaches a directory whose parent exists, and creates the directories
        /// from there down to this one.
        /// </summary>
        static bool CreateParentFolder(DirectoryInfo directory)
        {
            try
            {
                if (System.IO.Directory.Exists(directory.Parent.FullName))
                {
                    System.IO.Directory.CreateDirectory(directory.FullName);
                    return true;
                }
                // When the parent is missing, the parent chain is built first and then this
                // directory is retried. For x\y\z with only x present, y is created first, then z.
                return CreateParentFolder(directory.Parent) && CreateParentFolder(directory);
            }
            catch (Exception ex)
            {
                AppContext.One.Logger.Log("FileDownloader.CreateParentFolder:" + ex.Message);
                throw;
            }
        }

        static bool CreateParentFolder(FileInfo file)
        {
            try
            {
                // Returns true at once when the file's folder exists. Any failure is shown to the
                // user in a message box and reported as false, so that single download fails
                // instead of throwing.
                if (System.IO.Directory.Exists(file.Directory.FullName))
                    return true;
                return CreateParentFolder(file.Directory);
            }
            catch (Exception ex)
            {
                MessageBox.Show(CommonRes.Unable_to_create_folder__ + ex.Message, CommonRes.Cannot_create_folder,
                                MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
        }
    }
}
