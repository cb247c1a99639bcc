/*
 * Defines the serializable base for access events and the compressed form that some of them travel
 * in. Compress serializes an event with BinaryFormatter and gzips it. AccessCompressedEvent stores
 * the result as a byte array together with the serialized length. On the receiving side,
 * DecompressEvent restores the typed event. The transaction and hardware-status compressed events
 * add only a typed method that calls DecompressEvent with their event type.
 */
using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using Ionic.Zlib;
using TelmeVan.Eventing.EventObjects;
using TelmeVan.Logging;

namespace TelmeVan.Access.Eventing
{
    /// <summary>
    /// Base of every access event sent through the access event services; the compressed events
    /// carry another event serialized with BinaryFormatter and gzipped, as AccessTransactionEvent does.
    /// </summary>
    [Serializable]
    public abstract class AccessEvent : BaseEvent
    {
        /// <summary>
        /// The priority goes straight to BaseEvent; every compressed subclass passes Priority.Low.
        /// </summary>
        protected AccessEvent(Priority priority)
            : base(priority)
        {
        }

        /// <summary>Serializes and gzips an event; gives the compressed stream and the serialized length.</summary>
        protected static MemoryStream Compress(AccessEvent accessEvent, out long originalLength)
        {
            using (var ms = new MemoryStream())
            {
                new BinaryFormatter().Serialize(ms, accessEvent);
                // The length is read after serialization and before compression, so it holds the
                // full uncompressed byte count of the event.
                originalLength = ms.Length;
                var compressed = new MemoryStream();
                // leaveOpen is true so that disposing the GZipStream, which finishes the gzip
                // data, does not close the stream being returned; that stream is left positioned
                // at its end.
                using (var gzipStream = new GZipStream(compressed, CompressionMode.Compress, true))
                {
                    gzipStream.Write(ms.ToArray(), 0, (int)ms.Length);
                }
                return compressed;
            }
        }

        /// <summary>Reverses Compress.</summary>
        protected static T Decompress<T>(byte[] compressedBytes, long originalLength) where T : AccessEvent
        {
            using (var gz = new GZipStream(new MemoryStream(compressedBytes), CompressionMode.Decompress))
            using (var ms = new MemoryStream())
            {
                gz.CopyTo(ms);
                // CopyTo leaves the position at the end, where Deserialize would find nothing to
                // read, so the stream is rewound first.
                ms.Position = 0;
                // The cast throws InvalidCastException if the bytes hold an event of a type other
                // than T.
                return (T)new BinaryFormatter().Deserialize(ms);
            }
        }
    }

    /// <summary>The common form of the compressed events: the gzipped bytes and the serialized length.</summary>
    [Serializable]
    public abstract class AccessCompressedEvent : AccessEvent
    {
        public long OriginalLength { get; set; }
        public byte[] CompressedBytes { get; set; }

        protected AccessCompressedEvent(MemoryStream compressedMemoryStream, long originalLength)
            : base(Priority.Low)
        {
            OriginalLength = originalLength;
            // ToArray copies the whole content whatever the stream's position, so the caller may
            // dispose the stream right after this constructor returns.
            CompressedBytes = compressedMemoryStream.ToArray();
        }

        protected T DecompressEvent<T>() where T : AccessEvent
        {
            return Decompress<T>(CompressedBytes, OriginalLength);
        }

        public override string GetShortDescription()
        {
            // Gives the runtime type name, for example AccessTransactionCompressedEvent, without
            // decompressing the payload.
            return GetType().Name;
        }
    }
}

namespace TelmeVan.Access.Eventing.Transactions
{
    using System.IO;

    [Serializable]
    public class AccessTransactionCompressedEvent : AccessCompressedEvent
    {
        public AccessTransactionCompressedEvent(MemoryStream compressedMemoryStream, long originalLength)
            : base(compressedMemoryStream, originalLength) { }

        /// <summary>
        /// Each call decompresses and deserializes again, so every call returns a new event object.
        /// </summary>
        public AccessTransactionEvent DecompressTransactionEvent()
        {
            return DecompressEvent<AccessTransactionEvent>();
        }
    }
}

namespace TelmeVan.Access.Eventing.HardwareStatusing
{
    using System.IO;

    [Serializable]
    public class AccessHardwareStatusCompressedEvent : AccessCompressedEvent
    {
        public AccessHardwareStatusCompressedEvent(MemoryStream compressedMemoryStream, long originalLength)
            : base(compressedMemoryStream, originalLength) { }

        public AccessHardwareStatusEvent DecompressHardwareStatusEvent()
        {
            return DecompressEvent<AccessHardwareStatusEvent>();
        }
    }
}
