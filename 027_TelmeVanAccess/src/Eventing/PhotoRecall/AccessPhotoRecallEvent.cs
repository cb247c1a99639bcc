/*
 * Holds photo recall data as JSON strings keyed either by Int16 IDs or by Guids, and packs itself
 * into an AccessPhotoRecallCompressedEvent through BinaryFormatter serialization followed by GZip
 * compression.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using Ionic.Zlib;
using TelmeVan.Logging;
using TelmeVan.CommonComs;
// ReSharper disable InconsistentNaming

namespace TelmeVan.Access.Eventing.PhotoRecall
{
  [Serializable]
  public class AccessPhotoRecallEvent
  {
    public Dictionary<Int16, String> MapIdToJsonTransactions { get; set; }
    public Dictionary<Int16, String> MapIdToJsonImagePaths { get; set; }
    public Dictionary<Guid, String> MapGuidToJsonTransactions { get; set; }
    public Dictionary<Guid, String> MapGuidToJsonImagePaths { get; set; }

    /// <summary>
    /// All four maps start empty rather than null.
    /// </summary>
    public AccessPhotoRecallEvent()
    {
      MapIdToJsonTransactions = new Dictionary<short, String>();
      MapIdToJsonImagePaths = new Dictionary<short, String>();
      MapGuidToJsonTransactions = new Dictionary<Guid, String>();
      MapGuidToJsonImagePaths = new Dictionary<Guid, String>();
    }

    #region Public Methods
    /// <summary>
    /// Records the uncompressed length before compressing, since decompression allocates exactly
    /// that many bytes. Closing the GZip stream flushes the compressed output while leaving the
    /// target stream open for the copy made in the wrapper's constructor.
    /// </summary>
    public AccessPhotoRecallCompressedEvent CompressPhotoRecallEvent()
    {
      Int64 originalLength;
      
      using (var memoryStream = new MemoryStream())
      {
        BinaryFormatter binaryFormatter = new BinaryFormatter();
        binaryFormatter.Serialize(memoryStream, this);

        originalLength = memoryStream.Length;
      
        using (var compressedMemoryStream = new MemoryStream())
        {
          using (var gz = new GZipStream(compressedMemoryStream, CompressionMode.Compress, true))
          {
            gz.Write(memoryStream.ToArray(), 0, (int) memoryStream.Length);
            gz.Close();
          }
          
          return new AccessPhotoRecallCompressedEvent(compressedMemoryStream, originalLength);
        }
      }
    }

    /// <summary>
    /// Gives the uncompressed serialized size; for an unchanged event this is the same value that
    /// CompressPhotoRecallEvent stores as OriginalLength.
    /// </summary>
    public Int64 GetSize()
    {
      using (var memoryStream = new MemoryStream())
      {
        BinaryFormatter binaryFormatter = new BinaryFormatter();
        binaryFormatter.Serialize(memoryStream, this);
        
        return memoryStream.Length;
      }
    }
    #endregion Public Methods
  }
}
