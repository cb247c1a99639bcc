/*
 * Wraps a controller reply as an informational access event and produces its compressed form. The
 * event is serialized with BinaryFormatter, gzip-compressed, and handed to
 * AccessHardwareStatusCompressedEvent along with its uncompressed byte count. GetSize repeats the
 * same serialization only to measure it.
 */
namespace TelmeVan.Access.Eventing.HardwareStatusing
{
    using System;
    using System.IO;
    using System.Runtime.Serialization.Formatters.Binary;
    using Ionic.Zlib;
    using TelmeVan.Access.Common;
    using TelmeVan.Access.Common.ReplyClasses;
    using TelmeVan.Logging;

    /// <summary>
    /// BinaryFormatter throws SerializationException for any type in the graph that is not
    /// serializable, so Reply's type must allow serialization as well.
    /// </summary>
    [Serializable]
    public class AccessHardwareStatusEvent : AccessEvent
    {
        public SCPReply Reply { get; set; }
        /// <summary>
        /// Falls back to MercSCPReplyUnknown when Reply is null, so GetShortDescription also works
        /// for an event without a reply.
        /// </summary>
        public MercurySCPReplyType ReplyType
        {
            get
            {
                if (this.Reply != null)
                {
                    return this.Reply.ReplyType;
                }
                return MercurySCPReplyType.MercSCPReplyUnknown;
            }
        }

        public AccessHardwareStatusEvent(SCPReply reply)
            : base(Priority.Information)
        {
            this.Reply = reply;
        }

        /// <summary>
        /// This function serializes an access hardware status event into a memory stream and then compresses that memory stream.
        /// </summary>
        public AccessHardwareStatusCompressedEvent CompressHardwareStatusEvent()
        {
            using (var ms = new MemoryStream())
            {
                BinaryFormatter bf = new BinaryFormatter();
                // Serializes the whole event, including base AccessEvent state and Reply. orgSize
                // records that length before compression.
                bf.Serialize(ms, this);
                long orgSize = ms.Length;
                using (MemoryStream compressedMemoryStream = new MemoryStream())
                {
                    // leaveOpen is true, so closing the gzip stream flushes its final block
                    // without disposing compressedMemoryStream, which the compressed event is then
                    // built from.
                    using (var gzipStream = new GZipStream(compressedMemoryStream, CompressionMode.Compress, true))
                    {
                        gzipStream.Write(ms.ToArray(), 0, (int)ms.Length);
                        gzipStream.Close();
                    }
                    return new AccessHardwareStatusCompressedEvent(compressedMemoryStream, orgSize);
                }
            }
        }

        /// <summary>
        /// Returns the serialized byte count, the same measure that compression records as orgSize.
        /// </summary>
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
            return string.Format("Reply Type {0}", this.ReplyType);
        }
    }
}
