/*
 * Wraps a controller transaction as an informational access event and produces its compressed
 * form. BinaryFormatter serializes the event, gzip compresses the bytes, and
 * AccessTransactionCompressedEvent receives the result with the uncompressed size. GetSize
 * measures the same serialization without compressing.
 */
namespace TelmeVan.Access.Eventing.Transactions
{
    using System;
    using System.IO;
    using System.Runtime.Serialization.Formatters.Binary;
    using Ionic.Zlib;
    using TelmeVan.Access.Common.ReplyClasses;
    using TelmeVan.Logging;

    /// <summary>
    /// BinaryFormatter needs every type in the serialized graph to be serializable, including the
    /// transaction reply.
    /// </summary>
    [Serializable]
    public class AccessTransactionEvent : AccessEvent
    {
        public SCPReplyTransaction Transaction { get; private set; }

        public AccessTransactionEvent(SCPReplyTransaction transaction)
            : base(Priority.Information)
        {
            this.Transaction = transaction;
        }

        /// <summary>
        /// This function serializes an access transaction event into a memory stream and then compresses that memory stream.
        /// </summary>
        /// <returns> An <see cref="AccessTransactionCompressedEvent"/> </returns>
        public AccessTransactionCompressedEvent CompressTransactionEvent()
        {
            using (var ms = new MemoryStream())
            {
                BinaryFormatter bf = new BinaryFormatter();
                bf.Serialize(ms, this);
                // The uncompressed length is taken before compressing and is passed to the
                // compressed event alongside the gzip bytes.
                long orgSize = ms.Length;
                using (MemoryStream compressedMemoryStream = new MemoryStream())
                {
                    // leaveOpen true lets Close flush the gzip trailer into compressedMemoryStream
                    // while leaving that stream open for the compressed event.
                    using (var gzipStream = new GZipStream(compressedMemoryStream, CompressionMode.Compress, true))
                    {
                        gzipStream.Write(ms.ToArray(), 0, (int)ms.Length);
                        gzipStream.Close();
                    }

                    return new AccessTransactionCompressedEvent(compressedMemoryStream, orgSize);
                }
            }
        }

        public long GetSize()
        {
            using (var ms = new MemoryStream())
            {
                var bf = new BinaryFormatter();
                bf.Serialize(ms, this);
                return ms.Length;
            }
        }

        /// <summary>
        /// <see cref="AccessEvent.GetShortDescription"/>
        /// </summary>
        public override string GetShortDescription()
        {
            // Transaction must be non-null here; unlike the hardware status event, there is no
            // fallback value.
            return string.Format("Transaction ID {0}", this.Transaction.TransactionId);
        }
    }
}
