/*
 * Carries a photo recall event as GZip-compressed BinaryFormatter bytes, together with the
 * uncompressed length that decompression needs to size its buffer. DecompressPhotoRecallEvent
 * inflates the bytes and deserializes them through a binder that admits only the types an
 * AccessPhotoRecallEvent is built from.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using Ionic.Zlib;
using TelmeVan.Logging;


namespace TelmeVan.Access.Eventing.PhotoRecall
{
  [Serializable]
  public class AccessPhotoRecallCompressedEvent : AccessEvent
  {
    /// <summary>
    /// Byte count of the serialized event before compression; it sets the size of the decompression
    /// buffer.
    /// </summary>
    public long OriginalLength { get; set; }
    public byte[] CompressedPhotoRecallBytes { get; set; }

    public AccessPhotoRecallCompressedEvent(MemoryStream compressedMemoryStream, long originalLength) : base(Priority.Low)
    {
      OriginalLength = originalLength;
      // ToArray copies the stream contents, so the event keeps its bytes after the caller disposes
      // the stream.
      CompressedPhotoRecallBytes = compressedMemoryStream.ToArray();
    }

    #region Public Methods

    public override String GetShortDescription()
    {
      return String.Format("Photo Recall Compressed Event");
    }

    public AccessPhotoRecallEvent DecompressPhotoRecallEvent()
    {
      using (var compressedMemoryStream = new MemoryStream())
      {
        compressedMemoryStream.Write(CompressedPhotoRecallBytes, 0, CompressedPhotoRecallBytes.Length);
        compressedMemoryStream.Position = 0;
        
        // The third argument keeps the underlying stream open when the GZip stream closes; the
        // outer using block disposes it.
        using (var gz = new GZipStream(compressedMemoryStream, CompressionMode.Decompress, true))
        {
          // A single Read may return fewer bytes than requested, so reads repeat until the
          // buffer is full or the stream ends.
          Byte[] bytes = new Byte[OriginalLength];
          int total = 0, read;
          while (total < bytes.Length && (read = gz.Read(bytes, total, bytes.Length - total)) > 0)
            total += read;
          gz.Close();
          
          using (var memoryStream = new MemoryStream())
          {
            memoryStream.Write(bytes, 0, bytes.Length);
            memoryStream.Position = 0;
            
            var binaryFormatter = new BinaryFormatter();
            binaryFormatter.Binder = new PhotoRecallEventBinder();
            return (AccessPhotoRecallEvent)binaryFormatter.Deserialize(memoryStream);
          }
        }
      }
    }

    /// <summary>
    /// Measures this compressed wrapper as BinaryFormatter would write it, so the result includes
    /// the compressed bytes plus serialization overhead.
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

    // Only the types that make up a photo recall event may be read back
    private sealed class PhotoRecallEventBinder : SerializationBinder
    {
      /// <summary>
      /// Covers the whole object graph of AccessPhotoRecallEvent, including the comparers its
      /// dictionaries serialize; a field of a new type on that class must be added here, or
      /// deserialization throws.
      /// </summary>
      private static readonly HashSet<Type> AllowedTypes = new HashSet<Type>
      {
        typeof(AccessPhotoRecallEvent),
        typeof(Dictionary<Int16, String>),
        typeof(Dictionary<Guid, String>),
        typeof(KeyValuePair<Int16, String>),
        typeof(KeyValuePair<Guid, String>),
        EqualityComparer<Int16>.Default.GetType(),
        EqualityComparer<Guid>.Default.GetType(),
        typeof(Guid),
        typeof(Int16),
        typeof(String)
      };

      /// <summary>
      /// Resolves the named type and unwraps array element types, so String[][] is checked as
      /// String. Throws SerializationException when the type is unknown or outside the allowed set.
      /// </summary>
      public override Type BindToType(String assemblyName, String typeName)
      {
        Type type = Type.GetType(typeName + ", " + assemblyName, false);

        Type elementType = type;
        while (elementType != null && elementType.IsArray)
          elementType = elementType.GetElementType();

        if (elementType == null || !AllowedTypes.Contains(elementType))
          throw new SerializationException("Unexpected type in photo recall event: " + typeName);

        return type;
      }
    }
  }
}
